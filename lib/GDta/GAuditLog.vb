''' <summary>One entry of the audit log of the DTA service (row of AuditLog).</summary>
Public Class GAuditLog
    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public Service As EContractorService
    Public LogType As ELogType
    Public State As New GBString

    Public Function AddNew(mdb As GMDB, commit As Boolean) As Boolean
        ' LogDate takes the current local time at the moment of insert, not a field of this
        ' object. Both enums are stored as their integer values, so renumbering them changes what
        ' the stored rows mean.
        Return Insert(mdb, "AuditLog", "LogDate,Partner_CompanyCode,Partner_Code,Contract_CompanyCode,Contract_Code,Service,LogType,State",
                      Now, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, CInt(Service), CInt(LogType), State.Value)
    End Function
End Class

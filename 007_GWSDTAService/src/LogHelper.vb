' Formats log-file lines and builds audit records for SessionLogger. BuildLine lays out
' fixed-width columns with HeadToString so lines stay aligned. CreateAuditLog copies the partner
' and contract codes from the catalog and falls back to "?" when the catalog or a code is missing.
Imports System.Text
Imports GDta
Imports GDta.GDTAPersist

Public Module LogHelper

    ''' <summary>
    ''' Column order: current time, level (9 chars), partner (10), contract (7), a space,
    ''' correlation ID (14), a space, service name (18), a space, then the message. Each width
    ''' includes the leading space added by HeadToString.
    ''' </summary>
    Public Function BuildLine(level As LogLevel, contract As String, partner As String, correlationId As String,
                              service As GDeclaration.EContractorService, msg As String) As String

        Dim buffer As New StringBuilder()

        buffer.Append(DateTime.Now)
        buffer.Append(LevelToString(level))
        buffer.Append(HeadToString(partner, 9))
        buffer.Append(HeadToString(contract, 6))
        buffer.Append(" ")
        buffer.Append(HeadToString(correlationId, 13))
        buffer.Append(" ")
        buffer.Append(HeadToString(GetServiceName(service), 17))
        buffer.Append(" ")
        buffer.Append(msg)

        Return buffer.ToString()

    End Function

    Public Function CreateAuditLog(level As LogLevel, state As String, service As GDeclaration.EContractorService,
                                   catalog As CatalogDefinition) As GDta.GAuditLog

        Dim auditLog = New GAuditLog()

        With auditLog
            .Partner_CompanyCode.Value = If(catalog?.PartnerCompanyCode, "?")
            .Partner_Code.Value = If(catalog?.PartnerCode, "?")
            .Contract_CompanyCode.Value = If(catalog?.ContractCompanyCode, "?")
            .Contract_Code.Value = If(catalog?.ContractCode, "?")
            .Service = service
            .LogType = ToLogType(level)
            .State.Value = state
        End With

        Return auditLog

    End Function

    Public Function GetServiceName(service As GDeclaration.EContractorService) As String

        ' The service name is the enum member name.
        Return System.Enum.GetName(GetType(GDeclaration.EContractorService), service)

    End Function

#Region "Conversion"

    ''' <summary>
    ''' Verbose and any other unlisted level fall through and return the enum's default value.
    ''' </summary>
    Private Function ToLogType(level As LogLevel) As GDeclaration.ELogType

        Select Case level
            Case LogLevel.Debug : Return GDeclaration.ELogType.Trace
            Case LogLevel.Info : Return GDeclaration.ELogType.Info
            Case LogLevel.Warning : Return GDeclaration.ELogType.Warning
            Case LogLevel.Error : Return GDeclaration.ELogType.Failure
        End Select

    End Function

#End Region

#Region "String manipulation"

    ''' <summary>
    ''' Always returns size+1 characters: one space, then the text padded or cut to size. For
    ''' example, ("ABC", 6) gives " ABC   " and ("ABCDEFGH", 6) gives " ABCDEF". Null or empty input
    ''' gives size+1 spaces.
    ''' </summary>
    Private Function HeadToString(head As String, size As Integer) As String

        If String.IsNullOrEmpty(head) Then Return New String(" "c, size + 1)
        Return " " & Left(head & New String(" "c, size), size)

    End Function

    ''' <summary>
    ''' Labels are padded to 8, so "VERBOSE" becomes " VERBOSE ". Error is written as FAILURE, and
    ''' an unknown level yields 9 spaces.
    ''' </summary>
    Private Function LevelToString(level As LogLevel) As String
        Dim text = String.Empty
        Select Case level
            Case LogLevel.Debug : text = "DEBUG"
            Case LogLevel.Verbose : text = "VERBOSE"
            Case LogLevel.Info : text = "INFO"
            Case LogLevel.Warning : text = "WARNING"
            Case LogLevel.Error : text = "FAILURE"
        End Select
        Return HeadToString(text, 8)
    End Function

#End Region

End Module

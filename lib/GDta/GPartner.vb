''' <summary>
''' A reseller of a company (row of Partner): its cash desk numbers the contacts it creates, and its
''' anonymous contact stands for orders without a contact.
''' </summary>
Public Class GPartner
    Public CompanyCode As New GBString
    Public Code As New GBString
    Public CashDeskCode As New GBString
    Public Anonymous_CompanyCode As New GBString
    Public Anonymous_ContactID As New GBString

    Public Function Find(companyCode As GBString, code As GBString, mdb As GMDB) As Boolean
        For Each row In Query(mdb, "SELECT * FROM Partner WHERE CompanyCode=? AND Code=?", companyCode.Value, code.Value)
            Load(row)
            Return True
        Next
        Return False
    End Function

    Friend Sub Load(row As GMDBResultSet)
        CompanyCode.Value = Text(row, "CompanyCode")
        Code.Value = Text(row, "Code")
        CashDeskCode.Value = Text(row, "CashDeskCode")
        Anonymous_CompanyCode.Value = Text(row, "Anonymous_CompanyCode")
        Anonymous_ContactID.Value = Text(row, "Anonymous_ContactID")
    End Sub

    Public Function UpdateAnonymousContact(mdb As GMDB, commit As Boolean) As Boolean
        Return Execute(mdb, "UPDATE Partner SET Anonymous_CompanyCode=?, Anonymous_ContactID=? WHERE CompanyCode=? AND Code=?",
                       Anonymous_CompanyCode.Value, Anonymous_ContactID.Value, CompanyCode.Value, Code.Value)
    End Function
End Class

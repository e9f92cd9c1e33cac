''' <summary>A key and text value kept on a contact.</summary>
Public Class GContactAttribute
    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public AKey As New GBString
    Public StringValue As New GBString

    ''' <summary>
    ''' Adds one key and value for a contact. A contact may have several such rows, and
    ''' GContact.DeleteAllAttributes removes them together.
    ''' </summary>
    Public Function AddNew(mdb As GMDB, commit As Boolean) As Boolean
        Return Insert(mdb, "ContactAttribute", "Contact_CompanyCode,Contact_ContactID,AKey,StringValue",
                      Contact_CompanyCode.Value, Contact_ContactID.Value, AKey.Value, StringValue.Value)
    End Function
End Class

''' <summary>An address of a contact.</summary>
Public Class GAddress
    Public Position As Integer
    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public FirstAddress As New GBString
    Public SecondAddress As New GBString
    Public ThirdAddress As New GBString
    Public FourthAddress As New GBString
    Public City As New GBString
    Public PostalCode As New GBString
    Public Region As New GBString
    Public Country As New GBString

    ''' <summary>
    ''' Inserts one Address row, and the column list and the value arguments must stay in the same
    ''' order. Position goes in as an Integer and the rest as GBString values. Contact_CompanyCode
    ''' and Contact_ContactID are the same columns that GContact.DeleteAllAddresses matches on.
    ''' </summary>
    Public Function AddNew(mdb As GMDB, commit As Boolean) As Boolean
        Return Insert(mdb, "Address", "Contact_CompanyCode,Contact_ContactID,Position,FirstAddress,SecondAddress,ThirdAddress,FourthAddress,City,PostalCode,Region,Country",
                      Contact_CompanyCode.Value, Contact_ContactID.Value, Position, FirstAddress.Value, SecondAddress.Value, ThirdAddress.Value,
                      FourthAddress.Value, City.Value, PostalCode.Value, Region.Value, Country.Value)
    End Function
End Class

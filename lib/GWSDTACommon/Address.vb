''' <summary>
''' One postal address of a contact: up to four text lines, a zip code, city and region, and a
''' country from CountryCode.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class Address
    Public Property Position As Integer
    Public Property Address1stLine As String
    Public Property Address2ndLine As String
    Public Property Address3rdLine As String
    Public Property Address4thLine As String
    Public Property ZipCode As String
    Public Property City As String
    Public Property RegionName As String
    ''' <summary>
    ''' Only the five names in CountryCode can be written or read.
    ''' </summary>
    Public Property CountryCode As CountryCode
End Class

''' <summary>
''' A monetary amount paired with its currency code.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class Price
    Public Property Amount As Decimal
    Public Property CurrencyCode As CurrencyCode
End Class

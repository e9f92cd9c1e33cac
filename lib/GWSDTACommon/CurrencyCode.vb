''' <summary>
''' The currencies that can be serialized, written as these three-letter names.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Enum CurrencyCode
    CHF
    EUR
End Enum

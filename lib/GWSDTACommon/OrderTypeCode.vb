''' <summary>
''' The order type of an item; XmlSerializer writes each member by its name.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Enum OrderTypeCode
    Productive
    Reserved
    Retry
End Enum

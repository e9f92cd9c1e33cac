''' <summary>
''' The five country codes a nationality can take; XmlSerializer writes each member by its name.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Enum Nationality
    CH
    FR
    DE
    IT
    AT
End Enum

''' <summary>
''' Gender values for B2CContact, serialized by these names.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Enum GenderTypeEnum
    Female
    Male
End Enum

''' <summary>
''' The states a permission can be in; the services map their access-control data onto these
''' members.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Enum PermissionStatusEnum
    Valid
    Blocked
    Invalidated
    Consumed
End Enum

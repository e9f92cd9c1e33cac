''' <summary>
''' One item of a block call that names a permission by serial number, with a reason.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission")>
Public Class BlockPermissionCallItem
    Public Property PermissionSerialNumber As String
    Public Property Reason As String
End Class

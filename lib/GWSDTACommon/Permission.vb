''' <summary>
''' A permission: serial number, product, status, validity window and the identification it belongs
''' to.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission")>
Public Class Permission
    Public Property PermissionSerialNumber As String
    Public Property ProductId As String
    Public Property Status As PermissionStatusEnum
    Public Property ValidFrom As Date
    Public Property ValidTo As Date
    Public Property Identification As Identification

    ''' <summary>
    ''' Makes a Permission appear as its serial number in string interpolation and concatenation.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return PermissionSerialNumber
    End Function
End Class

''' <summary>
''' An error result tied to one permission serial number.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class PermissionError
    Inherits ErrorInformation

    Public Property PermissionSerialNumber As String

    ''' <summary>
    ''' The public parameterless constructor XmlSerializer needs.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(permissionSerialNumber As String, errorInfo As ErrorInformation)
        ' Copies the code and message out of errorInfo; passing Nothing there throws.
        MyBase.New(errorInfo.ErrorCode, errorInfo.ErrorMessage)
        Me.PermissionSerialNumber = permissionSerialNumber
    End Sub
End Class

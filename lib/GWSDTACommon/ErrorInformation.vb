''' <summary>
''' A numeric error code with its message; CancelationError and IdentificationError add the item
''' each error concerns.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class ErrorInformation
    Public Property ErrorCode As Integer
    Public Property ErrorMessage As String

    ''' <summary>
    ''' Used by XmlSerializer to create the object when reading.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(errorCode As Integer, errorMessage As String)
        Me.ErrorCode = errorCode
        Me.ErrorMessage = errorMessage
    End Sub
End Class

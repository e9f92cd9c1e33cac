''' <summary>
''' An error result that also carries whether the order step succeeded.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class OrderError
    Inherits ErrorInformation

    Public Property SuccessfulFlag As Boolean

    ''' <summary>
    ''' The public parameterless constructor XmlSerializer needs; code and message stay at their
    ''' defaults.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(successfulFlag As Boolean)
        Me.SuccessfulFlag = successfulFlag
    End Sub

    Public Sub New(successfulFlag As Boolean, errorInfo As ErrorInformation)
        ' Copies only the code and message out of errorInfo; passing Nothing throws a
        ' NullReferenceException before any field is set.
        Me.New(successfulFlag, errorInfo.ErrorCode, errorInfo.ErrorMessage)
    End Sub

    Public Sub New(successfulFlag As Boolean, errorCode As Integer, errorMessage As String)
        MyBase.New(errorCode, errorMessage)
        Me.SuccessfulFlag = successfulFlag
    End Sub
End Class

''' <summary>
''' An error tied to one cancelled item and its reservation, adding their ids to the error code and
''' message.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class CancelationError
    Inherits ErrorInformation

    Public Property ItemId As String
    Public Property ReservationNumber As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the code and message out of errorInfo, which therefore must not be Nothing.
    ''' </summary>
    Public Sub New(itemId As String, reservationNumber As String, errorInfo As ErrorInformation)
        Me.New(itemId, reservationNumber, errorInfo.ErrorCode, errorInfo.ErrorMessage)
    End Sub

    ''' <summary>
    ''' The other constructor ends here; the parameterless one is kept for the serializer.
    ''' </summary>
    Public Sub New(itemId As String, reservationNumber As String, errorCode As Integer, errorMessage As String)
        MyBase.New(errorCode, errorMessage)
        Me.ItemId = itemId
        Me.ReservationNumber = reservationNumber
    End Sub
End Class

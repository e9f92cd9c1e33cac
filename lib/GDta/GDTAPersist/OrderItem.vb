Namespace GDTAPersist
    ''' <summary>An item that is not a ticket: it is cancelled by quantity.</summary>
    Public Class OrderItem
        Inherits AbstractOrderItem

        ''' <summary>
        ''' Grows through UpdateCancelationData; once it reaches the inherited Quantity, IsCanceled
        ''' turns True.
        ''' </summary>
        Public Property CanceledQuantity As Integer
        Public Property ReservationNumber As String
        Public Property ErrorCode As Integer
        Public Property ErrorMessage As String

        ''' <summary>
        ''' Zero means success; any other code, positive or negative, is a failure.
        ''' </summary>
        Public ReadOnly Property SuccessfulFlag As Boolean
            Get
                Return ErrorCode = 0
            End Get
        End Property

        Public ReadOnly Property IsCanceled As Boolean
            Get
                ' Uses >= so that cancelling more than was booked still counts: Quantity 3 with
                ' CanceledQuantity 4 is cancelled.
                Return CanceledQuantity >= Quantity
            End Get
        End Property

        ''' <summary>
        ''' The cancellation copy carries the given error and starts at zero cancelled, whatever the
        ''' booked item had cancelled; the DirectCast expects the base to return an OrderItem.
        ''' </summary>
        Public Overrides Function CreateCancelationItem(errorCode As Integer, errorMessage As String) As AbstractOrderItem
            Dim item = DirectCast(MyBase.CreateCancelationItem(errorCode, errorMessage), OrderItem)
            item.ErrorCode = errorCode
            item.ErrorMessage = errorMessage
            item.CanceledQuantity = 0
            Return item
        End Function

        ''' <summary>Adds the quantity to the cancelled quantity of the booked item.</summary>
        Public Shared Function UpdateCancelationData(partner As GPartner, orderItemId As String, quantity As Integer, mdb As GMDB, commit As Boolean) As Boolean
            ' The quantity is added in SQL, so repeated calls add up: 1 cancelled plus 2 gives 3.
            ' Only the booked row, OperationType 0, changes.
            Return Execute(mdb, "UPDATE OrderItem SET CanceledQuantity=CanceledQuantity+? WHERE PartnerCompanyCode=? AND PartnerCode=? AND Id=? AND OperationType=0",
                           quantity, partner.CompanyCode.Value, partner.Code.Value, orderItemId)
        End Function

        Protected Overrides Sub Load(row As GMDBResultSet, mdb As GMDB)
            CanceledQuantity = CInt(Number(row, "CanceledQuantity"))
            ReservationNumber = Text(row, "ReservationNumber")
            ErrorCode = CInt(Number(row, "ErrorCode"))
            ErrorMessage = Text(row, "ErrorMessage")
        End Sub

        Protected Overrides Function KindValues() As Dictionary(Of String, Object)
            ' ItemType O marks a quantity item; TicketOrderItem writes T.
            Return New Dictionary(Of String, Object) From {
                {"ItemType", "O"}, {"CanceledQuantity", CanceledQuantity}, {"ReservationNumber", ReservationNumber},
                {"ErrorCode", ErrorCode}, {"ErrorMessage", ErrorMessage}}
        End Function
    End Class
End Namespace

''' <summary>
''' Confirms one order item by ID and reservation number, with an OrderError giving its outcome.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class OrderItemConfirmation
    Inherits AbstractOrderItemConfirmation

    Public Property OrderItemID As String
    Public Property ReservationNumber As String
    Public Property OrderError As OrderError
End Class

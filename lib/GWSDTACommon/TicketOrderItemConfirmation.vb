''' <summary>
''' Confirms a ticket order item by its ID, with confirmations for its ticket items.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class TicketOrderItemConfirmation
    Inherits AbstractOrderItemConfirmation

    Public Property TicketOrderItemID As String
    Public Property TicketItemConfirmations As TicketItemConfirmation()
End Class

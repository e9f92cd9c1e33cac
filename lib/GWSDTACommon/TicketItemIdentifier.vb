''' <summary>
''' Groups the ticket identifiers that belong to one ticket order item.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class TicketItemIdentifier
    Public Property TicketOrderItemID As String
    Public Property TicketItems As TicketIdentifier()
End Class

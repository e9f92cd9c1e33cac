''' <summary>
''' An order item whose tickets are listed as TicketItems.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class TicketOrderItem
    Inherits OrderItem

    Public Property ValidFrom As Date
    ''' <summary>
    ''' XmlSerializer writes ValidFrom only when this is True and sets it to True when it reads one.
    ''' </summary>
    <XmlIgnore> Public Property ValidFromSpecified As Boolean
    Public Property IsDepotTicket As Boolean
    Public Property TicketItems As TicketItem()
End Class

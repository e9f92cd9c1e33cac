''' <summary>
''' Base of the two order-item confirmation kinds; the XmlInclude list lets the serializer read and
''' write each kind in this type's place.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales"), XmlInclude(GetType(OrderItemConfirmation)), XmlInclude(GetType(TicketOrderItemConfirmation))>
Public MustInherit Class AbstractOrderItemConfirmation
    Public Property ContactID As String
End Class

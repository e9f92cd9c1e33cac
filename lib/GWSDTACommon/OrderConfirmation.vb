''' <summary>
''' Answers an order with its ID, the transaction contact, and item confirmations of any
''' AbstractOrderItemConfirmation subtype.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class OrderConfirmation
    Public Property OrderID As String
    Public Property TransactionContactID As String
    Public Property OrderItemConfirmations As AbstractOrderItemConfirmation()
End Class

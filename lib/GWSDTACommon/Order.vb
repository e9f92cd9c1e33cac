''' <summary>
''' A sales order: header numbers and date, the delivery mode, a contact, attributes, and the order
''' items it contains.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class Order
    Public Property Id As String
    Public Property ConfirmationNumber As String
    Public Property PaymentTransactionCode As String
    Public Property VoucherNumber As String
    Public Property [Date] As Date
    Public Property DeliveryMode As DeliveryModeEnum
    ''' <summary>
    ''' XmlSerializer writes DeliveryMode only when this is True and sets it on reading one; the
    ''' flag itself never appears in the XML.
    ''' </summary>
    <XmlIgnore> Public Property DeliveryModeSpecified As Boolean
    Public Property Contact As Contact
    Public Property Attributes As Attribute()
    Public Property OrderItems As OrderItem()
End Class

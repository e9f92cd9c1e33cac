''' <summary>
''' Pairs an order with the seller it belongs to.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class OrderInformation
    Public Property Order As Order
    Public Property Seller As Seller
End Class

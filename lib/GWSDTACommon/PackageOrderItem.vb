''' <summary>
''' An order item that bundles further order items as its package sub-items.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class PackageOrderItem
    Inherits OrderItem

    Public Property PackageOrderSubItems As OrderItem()
End Class

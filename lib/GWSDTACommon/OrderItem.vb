''' <summary>
''' One order line; the XmlInclude entries let an OrderItem-typed element or array carry ticket and
''' package subtypes, marked by xsi:type.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales"), XmlInclude(GetType(TicketOrderItem)), XmlInclude(GetType(PackageOrderItem))>
Public Class OrderItem
    Public Property Id As String
    Public Property ProductId As String
    Public Property ConsumerCategoryId As String
    Public Property PriceCategoryId As String
    Public Property Quantity As ULong
    Public Property UnitPrice As Price
    Public Property OrderType As OrderTypeCode
    Public Property Contact As Contact
    Public Property Attributes As Attribute()
    ''' <summary>
    ''' Items nest recursively, so each item can hold child items of any OrderItem type, including
    ''' the derived ones.
    ''' </summary>
    Public Property OrderItems As OrderItem()
End Class

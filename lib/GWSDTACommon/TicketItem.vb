''' <summary>
''' A single ticket within a ticket order item, with its permission serial number, identifications,
''' contact and attributes.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class TicketItem
    Public Property Id As String
    Public Property PermissionSerialNumber As String
    Public Property IsBookingWithoutDatacarrier As Boolean
    Public Property Identifications As Identification()
    Public Property Contact As Contact
    Public Property Attributes As Attribute()
End Class

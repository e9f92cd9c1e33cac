''' <summary>
''' Identifies a consumption by its ticket item, its reservation and a permission serial number.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class ConsumptionIdentifier
    Public Property TicketItemId As String
    Public Property ReservationId As String
    Public Property PermissionSerialNumber As String
End Class

''' <summary>
''' Identifies the ticket seller by an ID and a name.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class Seller
    Public Property TicketSellerID As String
    Public Property TicketSellerName As String
End Class

''' <summary>
''' Identifies one ticket item by its ID and reservation number.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class TicketIdentifier
    Public Property TicketItemID As String
    Public Property ReservationNumber As String
End Class

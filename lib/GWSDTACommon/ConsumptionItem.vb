''' <summary>
''' A ticket item and its reservation, together with the permission status they carry.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class ConsumptionItem
    Public Property TicketItemId As String
    Public Property ReservationId As String
    Public Property Permission As PermissionStatusEnum

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets all three properties; the empty constructor is the one XmlSerializer uses when reading.
    ''' </summary>
    Public Sub New(ticketItemId As String, reservationId As String, permission As PermissionStatusEnum)
        Me.TicketItemId = ticketItemId
        Me.ReservationId = reservationId
        Me.Permission = permission
    End Sub
End Class

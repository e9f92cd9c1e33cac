Namespace GDTAPersist
    ''' <summary>
    ''' What the consumption check needs of a booked ticket; a ticket of a sub item has the first ticket of its
    ''' main item as MainIdentifier.
    ''' </summary>
    Public Class ConsumptionIdentifier
        Public Property TicketItemId As String
        Public Property ReservationId As String
        Public Property ACReservationId As String
        Public Property IntegrationStatus As EIntegrationStatus
        Public Property MainIdentifier As ConsumptionIdentifier

        Public Shared Function Retrieve(partner As GPartner, ticketItemId As String, mdb As GMDB) As ConsumptionIdentifier
            ' Joined to its OrderItem only to read Main_Id. Only tickets with OperationType 0
            ' match, and the first row is returned.
            For Each row In Query(mdb, "SELECT ti.*, oi.Main_Id FROM TicketItem ti JOIN OrderItem oi ON oi.PartnerCompanyCode=ti.PartnerCompanyCode AND oi.PartnerCode=ti.PartnerCode AND oi.Order_Id=ti.Order_Id AND oi.Id=ti.OrderItem_Id " &
                                  "WHERE ti.PartnerCompanyCode=? AND ti.PartnerCode=? AND ti.Id=? AND ti.OperationType=0", partner.CompanyCode.Value, partner.Code.Value, ticketItemId)
                Dim result As New ConsumptionIdentifier With {
                    .TicketItemId = Text(row, "Id"), .ReservationId = Text(row, "ReservationNumber"),
                    .ACReservationId = Text(row, "ACReservationNumber"), .IntegrationStatus = CType(Number(row, "IntegrationStatus"), EIntegrationStatus)}
                ' Empty for a ticket of a main item, which leaves MainIdentifier as Nothing.
                Dim mainId = Text(row, "Main_Id")
                Dim mainTicketId As String = Nothing
                ' mainTicketId is passed to receive the main item's ticket with the lowest Id in
                ' the database's ordering. With text ids, T10 sorts before T2.
                If mainId <> "" AndAlso QueryValue(mdb, "SELECT Id FROM TicketItem WHERE PartnerCompanyCode=? AND PartnerCode=? AND Order_Id=? AND OrderItem_Id=? ORDER BY Id",
                                                  mainTicketId, partner.CompanyCode.Value, partner.Code.Value, Text(row, "Order_Id"), mainId) Then
                    ' Recursion stops after one step because the main item's ticket has an empty
                    ' Main_Id. If that ticket is not OperationType 0, this gives Nothing.
                    result.MainIdentifier = Retrieve(partner, mainTicketId, mdb)
                End If
                Return result
            Next
            Return Nothing
        End Function
    End Class
End Namespace

''' <summary>
''' The partner of company C3, whose access control is a T370 server (its stand-in): tickets become T370
''' permissions that follow the blocks and cancellations sent as SOAP.
''' </summary>
<Collection("service")>
Public Class T370Tests

    Private ReadOnly Service As ServiceFixture
    Private ReadOnly Client As DtaClient

    ''' <summary>
    ''' Gets the shared "service" collection fixture and keeps it so that a test can restart the
    ''' service, while all calls go through a client acting for company C3.
    ''' </summary>
    Public Sub New(service As ServiceFixture)
        Me.Service = service
        Client = service.Client("client-370", "C3")
    End Sub

    <Fact>
    Public Sub A_booked_ticket_is_a_T370_permission_that_blocks_and_cancellations_change()
        ' A fresh id keeps barcodes and permission serial numbers apart among tests that share one
        ' fixture.
        Dim id = ServiceFixture.NewId()
        Dim barcode = New BarcodeIdentification With {.Identificator = "TB" & id, .Symbology = BarcodeSymbologyEnum.BarCode}
        ' The ticket confirmation is kept because cancelling needs its TicketItemID and
        ' ReservationNumber.
        Dim ticket = DirectCast(Client.BookOrders({ServiceFixture.TicketOrder(id, barcode.Identificator)}).Single().OrderItemConfirmations.Single(), TicketOrderItemConfirmation).TicketItemConfirmations.Single()
        ' A permission's serial number is built from the id and an index, so id 42 gives
        ' "PSN-42-0".
        Assert.Equal("T-DAY-ADULT", Client.GetPermission($"PSN-{id}-0").ProductId)
        Assert.Empty(Client.BlockIdentifications({New BlockIdentificationCallItem With {.Identification = barcode}}))
        Assert.Equal(PermissionStatusEnum.Blocked, Client.GetPermissions(barcode, Nothing, False, Nothing, False, False).Single().Status)
        ' The order item id is the fresh id with "-T" appended.
        Client.CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = id & "-T",
            .TicketItems = {New TicketIdentifier With {.TicketItemID = ticket.TicketItemID, .ReservationNumber = ticket.ReservationNumber}}}})
        ' Cancelling turns the blocked permission into Invalidated.
        Assert.Equal(PermissionStatusEnum.Invalidated, Client.GetPermission($"PSN-{id}-0").Status)
    End Sub

    <Fact>
    Public Sub A_ticket_booked_after_a_restart_of_the_service_gets_a_T370_permission_of_its_own()
        Dim before = ServiceFixture.NewId(), after = ServiceFixture.NewId()
        Client.BookOrders({ServiceFixture.TicketOrder(before, "TR" & before)})
        Service.Restart()
        Client.BookOrders({ServiceFixture.TicketOrder(after, "TR" & after)})
        Dim barcode = New BarcodeIdentification With {.Identificator = "TR" & after, .Symbology = BarcodeSymbologyEnum.BarCode}
        ' Exactly one serial, the new id's, shows that the booking after the restart did not reuse
        ' the earlier permission.
        Assert.Equal({$"PSN-{after}-0"}, Client.GetPermissions(barcode, Nothing, False, Nothing, False, False).Select(Function(p) p.PermissionSerialNumber))
        Assert.Empty(Client.BlockPermissions({New BlockPermissionCallItem With {.PermissionSerialNumber = $"PSN-{after}-0"}}))
        ' Blocking the new permission leaves the one booked before the restart Valid.
        Assert.Equal(PermissionStatusEnum.Valid, Client.GetPermission($"PSN-{before}-0").Status)
    End Sub

End Class

''' <summary>
''' Each access-control operation sent as SOAP to the running service by the partner of company 01, whose access
''' control is HS2: the service reaches the HS2 stand-in through GSDControl.
''' </summary>
<Collection("service")>
Public Class HS2Tests

    Private ReadOnly Service As ServiceFixture
    ''' <summary>
    ''' Logged in as client-hs2 for contractor 01, so the service handles each call through HS2
    ''' rather than through the DTA database alone.
    ''' </summary>
    Private ReadOnly Client As DtaClient

    Public Sub New(service As ServiceFixture)
        Me.Service = service
        Client = service.Client("client-hs2", "01")
    End Sub

    ''' <summary>Books one ticket on the barcode; its permission serial number is PSN-id-0.</summary>
    Private Function Book(id As String, barcode As String) As TicketItemConfirmation
        ' Each Single throws unless the service answers exactly one order, one item and one
        ' ticket. The DirectCast fails unless that item is a ticket item.
        Return DirectCast(Client.BookOrders({ServiceFixture.TicketOrder(id, barcode)}).Single().OrderItemConfirmations.Single(), TicketOrderItemConfirmation).TicketItemConfirmations.Single()
    End Function

    Private Function Barcode(text As String) As BarcodeIdentification
        Return New BarcodeIdentification With {.Identificator = text, .Symbology = BarcodeSymbologyEnum.BarCode}
    End Function

    ''' <summary>A passage of the paper ticket at the stand-in's gate: 0 accepted, 2 blocked.</summary>
    Private Function Pass(text As String) As Integer
        ' NewId yields lowercase hex, so here a barcode such as "HB" & id reaches the gate all in
        ' capitals.
        Return Service.HS2.Pass(GHandShake.GGlobal.EACHS2Coding.eacBarcode, text.ToUpperInvariant(), "Main", "G1", "G1", True)
    End Function

    <Fact>
    Public Sub BookOrders_sends_each_ticket_to_HS2_as_a_permission_of_its_product()
        Dim id = ServiceFixture.NewId()
        Assert.True(Book(id, "HB" & id).OrderError.SuccessfulFlag)
        ' For id abc the expected number is "12-HBabc/DTA-01-D2-abc-T0". It combines the barcode,
        ' contractor 01 and the ticket id abc-T0 that TicketOrder assigns.
        Assert.Equal($"12-HB{id}/DTA-01-D2-{id}-T0", ServiceFixture.Scalar("SELECT ACReservationNumber FROM TicketItem WHERE Order_Id=?", id))
        ' TicketOrder numbers permissions PSN-id-index, so the only ticket is PSN-id-0.
        Dim permission = Client.GetPermission($"PSN-{id}-0")
        Assert.Equal(PermissionStatusEnum.Valid, permission.Status)
        ' The order asks for product DAY in category ADULT, yet HS2 reports T-DAY-ADULT. The
        ' permission's product id is therefore not the ordered ProductId.
        Assert.Equal("T-DAY-ADULT", permission.ProductId)
        Assert.Equal(Today, permission.ValidFrom)
        ' Right after booking, the gate accepts the ticket.
        Assert.Equal(0, Pass("HB" & id))
    End Sub

    <Fact>
    Public Sub CancelTicketItems_cancels_the_HS2_permission()
        Dim id = ServiceFixture.NewId()
        Dim ticket = Book(id, "HC" & id)
        ' The ticket order item id is id & "-T", as TicketOrder builds it. The ticket is named by
        ' the id and reservation number of its confirmation.
        Dim errors = Client.CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = id & "-T",
            .TicketItems = {New TicketIdentifier With {.TicketItemID = ticket.TicketItemID, .ReservationNumber = ticket.ReservationNumber}}}})
        ' The cancel counts as successful whether the service returns no error array or an empty
        ' one.
        Assert.True(errors Is Nothing OrElse errors.Length = 0)
        ' Once cancelled, HS2 no longer knows the permission, and GetPermission answers Nothing.
        Assert.Null(Client.GetPermission($"PSN-{id}-0"))
        ' The DTA database flags the ticket's row with OperationType 0 as cancelled as well.
        Assert.Equal(1, CInt(ServiceFixture.Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND OperationType=0", id)))
        ' The cancelled ticket gets 1 at the gate, which is neither the 0 of acceptance nor the 2
        ' of a block.
        Assert.Equal(1, Pass("HC" & id))
    End Sub

    <Fact>
    Public Sub GetPermissions_lists_the_permissions_of_the_data_carrier()
        Dim first = ServiceFixture.NewId(), second = ServiceFixture.NewId()
        Book(first, "HG" & first)
        ' The second order reuses the first barcode, so one data carrier holds two permissions.
        Book(second, "HG" & first)
        Dim permissions = Client.GetPermissions(Barcode("HG" & first), Nothing, False, Nothing, False, True)
        ' OrderBy on a Boolean key puts False before True. The first id's serial therefore comes
        ' first, whatever order HS2 lists them in.
        Assert.Equal({$"PSN-{first}-0", $"PSN-{second}-0"}, permissions.Select(Function(p) p.PermissionSerialNumber).OrderBy(Function(n) n = $"PSN-{second}-0"))
    End Sub

    <Fact>
    Public Sub BlockIdentifications_stops_the_data_carrier_and_blocks_its_permissions_until_UnblockIdentifications()
        Dim id = ServiceFixture.NewId()
        Book(id, "HI" & id)
        ' Success is an empty error array.
        Assert.Empty(Client.BlockIdentifications({New BlockIdentificationCallItem With {.Identification = Barcode("HI" & id), .Reason = "lost"}}))
        ' Blocking the carrier stops it at the gate.
        Assert.Equal(2, Pass("HI" & id))
        Assert.Equal(PermissionStatusEnum.Blocked, Client.GetPermission($"PSN-{id}-0").Status)
        ' The block shows both when the permission is looked up by serial number and when it is
        ' listed through its carrier.
        Assert.Equal(PermissionStatusEnum.Blocked, Client.GetPermissions(Barcode("HI" & id), Nothing, False, Nothing, False, False).Single().Status)
        Assert.Empty(Client.UnblockIdentifications({Barcode("HI" & id)}))
        Assert.Equal(PermissionStatusEnum.Valid, Client.GetPermission($"PSN-{id}-0").Status)
        Assert.Equal(0, Pass("HI" & id))
        ' An unknown carrier does not make the call throw; its single item comes back with error
        ' 22.
        Assert.Equal(22, Client.BlockIdentifications({New BlockIdentificationCallItem With {.Identification = Barcode("unknown" & id)}}).Single().ErrorCode)
    End Sub

    <Fact>
    Public Sub BlockPermissions_blocks_the_permission_until_UnblockPermissions()
        Dim id = ServiceFixture.NewId()
        Book(id, "HP" & id)
        Assert.Empty(Client.BlockPermissions({New BlockPermissionCallItem With {.PermissionSerialNumber = $"PSN-{id}-0", .Reason = "fraud"}}))
        Assert.Equal(PermissionStatusEnum.Blocked, Client.GetPermission($"PSN-{id}-0").Status)
        Assert.Empty(Client.UnblockPermissions({$"PSN-{id}-0"}))
        Assert.Equal(PermissionStatusEnum.Valid, Client.GetPermission($"PSN-{id}-0").Status)
        ' An unknown serial number gives error 20 for that item, not an exception.
        Assert.Equal(20, Client.UnblockPermissions({"PSN-unknown"}).Single().ErrorCode)
    End Sub

    <Fact>
    Public Sub CheckOrderConsumptionStatus_answers_whether_the_ticket_passed_a_gate()
        Dim used = ServiceFixture.NewId(), unused = ServiceFixture.NewId()
        Dim usedTicket = Book(used, "HU" & used), unusedTicket = Book(unused, "HU" & unused)
        ' Only the first ticket passes a gate; the gate's answer is not checked.
        Pass("HU" & used)
        Dim items = Client.CheckOrderConsumptionStatus({
            New ConsumptionIdentifier With {.TicketItemId = usedTicket.TicketItemID, .ReservationId = usedTicket.ReservationNumber},
            New ConsumptionIdentifier With {.TicketItemId = unusedTicket.TicketItemID, .ReservationId = unusedTicket.ReservationNumber}})
        ' Answers follow request order: the ticket that passed is Consumed, the other is still
        ' Valid.
        Assert.Equal(New PermissionStatusEnum() {PermissionStatusEnum.Consumed, PermissionStatusEnum.Valid}, items.Select(Function(i) i.Permission).ToArray())
    End Sub

    <Fact>
    Public Sub CheckOnlineStatus_lists_the_locations_that_HS2_counts()
        ' The test only requires an online location named Venue among those listed.
        Assert.Contains(Client.CheckOnlineStatus(), Function(l) l.AccessLocationName = "Venue" AndAlso l.SystemOnlineFlag)
    End Sub

End Class

''' <summary>
''' Each operation sent as SOAP to the running service by the partner of company C1, which has no access-control
''' system (NAC): the DTA database alone books and cancels.
''' </summary>
<Collection("service")>
Public Class NacTests

    Private ReadOnly Service As ServiceFixture
    Private ReadOnly Client As DtaClient

    Public Sub New(service As ServiceFixture)
        Me.Service = service
        ' Logs in as client-nac for contractor C1. Bookings and cancels touch only the DTA
        ' database, and block requests are refused item by item.
        Client = service.Client("client-nac", "C1")
    End Sub

    <Fact>
    Public Sub GetVersion_answers_the_version_of_the_database()
        ' A client without an authentication header still gets the version.
        Dim version = New DtaClient(Service.Url, Nothing).GetVersion()
        ' The answer must equal the DtaVersion row read directly over ODBC.
        Assert.Equal(ServiceFixture.Scalar("SELECT Version FROM DtaVersion"), version.DatabaseVersion)
        Assert.Equal("V9", version.InterfaceVersion)
    End Sub

    <Fact>
    Public Sub GetProductCatalog_answers_the_catalog_of_the_partner()
        ' The catalog comes back as XML elements in Any. Single requires exactly one element: the
        ' Product DAY that TicketOrder books.
        Dim product = Client.GetProductCatalog().Any.Single()
        Assert.Equal("Product", product.LocalName)
        Assert.Equal("DAY", product.GetAttribute("ProductId"))
    End Sub

    <Fact>
    Public Sub GetContractorData_answers_the_contractor_of_the_contract()
        ' Contractor data arrives as attributes, and CompanyCode must match the contractor of the
        ' login.
        Assert.Equal("C1", Client.GetContractorData().AnyAttr.Single(Function(a) a.Name = "CompanyCode").Value)
    End Sub

    <Fact>
    Public Sub BookOrders_stores_the_order_its_tickets_and_its_contact()
        Dim id = ServiceFixture.NewId()
        ' Two barcodes make one ticket item of quantity 2 with tickets id-T0 and id-T1.
        Dim confirmation = Client.BookOrders({ServiceFixture.TicketOrder(id, "BC-" & id & "-0", "BC-" & id & "-1")}).Single()
        Dim tickets = DirectCast(confirmation.OrderItemConfirmations.Single(), TicketOrderItemConfirmation).TicketItemConfirmations
        Assert.Equal(2, tickets.Length)
        Assert.All(tickets, Sub(t) Assert.True(t.OrderError.SuccessfulFlag))
        Dim rows = ServiceFixture.Query("SELECT ReservationNumber, ContactId FROM TicketItem WHERE Order_Id=? ORDER BY Id", id)
        ' Read in Id order, the stored rows must carry the reservation numbers in confirmation
        ' order, so ticket 0 is stored before ticket 1.
        Assert.Equal(tickets.Select(Function(t) t.ReservationNumber), rows.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' The contact is stored under company C1 with the ContactID the confirmation answers as
        ' TransactionContactID.
        Assert.Equal("Muster", ServiceFixture.Scalar("SELECT LastName FROM Contact WHERE CompanyCode='C1' AND ContactID=?", confirmation.TransactionContactID))
        ' An order without a seller is booked as well.
        Dim withoutSeller = ServiceFixture.TicketOrder(ServiceFixture.NewId(), "BC-" & id & "-2")
        ' A fresh id keeps the order from being answered as a repeat of an earlier booking, as
        ' RuleTests shows happens for a reused id.
        withoutSeller.Seller = Nothing
        Assert.True(DirectCast(Client.BookOrders({withoutSeller}).Single().OrderItemConfirmations.Single(), TicketOrderItemConfirmation).TicketItemConfirmations.Single().OrderError.SuccessfulFlag)
    End Sub

    <Fact>
    Public Sub CancelItems_cancels_part_of_the_quantity_in_a_cancellation_order()
        Dim id = ServiceFixture.NewId()
        Dim item = DirectCast(Client.BookOrders({ServiceFixture.ItemOrder(id, 3)}).Single().OrderItemConfirmations.Single(), OrderItemConfirmation)
        ' Cancels 2 of the 3 units, leaving 1 booked.
        Dim errors = Client.CancelItems({New ItemIdentifier With {.OrderItemID = item.OrderItemID, .ReservationNumber = item.ReservationNumber, .Quantity = 2}})
        Assert.True(errors Is Nothing OrElse errors.Length = 0)
        Assert.Equal(2, CInt(ServiceFixture.Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=? AND OperationType=0", id)))
        ' The cancel is stored as one new DTAOrder whose CanceledId points to the original order.
        Assert.Equal(1, CInt(ServiceFixture.Scalar("SELECT count(*) FROM DTAOrder WHERE CanceledId=?", id)))
        ' A sub item of 6 a unit is stored as 18 for 3 units, so cancelling 1 of the 3 takes 6 of them.
        Dim mainId = ServiceFixture.NewId()
        Dim withSubItem = ServiceFixture.ItemOrder(mainId, 3)
        withSubItem.Order.OrderItems(0).OrderItems = {New OrderItem With {.Id = mainId & "-S", .ProductId = "PARK", .ConsumerCategoryId = "ADULT", .PriceCategoryId = "STD",
                                                                         .Quantity = 6, .UnitPrice = New Price With {.Amount = 1D, .CurrencyCode = CurrencyCode.CHF}}}
        ' First rather than Single, because with the sub item the confirmation holds more than one
        ' entry, and the first is taken as the main item.
        Dim mainItem = DirectCast(Client.BookOrders({withSubItem}).Single().OrderItemConfirmations.First(), OrderItemConfirmation)
        Client.CancelItems({New ItemIdentifier With {.OrderItemID = mainItem.OrderItemID, .ReservationNumber = mainItem.ReservationNumber, .Quantity = 1}})
        ' The sub item's row is the one with a Main_Id. Of its 18 stored units, 6 are cancelled.
        Assert.Equal(6, CInt(ServiceFixture.Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=? AND OperationType=0 AND Main_Id IS NOT NULL", mainId)))
    End Sub

    <Fact>
    Public Sub CancelTicketItems_cancels_only_the_tickets_named()
        Dim id = ServiceFixture.NewId()
        Dim item = DirectCast(Client.BookOrders({ServiceFixture.TicketOrder(id, "BC-" & id & "-0", "BC-" & id & "-1")}).Single().OrderItemConfirmations.Single(), TicketOrderItemConfirmation)
        Dim first = item.TicketItemConfirmations(0)
        Dim errors = Client.CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = item.TicketOrderItemID,
            .TicketItems = {New TicketIdentifier With {.TicketItemID = first.TicketItemID, .ReservationNumber = first.ReservationNumber}}}})
        Assert.True(errors Is Nothing OrElse errors.Length = 0)
        Dim rows = ServiceFixture.Query("SELECT Id, IsCanceled FROM TicketItem WHERE Order_Id=? AND OperationType=0 ORDER BY Id", id)
        ' Only the named ticket is flagged, so in Id order the flags read 1, 0.
        Assert.Equal({1, 0}, rows.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(1))))
    End Sub

    <Fact>
    Public Sub Block_and_unblock_of_identifications_are_not_supported()
        Dim barcode = New BarcodeIdentification With {.Identificator = "BC-1", .Symbology = BarcodeSymbologyEnum.BarCode}
        ' The call is not refused as a whole; each item comes back with error 11.
        Assert.Equal(11, Client.BlockIdentifications({New BlockIdentificationCallItem With {.Identification = barcode}}).Single().ErrorCode)
        Assert.Equal(11, Client.UnblockIdentifications({barcode}).Single().ErrorCode)
    End Sub

    <Fact>
    Public Sub Block_and_unblock_of_permissions_are_not_supported()
        Assert.Equal(11, Client.BlockPermissions({New BlockPermissionCallItem With {.PermissionSerialNumber = "PSN-1"}}).Single().ErrorCode)
        Assert.Equal(11, Client.UnblockPermissions({"PSN-1"}).Single().ErrorCode)
    End Sub

    <Fact>
    Public Sub CheckOrderConsumptionStatus_answers_from_the_booked_tickets()
        Dim id = ServiceFixture.NewId()
        Dim ticket = DirectCast(Client.BookOrders({ServiceFixture.TicketOrder(id, "BC-" & id)}).Single().OrderItemConfirmations.Single(), TicketOrderItemConfirmation).TicketItemConfirmations.Single()
        Dim items = Client.CheckOrderConsumptionStatus({
            New ConsumptionIdentifier With {.TicketItemId = ticket.TicketItemID, .ReservationId = ticket.ReservationNumber},
            New ConsumptionIdentifier With {.TicketItemId = ticket.TicketItemID, .ReservationId = "other"},
            New ConsumptionIdentifier With {.TicketItemId = "unknown", .ReservationId = "unknown"}})
        ' In order: ticket and reservation both match, so Blocked; same ticket with a wrong
        ' reservation, so Invalidated; unknown ticket, so Blocked. An unused ticket is thus
        ' Blocked here, whereas HS2 answers Valid.
        Assert.Equal(New PermissionStatusEnum() {PermissionStatusEnum.Blocked, PermissionStatusEnum.Invalidated, PermissionStatusEnum.Blocked}, items.Select(Function(i) i.Permission).ToArray())
    End Sub

    <Fact>
    Public Sub CheckOnlineStatus_has_no_access_location()
        ' The service may answer Nothing; If turns that into an empty array, so either passes.
        Assert.Empty(If(Client.CheckOnlineStatus(), {}))
    End Sub

    <Fact>
    Public Sub GetPermission_and_GetPermissions_answer_the_booked_tickets()
        Dim first = ServiceFixture.NewId(), second = ServiceFixture.NewId()
        Dim barcode = New BarcodeIdentification With {.Identificator = "BC-" & first}
        Dim ticket = DirectCast(Client.BookOrders({ServiceFixture.TicketOrder(first, barcode.Identificator)}).Single().OrderItemConfirmations.Single(), TicketOrderItemConfirmation).TicketItemConfirmations.Single()
        ' Second order on the same barcode, so one carrier holds two permissions.
        Client.BookOrders({ServiceFixture.TicketOrder(second, barcode.Identificator)})
        Dim permission = Client.GetPermission($"PSN-{second}-0")
        Assert.Equal(PermissionStatusEnum.Valid, permission.Status)
        ' Here the product id is DAY as ordered, unlike the HS2 case.
        Assert.Equal("DAY", permission.ProductId)
        ' An unknown serial number gives Nothing, not an exception.
        Assert.Null(Client.GetPermission("PSN-unknown"))
        Client.CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = first & "-T",
            .TicketItems = {New TicketIdentifier With {.TicketItemID = ticket.TicketItemID, .ReservationNumber = ticket.ReservationNumber}}}})
        ' The interpolation expects a permission to print as its serial number. The cancelled
        ' permission stays listed, as Invalidated.
        Assert.Equal({$"PSN-{first}-0 Invalidated", $"PSN-{second}-0 Valid"}, Client.GetPermissions(barcode, Nothing, False, Nothing, False, False).Select(Function(p) $"{p} {p.Status}"))
        ' With these arguments only the valid permission of the second order remains.
        Assert.Equal({$"PSN-{second}-0"}, Client.GetPermissions(barcode, Today, True, Today, True, True).Select(Function(p) p.PermissionSerialNumber))
        ' Yesterday's date as the fourth argument leaves nothing listed, and a Nothing answer
        ' counts as empty.
        Assert.Empty(If(Client.GetPermissions(barcode, Nothing, False, Today.AddDays(-1), True, False), {}))
    End Sub

End Class

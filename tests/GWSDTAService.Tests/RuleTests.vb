''' <summary>
''' The rules the operations rest on: login, idempotent booking, the cancel checks, the publication lock, and the
''' log file, flow files and log filters that every call writes (web.config: logPath scratch/dta, logFlow, a Debug
''' filter for catalog 01-*).
''' </summary>
<Collection("service")>
Public Class RuleTests

    Private ReadOnly Service As ServiceFixture
    Private ReadOnly Client As DtaClient

    Public Sub New(service As ServiceFixture)
        Me.Service = service
        Client = service.Client("client-nac", "C1")
    End Sub

    ''' <summary>
    ''' The log folder sits under the repository root, where the log and flow tests read what the
    ''' host wrote.
    ''' </summary>
    Private ReadOnly Property LogFolder As String
        Get
            Return Path.Combine(Service.Root, "scratch", "dta")
        End Get
    End Property

    <Fact>
    Public Sub Login_is_refused_for_a_wrong_password_or_another_contractor()
        ' A wrong password and a contractor this client is not bound to both surface as
        ' SoapException. The first message is matched only up to the client id.
        Assert.Contains("Login error (ClientId=client-nac", Assert.Throws(Of SoapException)(Sub() Service.Client("client-nac", "C1", "wrong").GetProductCatalog()).Message)
        Assert.Contains("Login error (invalid contractorId C3)", Assert.Throws(Of SoapException)(Sub() Service.Client("client-nac", "C3").GetProductCatalog()).Message)
    End Sub

    <Fact>
    Public Sub BookOrders_books_an_order_id_once_and_answers_the_first_confirmation_again()
        Dim id = ServiceFixture.NewId()
        Dim first = DirectCast(Client.BookOrders({ServiceFixture.ItemOrder(id, 2)}).Single().OrderItemConfirmations.Single(), OrderItemConfirmation)
        ' Same order id again: nothing new is booked, and the first confirmation is answered.
        Dim again = DirectCast(Client.BookOrders({ServiceFixture.ItemOrder(id, 2)}).Single().OrderItemConfirmations.Single(), OrderItemConfirmation)
        Assert.Equal(first.ReservationNumber, again.ReservationNumber)
        Assert.Equal(1, CInt(ServiceFixture.Scalar("SELECT count(*) FROM DTAOrder WHERE Id=?", id)))
    End Sub

    <Fact>
    Public Sub CancelItems_refuses_a_zero_or_too_high_quantity_a_wrong_reservation_and_an_unknown_item()
        Dim id = ServiceFixture.NewId()
        Dim item = DirectCast(Client.BookOrders({ServiceFixture.ItemOrder(id, 3)}).Single().OrderItemConfirmations.Single(), OrderItemConfirmation)
        ' Each error answers the item at the same position: 15 for quantity 0, 25 for 4 of 3
        ' booked, 21 for the wrong reservation, 22 for the unknown item.
        Dim errors = Client.CancelItems({
            New ItemIdentifier With {.OrderItemID = item.OrderItemID, .ReservationNumber = item.ReservationNumber, .Quantity = 0},
            New ItemIdentifier With {.OrderItemID = item.OrderItemID, .ReservationNumber = item.ReservationNumber, .Quantity = 4},
            New ItemIdentifier With {.OrderItemID = item.OrderItemID, .ReservationNumber = "other", .Quantity = 1},
            New ItemIdentifier With {.OrderItemID = "unknown" & id, .ReservationNumber = item.ReservationNumber, .Quantity = 1}})
        Assert.Equal({15, 25, 21, 22}, errors.Select(Function(e) e.ErrorCode))
        ' None of the refused cancels touched the stored quantity.
        Assert.Equal(0, CInt(ServiceFixture.Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=?", id)))
    End Sub

    <Fact>
    Public Sub Nothing_is_booked_or_cancelled_while_the_catalog_is_being_published()
        Dim id = ServiceFixture.NewId()
        Dim item = DirectCast(Client.BookOrders({ServiceFixture.ItemOrder(id, 3)}).Single().OrderItemConfirmations.Single(), OrderItemConfirmation)
        ' This row in PartnerContractLock locks C1's catalog as being published.
        ServiceFixture.Query("INSERT INTO PartnerContractLock VALUES ('C1', 'P1', 'C1', 'K1')")
        Try
            ' Booking is refused as a whole with a SoapException.
            Assert.Contains("Catalog is being published", Assert.Throws(Of SoapException)(Sub() Client.BookOrders({ServiceFixture.ItemOrder(ServiceFixture.NewId(), 1)})).Message)
            ' Cancelling does not throw, yet the stored quantity stays unchanged.
            Client.CancelItems({New ItemIdentifier With {.OrderItemID = item.OrderItemID, .ReservationNumber = item.ReservationNumber, .Quantity = 1}})
            Assert.Equal(0, CInt(ServiceFixture.Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=?", id)))
        Finally
            ' Removes every lock row even when an assertion failed, so later tests on the shared
            ' database can book again.
            ServiceFixture.Query("DELETE FROM PartnerContractLock")
        End Try
    End Sub

    <Fact>
    Public Sub Each_call_is_logged_with_its_partner_and_each_request_keeps_its_flow()
        Dim id = ServiceFixture.NewId()
        Client.BookOrders({ServiceFixture.ItemOrder(id, 1)})
        ' The host is shared, so dta.log also holds lines from other tests.
        Dim lines = File.ReadAllLines(Path.Combine(LogFolder, "dta.log"))
        ' The line names the partner as C1-P1 with K1 and ends with the state that carries the
        ' confirmation number CN-id.
        Assert.Contains(lines, Function(l) l.Contains(" INFO     C1-P1     K1 ") AndAlso l.Contains("BookOrders") AndAlso l.EndsWith($"Transaction done (CN-{id})"))
        ' Each request gets a flow folder per operation, named by partner, K1 and order id.
        Dim flow = Path.Combine(LogFolder, "flow", "BookOrders", $"C1-P1-K1-{id}")
        Assert.Contains(Directory.GetFiles(flow), Function(f) Path.GetFileName(f).StartsWith("FromVendor-") AndAlso File.ReadAllText(f).Contains($"CN-{id}"))
        Assert.Contains(Directory.GetFiles(flow), Function(f) Path.GetFileName(f).StartsWith("ToVendor-"))
        ' The audit log in the database keeps the same state text for C1.
        Assert.Contains(ServiceFixture.Query("SELECT State FROM AuditLog WHERE Partner_CompanyCode='C1' AND Service=3").Rows.Cast(Of DataRow), Function(r) CStr(r(0)) = $"Transaction done (CN-{id})")
    End Sub

    <Fact>
    Public Sub A_log_filter_writes_the_debug_lines_of_its_catalog_only()
        ' One call from each partner, so only the filter decides which partner's debug lines
        ' appear.
        Service.Client("client-hs2", "01").GetProductCatalog()
        Client.GetProductCatalog()
        Dim lines = File.ReadAllLines(Path.Combine(LogFolder, "dta.log"))
        Assert.Contains(lines, Function(l) l.Contains(" DEBUG    01-P1 ") AndAlso l.Contains("Database: Search catalog data"))
        ' The C1 call leaves no DEBUG line, because the filter covers only catalog 01-*.
        Assert.DoesNotContain(lines, Function(l) l.Contains(" DEBUG    C1-P1 "))
    End Sub

End Class

Imports GACHSH2.Tests.HS2Host
Imports GKDLibCS.Coding.Handshake

''' <summary>The rules the jobs rest on: control lookup, permission rules, the HS2 barcode, error paths.</summary>
<Collection("HS2")>
Public Class RuleTests

   ''' <summary>
   ''' Finds the ticket by company, code and usage, failing at once if it is missing, then asks
   ''' whether a product filter for that ticket and usage is controlled. The answer depends on the
   ''' rows in ACHS2G7Data at that moment.
   ''' </summary>
   Private Shared Function Controlled(ByVal Code As String, ByVal Usage As Short) As Boolean
      Dim Ticket As New GData.GTicket
      Assert.True(GData.GDGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Company), New GBasic.GBString(Code), Usage, Ticket))
      Return AC.IsProductControlled(New GSDControl.GProductFilter With {.Ticket = Ticket, .TicketUsage = Usage})
   End Function

   Private Shared Function ControlledWith(ByVal Category As String, ByVal Code As String) As Boolean
      ' Adds one control row for the company, so each call checks a single category and code on
      ' its own.
      Sql("INSERT INTO ACHS2G7Data VALUES (?, ?, ?)", Company, Category, Code)
      Try
         ' The MUS ticket of usage 1 is the product that every category row is matched against.
         Return Controlled("MUS", 1)
      Finally
         ' The row is removed in Finally, even when the lookup throws, so the next call starts
         ' again from a table without it.
         Sql("DELETE FROM ACHS2G7Data WHERE G7Category = ? AND G7Code = ?", Category, Code)
      End Try
   End Function

   <Fact>
   Public Sub CheckControlData_tries_each_category_exactly_then_by_wildcard()
      ' With no control row the MUS ticket is not controlled. Each check below adds one row and
      ' removes it again.
      Assert.False(Controlled("MUS", 1))
      Assert.True(ControlledWith("Product_Category", "*"))
      Assert.True(ControlledWith("Validity_Type", "D1"))
      Assert.True(ControlledWith("Validity_Type", "D"))
      ' Validity_Type D1 and D both control the MUS ticket, but D2 does not.
      Assert.False(ControlledWith("Validity_Type", "D2"))
      Assert.True(ControlledWith("Validity_Category", "*"))
      Assert.True(ControlledWith("Product_Type", "MUD1"))
      Assert.True(ControlledWith("Product", "MUS1"))
   End Sub

   <Fact>
   Public Sub Wildcard_customers_are_sent_with_the_sale_values_and_none_as_known_empty()
      ' Selling an SKD1 keycard gives exactly one permission. Single fails the test if there are
      ' none or several.
      Dim Permission As GSDControl.PermissionView = AC.ReadPermissionKC(Company, SellKeycard("SKD1")).Permissions.Single
      Assert.Equal("PUB", Permission.PriceGroupCode)
      Assert.True(Permission.IsKnownB2BCustomer)
      ' The customer code is empty while both customer kinds read as known.
      Assert.Equal("", Permission.B2BCustomerCode)
      Assert.True(Permission.IsKnownB2CCustomer)
   End Sub

   <Fact>
   Public Sub A_card_with_the_company_HS2_layer_gets_no_second_layer()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD1")
      Dim Coder As New Coder
      ' The card already carries the company's HS2 layer from the SKD1 sale, so encoding the PTC1
      ' request succeeds without writing anything through the coder.
      Assert.True(AC.EncodeKeycard(Coder, Card, NewRequest(CarrierId(Card), "PTC1"), False, False, False).Success)
      Assert.Null(Coder.Written)
      Assert.Single(Card.Layers)
      ' The read now reports both the SKD1 and the PTC1 permission on the single layer.
      Assert.Equal(2, AC.ReadPermissionKC(Company, Card).Permissions.Count)
   End Sub

   <Fact>
   Public Sub A_duplicate_or_uncontrolled_sale_sends_nothing()
      Dim Card As GKDLibCS.RFDataCarrier = NewKeycard()
      Dim Duplicate As GDevice.GRequest = NewRequest(CarrierId(Card), "SKD1")
      ' Marking the request as a duplicate makes the encoding succeed with nothing sent or
      ' written.
      Duplicate.Duplicate = True
      Assert.True(AC.EncodeKeycard(New Coder, Card, Duplicate, False, False, False).Success)
      ' MUS1 is not controlled, so this sale also succeeds with nothing written.
      Assert.True(AC.EncodeKeycard(New Coder, Card, NewRequest(CarrierId(Card), "MUS1"), False, False, False).Success)
      Assert.Empty(Card.Layers)
      ' With no layer on the card, the read returns Nothing for the permission list, not an empty
      ' list.
      Assert.Null(AC.ReadPermissionKC(Company, Card).Permissions)
   End Sub

   <Fact>
   Public Sub A_failed_send_is_reported_on_the_request_and_no_layer_is_written()
      ' Keeps the configured port so that Finally can restore it for the other tests that share
      ' this configuration row.
      Dim Port As Integer = GSDControl.GGSDHS2.GetHandshakeConfig(Company).ServerPort
      ' Port 1 makes the send to the handshake server fail.
      Sql("UPDATE ACHS2Config SET ServerPort = ? WHERE CompanyCode = ?", 1, Company)
      Try
         Dim Card As GKDLibCS.RFDataCarrier = NewKeycard()
         Dim Request As GDevice.GRequest = NewRequest(CarrierId(Card), "SKD1")
         Assert.False(AC.EncodeKeycard(New Coder, Card, Request, False, False, False).Success)
         ' The failure is recorded on the request itself, as status RES25 with a non-empty text.
         Assert.Equal(GDevice.GDeclaration.ERequestStatus.RES25_ERRINVIOHANDSHAKE, Request.Status)
         Assert.NotEqual("", Request.StatusText)
         Assert.Empty(Card.Layers)
         ' RequestStatus is False for the card, which carries no layer.
         Assert.False(AC.ReadPermissionKC(Company, Card).RequestStatus.Value)
      Finally
         Sql("UPDATE ACHS2Config SET ServerPort = ? WHERE CompanyCode = ?", Port, Company)
      End Try
   End Sub

   <Fact>
   Public Sub A_credit_permission_is_refundable_reloadable_and_cancelable_until_used()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("PTC1")
      Dim Points As GSDControl.PermissionView = AC.ReadPermissionKC(Company, Card).Permissions.Single
      ' PTC1 holds points, so it is refundable, reloadable and cancelable, not pay-later, and
      ' valid now.
      Assert.Equal({True, True, True, False, True}, {Points.IsRefundable, Points.IsReloadable, Points.IsCancelable, Points.IsPaylaterAble, Points.IsValid(Now)})
      Dim Display As GSDControl.PermissionView.DisplayProperty = Points.GetDisplayProperties.Single
      ' The one display row shows remaining and initial points, 20 / 20 before any pass.
      Assert.Equal({"Remaining points", "20 / 20"}, {Display.Label, Display.Value})
      Dim PriceGroup As New GData.GPriceGroup
      PriceGroup.CompanyCode.Value = Company
      PriceGroup.Code.Value = "PUB"
      Dim Ticket As New GData.GTicket
      GData.GDGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Company), New GBasic.GBString("PTC"), 1, Ticket)
      ' For the PTC ticket in price group PUB, the only reload ticket offered is PTR.
      Assert.Equal("PTR", Points.FindReloadTickets(Company, "", Ticket, PriceGroup, Nothing).Single.Code)
      ' One pass takes one point. The read afterwards shows 19 left, and the permission, now used,
      ' is no longer cancelable.
      Pass(Card)
      Points = AC.ReadPermissionKC(Company, Card).Permissions.Single
      Assert.Equal({19, 0}, {Points.RemainingCredit, If(Points.IsCancelable, 1, 0)})
      Assert.True(Points.IsAlreadyUsed)
   End Sub

   <Fact>
   Public Sub A_permission_without_credit_is_neither_refundable_nor_reloadable()
      Dim Day As GSDControl.PermissionView = AC.ReadPermissionKC(Company, SellKeycard("SKD1")).Permissions.Single
      ' The SKD1 day permission is neither refundable nor reloadable, but it is cancelable and
      ' valid now.
      Assert.Equal({False, False, True, True}, {Day.IsRefundable, Day.IsReloadable, Day.IsCancelable, Day.IsValid(Now)})
      Assert.Empty(Day.GetDisplayProperties)
      ' Eight days later it is no longer valid.
      Assert.False(Day.IsValid(Today.AddDays(8)))
   End Sub

   <Fact>
   Public Sub An_overused_time_ticket_is_let_in_and_paid_later()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("HRS1")
      ' The first pass starts the use of the HRS1 time ticket.
      Pass(Card)
      Dim Hours As GSDControl.PermissionView = AC.ReadPermissionKC(Company, Card).Permissions.Single
      Dim Ticket As New GData.GTicket
      GData.GDGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Company), New GBasic.GBString("HRS"), 1, Ticket)
      Dim PriceGroup As New GData.GPriceGroup
      PriceGroup.CompanyCode.Value = Company
      PriceGroup.Code.Value = "PUB"
      Assert.True(Hours.IsPaylaterAble)
      ' Pay-later is allowed, but after one pass there is nothing yet to pay.
      Assert.Null(Hours.FindPaylaterData(Ticket, PriceGroup))
      ' VB evaluates the array from left to right, so these are five more passes in order, each
      ' returning 0. The first is called with False.
      Assert.Equal({0, 0, 0, 0, 0}, {Pass(Card, False), Pass(Card), Pass(Card), Pass(Card), Pass(Card)})
      Hours = AC.ReadPermissionKC(Company, Card).Permissions.Single
      ' The passes have taken the credit below zero, to -1, and the permission is no longer valid
      ' now.
      Assert.Equal(-1, Hours.RemainingCredit)
      Assert.False(Hours.IsValid(Now))
      Dim Paylater As GSDControl.PaylaterView = Hours.FindPaylaterData(Ticket, PriceGroup)
      ' The overuse is billed as one unit of the HPL ticket, for an amount of 9.
      Assert.Equal({"HPL", "1", "9"}, {Paylater.TicketCodeUsage.Code, Paylater.PermissionNumberOfUnits.ToString, Paylater.Amount.ToString})
   End Sub

   <Fact>
   Public Sub The_HS2_barcode_is_22_hexadecimal_characters_of_the_permission_data()
      Dim Data As New bm_HS2 With {.IssuerID = 6, .CompanyID = 7, .CashDeskID = 3, .TicketID = 1500, .ProductCategory = 83, .PersonCategory = 75, .ValidityType = 68, .ValidityTypeNumber = 3}
      ' The expected string holds the eight values in hexadecimal side by side, 22 characters in
      ' all. For example, TicketID 1500 appears as 0005DC.
      Assert.Equal("060007030005DC534B4403", Data.ToBarcodeString)
      ' Parsing the string back gives a value equal to the original structure.
      Assert.Equal(Data, bm_HS2.FromBarcodeString("060007030005DC534B4403"))
      ' A string one character short (21 characters), or one ending in a non-hex pair, throws
      ' FormatException.
      Assert.Throws(Of FormatException)(Function() bm_HS2.FromBarcodeString("060007030005DC534B440"))
      Assert.Throws(Of FormatException)(Function() bm_HS2.FromBarcodeString("060007030005DC534B44ZZ"))
      Dim Serial As GSDControl.DataCarrierIdView = Nothing
      ' This barcode differs from the one above only in its first pair, issuer 05 instead of 06.
      ' The read fails and Serial is left Nothing.
      Assert.False(AC.ReadPermissionBarCode(Company, "050007030005DC534B4403", Serial).RequestStatus.Value)
      Assert.Null(Serial)
      Dim Request As GDevice.GRequest = NewRequest("", "SKD1")
      ' Text that is not a barcode gives ERR, and the request takes status RES26 with the given
      ' text as its status text.
      Assert.Equal(GSDControl.CreateBarcodePermissionsStatusEnum.ERR, AC.AddBarcodePermissions(Request, "not a barcode"))
      Assert.Equal({"RES26_ERRINTESTHANDSHAKEKO", "not a barcode"}, {Request.Status.ToString, Request.StatusText})
   End Sub
End Class

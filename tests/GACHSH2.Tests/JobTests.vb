Imports GACHSH2.Tests.HS2Host

''' <summary>One test per job of the plug-in, each through GAccessControlHSH2 against the HS2 stand-in.</summary>
<Collection("HS2")>
Public Class JobTests

   <Fact>
   Public Sub EncodeKeycard_sends_the_permission_and_writes_the_HS2_layer()
      ' The card is built with NewKeycard instead of SellKeycard so that the test keeps its own
      ' Coder and Request and can inspect both after the sale.
      Dim Card As GKDLibCS.RFDataCarrier = NewKeycard()
      Dim Request As GDevice.GRequest = NewRequest(CarrierId(Card), "SKD3")
      Dim Coder As New Coder
      Assert.True(AC.EncodeKeycard(Coder, Card, Request, False, False, False).Success)
      ' The expected UPID is built from the season S26 that HS2Host makes active, company 01, cash
      ' desk 3 from NewRequest, the control number NewRequest drew, and a trailing -1. For
      ' example, control number 1001 gives S26-01-3-1001-1.
      Assert.Equal("S26-01-3-" & Request.ControlNumber & "-1", Request.RTicketsCodes(0).PermissionUPID)
      ' Single makes the test fail unless exactly one layer reached the card that the coder was
      ' handed.
      Dim Layer As GKDLibCS.RFLayer = Coder.Written.Layers.Single
      Assert.Equal({30, 7}, {Layer.ApplicationNumber, Layer.CompanyNumber})
      Dim Data As GKDLibCS.Coding.Handshake.bm_HS2 = GKDLibCS.Coding.Handshake.bm_HS2.FromBytes(Layer.Data)
      Assert.Equal(Request.ControlNumber, Data.TicketID)
      ' CInt is needed because Assert.Equal's type argument is inferred from both values, so the
      ' field must be converted to Integer before the comparison.
      Assert.Equal(3, CInt(Data.ValidityTypeNumber))
   End Sub

   <Fact>
   Public Sub CreateBarcodePermissions_gives_the_QR_code_of_a_paper_ticket()
      Dim Request As GDevice.GRequest = NewRequest("", "SKD1")
      Request.IsPaper = True
      Dim Result As GSDControl.CreateBarcodePermissionsView = AC.CreateBarcodePermissions(Request)
      Assert.Equal(GSDControl.CreateBarcodePermissionsStatusEnum.SENT, Result.Status)
      Assert.Equal(GDevice.GDeclaration.EBarCodeFormat.QRCODE, Result.Field.Format)
      ' The barcode text must be exactly 22 characters long.
      Assert.Equal(22, Result.Field.Info.Length)
      ' For a paper ticket with an empty serial, the expected serial is "12-003" followed by the
      ' control number padded to nine digits. For example, control number 1005 gives
      ' 12-003000001005.
      Assert.Equal("12-003" & Request.ControlNumber.ToString("000000000"), Request.SerialNumber.Value)
      ' Serial starts as Nothing; ReadPermissionBarCode_reads_a_paper_ticket shows that the read
      ' fills it with the carrier id.
      Dim Serial As GSDControl.DataCarrierIdView = Nothing
      Assert.Equal("SKD1 Ski day pass", AC.ReadPermissionBarCode(Company, Result.Field.Info, Serial).Permissions.Single.Label)
   End Sub

   <Fact>
   Public Sub AddBarcodePermissions_adds_a_ticket_to_a_printed_barcode()
      Dim First As GDevice.GRequest = NewRequest("", "SKD1")
      First.IsPaper = True
      Dim Barcode As String = AC.CreateBarcodePermissions(First).Field.Info
      ' The second sale uses a new request, with its own control number, on the barcode text
      ' already printed. The status is returned directly instead of inside a view.
      Assert.Equal(GSDControl.CreateBarcodePermissionsStatusEnum.SENT, AC.AddBarcodePermissions(NewRequest("", "PTC1"), Barcode))
      Dim Serial As GSDControl.DataCarrierIdView = Nothing
      Dim Labels = AC.ReadPermissionBarCode(Company, Barcode, Serial).Permissions.Select(Function(p) p.Label)
      ' Assert.Equal compares the sequences in order, so the permission already on the barcode
      ' must come before the added one.
      Assert.Equal({"SKD1 Ski day pass", "PTC1 Points card"}, Labels)
   End Sub

   <Fact>
   Public Sub CancelKeycard_cancels_the_sold_permission()
      Dim Card As GKDLibCS.RFDataCarrier = NewKeycard()
      Dim Request As GDevice.GRequest = NewRequest(CarrierId(Card), "SKD1", "PTC1")
      ' The sale's result is not checked here; the assertions below depend only on the state it
      ' leaves behind.
      AC.EncodeKeycard(New Coder, Card, Request, False, False, False)
      ' PTC1 is dropped from the request so that the cancellation names only SKD1, which is why
      ' PTC1 must still be read from the card afterwards.
      Request.RTicketsCodes.RemoveAt(1)
      Assert.True(AC.CancelKeycard(Nothing, Card, Request))
      Assert.Equal("PTC1 Points card", AC.ReadPermissionKC(Company, Card).Permissions.Single.Label)
   End Sub

   ''' <summary>
   ''' Looks the ticket up by company, code and usage, and asserts that it was found. A missing
   ''' database row then fails here instead of showing up later as an empty ticket. The empty price
   ''' group leaves its code to each test.
   ''' </summary>
   Private Shared Function Filter(ByVal Code As String, ByVal Usage As Short) As GSDControl.GProductFilter
      Dim Ticket As New GData.GTicket
      Assert.True(GData.GDGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Company), New GBasic.GBString(Code), Usage, Ticket))
      Return New GSDControl.GProductFilter With {.Ticket = Ticket, .TicketUsage = Usage, .PriceGroup = New GData.GPriceGroup}
   End Function

   ''' <summary>
   ''' The expected answers depend on the product data of the G7 database that HS2Host initialises.
   ''' </summary>
   <Fact>
   Public Sub IsProductControlled_follows_the_HS2_mapping()
      Assert.True(AC.IsProductControlled(Filter("SKD", 3)))
      Assert.False(AC.IsProductControlled(Filter("MUS", 1)))
   End Sub

   <Fact>
   Public Sub IsProductDeposit_tells_a_controlled_deposit_ticket()
      Assert.True(AC.IsProductDeposit(Filter("SKD", 1)))
      Assert.False(AC.IsProductDeposit(Filter("PTC", 1)))
   End Sub

   <Fact>
   Public Sub GetDTAProductProperties_publishes_the_HS2_properties()
      Dim Product As GSDControl.GProductFilter = Filter("SKD", 3)
      ' A price group code is set so that HS2-Price_Group is published; the second call below
      ' checks that the key is absent without it.
      Product.PriceGroup.Code.Value = "PUB"
      Dim Properties As GSDControl.GCollectionDTAProperty = Nothing
      Assert.True(AC.GetDTAProductProperties(Product, Properties))
      ' ToDictionary throws on duplicate keys, so a property published twice also fails the test.
      Dim Values = Properties.ToDictionary(Function(p) p.Key, Function(p) p.Value)
      Assert.Equal("SKD3", Values("HS2-Product"))
      Assert.Equal("PUB", Values("HS2-Price_Group"))
      Assert.Equal("3", Values("HS2-EndDate-UnitNumber"))
      Assert.Equal("HS2-EndDate-Unit-d", Values("HS2-EndDate-Unit"))
      Assert.Equal("2027-04-30", Values("HS2-EndDate-Deposit-Value"))
      Assert.Equal("*", Values("HS2-B2B_Customer"))
      Assert.Equal("01-PH", Values("HS2-Additional_Attribute-01-PH"))
      ' Without a price group the other properties are published all the same.
      Product.PriceGroup = Nothing
      Assert.True(AC.GetDTAProductProperties(Product, Properties))
      Assert.False(Properties.Any(Function(p) p.Key = "HS2-Price_Group"))
   End Sub

   <Fact>
   Public Sub ReadPermissionKC_reads_the_keycard_permissions()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD3")
      Dim Permission As GSDControl.PermissionView = AC.ReadPermissionKC(Company, Card).Permissions.Single
      Assert.Equal("SKD3 Ski day pass", Permission.Label)
      ' NewRequest makes the sale valid from yesterday. The test expects the start date to be
      ' yesterday plus four hours.
      Assert.Equal(Today.AddDays(-1).AddHours(4), Permission.StartValididityDate)
      Assert.Equal("Alpine Lifts (01)", Permission.IssuerCompanyLabel)
      Assert.False(Permission.IsAlreadyUsed)
   End Sub

   <Fact>
   Public Sub ReadPermissionBarCode_reads_a_paper_ticket()
      Dim Request As GDevice.GRequest = NewRequest("", "PTC1")
      Request.IsPaper = True
      Dim Barcode As String = AC.CreateBarcodePermissions(Request).Field.Info
      Dim Serial As GSDControl.DataCarrierIdView = Nothing
      Dim Response As GSDControl.PermissionResponseView = AC.ReadPermissionBarCode(Company, Barcode, Serial)
      Assert.True(Response.RequestStatus.Value)
      ' The carrier id that the read fills in must equal the serial that CreateBarcodePermissions
      ' wrote into the request.
      Assert.Equal(Request.SerialNumber.Value, Serial.ToString)
      Assert.Equal(20, Response.Permissions.Single.RemainingCredit)
   End Sub

   <Fact>
   Public Sub GetPermissions_reads_by_data_carrier_id()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD1", "PTC1")
      Assert.Equal(2, AC.GetPermissions(Company, CarrierId(Card)).Permissions.Count)
      Dim Unknown As GSDControl.PermissionResponseView = AC.GetPermissions(Company, "1-999")
      Assert.True(Unknown.RequestStatus.Value)
      Assert.Null(Unknown.Permissions)
   End Sub

   <Fact>
   Public Sub BlockDataCarrier_and_UnBlockDataCarrier_stop_and_free_the_card_at_the_gate()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD1")
      Dim Id As New GSDControl.DataCarrierIdView(CarrierId(Card))
      Assert.True(AC.BlockDataCarrier(Company, Id, Now.AddMinutes(-1), Today.AddDays(30), "lost").Value)
      Assert.Equal(2, Pass(Card))
      Assert.True(AC.UnBlockDataCarrier(Company, Id).Value)
      Assert.Equal(0, Pass(Card))
   End Sub

   <Fact>
   Public Sub BlockPermissions_and_UnBlockPermission_stop_and_free_one_permission()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD1")
      Dim Permissions As GSDControl.GPermissionCollection = AC.ReadPermissionKC(Company, Card).Permissions
      Assert.True(AC.BlockPermissions(Company, Permissions, Now.AddMinutes(-1), Date.MinValue, "").Value)
      ' With its only permission blocked, Pass keeps status 2 after the loop.
      Assert.Equal(2, Pass(Card))
      Assert.True(AC.UnBlockPermission(Company, New GSDControl.DataCarrierIdView(CarrierId(Card)), Permissions(0).Id).Value)
      Assert.Equal(0, Pass(Card))
      Assert.False(AC.UnBlockPermission(Company, New GSDControl.DataCarrierIdView(CarrierId(Card)), "S26-01-3-1-9").Value)
   End Sub

   <Fact>
   Public Sub GetRideHistory_lists_the_passages_in_date_order()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("PTC1")
      Pass(Card)
      ' The exit is passed after the entry so that the history holds one of each, in that order.
      Pass(Card, False)
      Dim Rides As GSDControl.GCollectionGRideView = AC.GetRideHistory(Company, Today, Today.AddDays(1), New GSDControl.GRideFilter With {.CardSerialNumber = CarrierId(Card)}, False)
      Assert.Equal({"Entry", "Exit"}, Rides.Select(Function(r) r.Operation))
      Assert.Equal({"1", "0"}, Rides.Select(Function(r) r.DebitCredit))
      ' Both rides show 19. At the entry, 20 credit minus 1 used gives 19. At the exit, the credit
      ' left is 20 - 1 = 19, minus 0 used, which is still 19.
      Assert.Equal({"19", "19"}, Rides.Select(Function(r) r.Remaining))
      ' The location joins area, gate and checkpoint, which HS2Host.Pass always sets to Main, G1
      ' and G1.
      Assert.Equal("Main:G1:G1", Rides(1).Location)
      Assert.Equal("PTC", Rides(1).TicketCode)
   End Sub

   <Fact>
   Public Sub GetRideForInvoicing_gives_the_first_entry_of_each_day()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD1")
      Pass(Card)
      Pass(Card)
      Dim UPId As String = AC.ReadPermissionKC(Company, Card).Permissions(0).Id
      Dim Filters As New GSDControl.GCollectionGRideFilter From {New GSDControl.GRideFilter With {.CardSerialNumber = CarrierId(Card), .PermissionId = UPId}}
      Dim Rides As GSDControl.GCollectionGRideView = AC.GetRideForInvoicing(Company, Today, Today.AddDays(1), GSDControl.IRide.RideForInvoicingModeEnum.EUseFirstDayEntry, Filters)
      Assert.Equal(UPId, Rides.Single.PermissionId)
   End Sub

   <Fact>
   Public Sub GetCounters_counts_entries_and_exits_per_location()
      Dim Card As GKDLibCS.RFDataCarrier = SellKeycard("SKD1")
      ' All tests share one HS2Server through the collection fixture, so the venue counter carries
      ' the passages of other tests. The test therefore compares against a snapshot instead of
      ' fixed numbers.
      Dim Before As GSDControl.CounterView() = AC.GetCounters(Company, GSDControl.CounterTypeEnum.EVenue)
      Pass(Card)
      Pass(Card, False)
      Dim Venue As GSDControl.CounterView = AC.GetCounters(Company, GSDControl.CounterTypeEnum.EVenue).Single
      ' Exactly one entry and one exit must have been added since the snapshot.
      Assert.Equal({Before(0).Entries + 1, Before(0).Exits + 1}, {Venue.Entries, Venue.Exits})
      ' The two types are combined as flags. The expected order is the gate counter, then the
      ' threshold counter.
      Dim Gates As GSDControl.CounterView() = AC.GetCounters(Company, GSDControl.CounterTypeEnum.EGate Or GSDControl.CounterTypeEnum.EThresholdCounter)
      Assert.Equal({"EGate", "EThresholdCounter"}, Gates.Select(Function(c) c.Type.ToString))
      Assert.Equal("G1", Gates(0).LocationName)
   End Sub
End Class

''' <summary>
''' This class belongs to the same collection as JobTests, so it shares the one HS2Host and never
''' runs alongside those tests. That matters because it changes the global GLocalPath.
''' </summary>
<Collection("HS2")>
Public Class PhotoTests

   <Fact>
   Public Sub EncodeKeycard_sends_the_scanned_photo_under_the_permission()
      ' The current path is saved so that the Finally block can restore it for the other tests.
      Dim Local As String = GBasic.GBGlobal.GB.GLocalPath
      Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath, "gachsh2-" & Guid.NewGuid.ToString("N"))
      IO.Directory.CreateDirectory(IO.Path.Combine(Root, "PRINT", "PHOTO"))
      IO.File.WriteAllBytes(IO.Path.Combine(Root, "PRINT", "PHOTO", "ANNA.JPG"), {&HFF, &HD8, 1, 2})
      GBasic.GBGlobal.GB.GLocalPath = Root
      Try
         Dim Card As GKDLibCS.RFDataCarrier = NewKeycard()
         Dim Request As GDevice.GRequest = NewRequest(CarrierId(Card), "SKD1")
         ' The more-info value is the photo file's name without its extension, which the test
         ' expects the sale to pick up from PRINT\PHOTO.
         Request.RMoreInfos.Add(New GDevice.GRMoreInfo("PH", "ANNA"))
         AC.EncodeKeycard(New Coder, Card, Request, False, False, False)
         Dim Inquiry As New GHandShake.GHSHData
         Inquiry.Inquiries.Add(New GHandShake.GInquiry With {.Coding = GHandShake.GGlobal.EACHS2Coding.eacKeycard, .UTID = Card.Descriptor.SerialNumber.ToString})
         Dim Photo As GHandShake.GTSProperty = Server.Handle(Inquiry).Inquiries(0).Tickets(0).Permissions(0).TSPropertyList.Single(Function(p) p.TType = "PHOTO")
         ' The PHOTO property is expected to carry the permission's UPID as its Id.
         Assert.Equal(Request.RTicketsCodes(0).PermissionUPID, Photo.Id)
         Assert.Equal(New Byte() {&HFF, &HD8, 1, 2}, Photo.Photo)
         Dim MoreInfo As GSDControl.PermissionView.MoreInfoProperty = AC.ReadPermissionKC(Company, Card).Permissions(0).GetMoreInfoProperties.Single
         Assert.Equal({"PH", "ANNA"}, {MoreInfo.Code, MoreInfo.Value})
      Finally
         GBasic.GBGlobal.GB.GLocalPath = Local
         IO.Directory.Delete(Root, True)
      End Try
   End Sub
End Class

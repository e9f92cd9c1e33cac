''' <summary>
''' Start of the HS2 access-control plug-in (003). The cash desk that loads it is not here, so this
''' program does the host's part: it logs in (GB, GD, GGSDC on the G7 database), creates
''' GAccessControlHSH2 and sells the tickets given on the command line twice: on the keycard held on
''' the external antenna of a Co460 (stand-in) through GKDLibCS, and as a paper ticket with a QR code.
''' Then it reads the permissions, lets each pass gate G1 of the HS2 stand-in, blocks and unblocks
''' them, and asks for rides, rides for invoicing and counters. Then the cash desk's other jobs:
''' reload of the keycard's reloadable permissions, the tickets added once more to the printed
''' barcode, the pay-later lookup of the time tickets given (on a paper ticket used for one stay
''' more than its hours), and the cancel of the keycard's sales by the refund rules.
''' Usage: GACHSH2Example.exe [ticket code with usage...]   (default: SKD3 PTC1)
''' </summary>
Module Program
  Private Const Company As String = "01"
  Private AC As GACHSH2.GAccessControlHSH2
  Private Printer As GDevice.GPrinter

  Function Main(ByVal Args() As String) As Integer
    Dim Tickets() As String = If(Args.Length > 0, Args, {"SKD3", "PTC1"})
    If Not (GBasic.GBGlobal.GB.Init(True) AndAlso GData.GDGlobal.GD.Init() AndAlso GSDControl.GSDGlobal.GGSDC.Init()) Then
      Console.WriteLine("Login failed: " & GBasic.GBGlobal.GB.Error.System)
      Return 1
    End If
    GBasic.GBGlobal.GB.ActiveSeasonCode = GData.GDGlobal.GD.GDConfig.StartDate.Value.Year.ToString
    Printer = New GDevice.GPrinter("P1", New GDevice.GPrinterType(GDevice.GDeclaration.EPrinterType.OPERA_PLUS, "Opera plus"))
    AC = New GACHSH2.GAccessControlHSH2
    Dim PriceGroup As New GData.GPriceGroup
    PriceGroup.CompanyCode.Value = Company
    PriceGroup.Code.Value = "PUB"
    Dim Controlled As Boolean = False
    Dim TimeTickets As New List(Of String)

    Console.WriteLine("== Products")
    For Each Code As String In Tickets
      Dim Product As New GSDControl.GProductFilter With {.TicketUsage = CShort(Val(Mid(Code, 4))), .PriceGroup = New GData.GPriceGroup, .Ticket = New GData.GTicket}
      Product.PriceGroup.Code.Value = "PUB"
      If Not GData.GDGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Company), New GBasic.GBString(Left(Code, 3)), Product.TicketUsage, Product.Ticket) Then
        Console.WriteLine(Code & ": not sold")
        Continue For
      End If
      Dim Properties As GSDControl.GCollectionDTAProperty = Nothing
      AC.GetDTAProductProperties(Product, Properties)
      Console.WriteLine(Code & ": controlled " & AC.IsProductControlled(Product) & ", deposit " & AC.IsProductDeposit(Product) & ", " & Properties.Count & " DTA properties")
      Controlled = Controlled OrElse AC.IsProductControlled(Product)
      If Product.Ticket.PermissionType = GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets Then TimeTickets.Add(Code)
    Next
    If Not Controlled Then Console.WriteLine("No ticket given is controlled by HS2: nothing is sent to it.")

    Console.WriteLine("== Keycard on the Co460")
    Dim Coder As New TorvoZo.Oss.Devices.Co460
    Coder.Open()
    Dim Reader As New GKDLibCS.BLLCo460(Coder)
    Dim Card As GKDLibCS.RFDataCarrier = Reader.ReadDataCarrier(GKDLibCS.BLLDevice.ReadingUnit.External, GSDControl.GAccessControl.GetBllReadFlags)
    Dim CardId As New GSDControl.DataCarrierIdView(Card.Descriptor)
    Dim Sale As GDevice.GRequest = NewRequest(CardId.ToString, Tickets)
    Console.WriteLine("EncodeKeycard " & CardId.ToString & ": " & AC.EncodeKeycard(Reader, Card, Sale, False, False, False).Success & " " & Sale.StatusText)
    For Each Layer As GKDLibCS.RFLayer In Reader.ReadDataCarrier(GKDLibCS.BLLDevice.ReadingUnit.External, GSDControl.GAccessControl.GetBllReadFlags).Layers
      Console.WriteLine("  layer: application " & Layer.ApplicationNumber & ", company " & Layer.CompanyNumber & ", data " & GKDLibCS.Coding.Handshake.bm_HS2.FromBytes(Layer.Data).ToBarcodeString)
    Next
    Dim KC As GSDControl.PermissionResponseView = AC.ReadPermissionKC(Company, Card)
    Show(KC)

    Console.WriteLine("== Paper ticket")
    Dim PaperId As GSDControl.DataCarrierIdView = Nothing
    Dim Barcode As String = SellPaper(Tickets, PaperId)

    Console.WriteLine("== Gate G1")
    Console.WriteLine("keycard entry " & Gate(CardId, True) & ", exit " & Gate(CardId, False) & If(PaperId Is Nothing, "", ", paper entry " & Gate(PaperId, True)) & "  (0 = accepted)")
    Console.WriteLine("BlockDataCarrier " & AC.BlockDataCarrier(Company, CardId, Now, Today.AddDays(1), "lost").Value & ": keycard entry " & Gate(CardId, True))
    Console.WriteLine("UnBlockDataCarrier " & AC.UnBlockDataCarrier(Company, CardId).Value & ": keycard entry " & Gate(CardId, True))
    If PaperId IsNot Nothing Then
      Dim PaperPermissions As GSDControl.GPermissionCollection = AC.GetPermissions(Company, PaperId.ToString).Permissions
      Console.WriteLine("BlockPermissions " & AC.BlockPermissions(Company, PaperPermissions, Now, Today.AddDays(1), "").Value & ": paper entry " & Gate(PaperId, True))
      For Each Permission As GSDControl.PermissionView In PaperPermissions
        Console.WriteLine("UnBlockPermission " & Permission.Id & " " & AC.UnBlockPermission(Company, PaperId, Permission.Id).Value)
      Next
      Console.WriteLine("paper entry " & Gate(PaperId, True))
    End If
    Show(AC.ReadPermissionKC(Company, Card))

    Console.WriteLine("== Rides of the keycard")
    Dim Rides As GSDControl.GCollectionGRideView = AC.GetRideHistory(Company, Today, Today.AddDays(1), New GSDControl.GRideFilter With {.CardSerialNumber = CardId.ToString}, True)
    For Each Ride As GSDControl.GRideView In Rides
      Console.WriteLine(Ride.RideDate.ToString("HH:mm:ss") & " " & Ride.TicketCode & Ride.Usage & " " & Ride.Location & " " & Ride.Operation & " used " & Ride.DebitCredit & " left " & Ride.Remaining & " " & Ride.ErrorStatus)
    Next
    Dim Filters As New GSDControl.GCollectionGRideFilter
    For Each Permission As GSDControl.PermissionView In Listed(KC)
      Filters.Add(New GSDControl.GRideFilter With {.CardSerialNumber = CardId.ToString, .PermissionId = Permission.Id})
    Next
    Console.WriteLine("GetRideForInvoicing (first entry of the day): " & AC.GetRideForInvoicing(Company, Today, Today.AddDays(1), GSDControl.IRide.RideForInvoicingModeEnum.EUseFirstDayEntry, Filters).Count & " ride(s)")

    Console.WriteLine("== Counters")
    For Each Counter As GSDControl.CounterView In AC.GetCounters(Company, CType(63, GSDControl.CounterTypeEnum))
      Console.WriteLine(Counter.Type.ToString & " " & Counter.Name & " " & Counter.LocationName & ": entries " & Counter.Entries & ", exits " & Counter.Exits & If(Counter.IsCurrentlyLocked, ", locked", ""))
    Next

    Console.WriteLine("== Reload of the keycard")
    For Each Permission As GSDControl.PermissionView In Listed(AC.ReadPermissionKC(Company, Card))
      If Not Permission.IsReloadable Then Continue For
      Dim Reloads As GBasic.GItemList = Permission.FindReloadTickets(Company, "", TicketOf(Permission), PriceGroup, Nothing)
      If Reloads.Count = 0 Then Continue For
      Dim Reload As GDevice.GRequest = OnPermission(CardId.ToString, Permission, Reloads(0).Code & Reloads(0).Suffix, 0)
      Console.WriteLine(Permission.Label & " reloaded with " & Reload.TicketCode.Value & ": " & AC.EncodeKeycard(Reader, Card, Reload, False, False, False).Success)
    Next
    Show(AC.ReadPermissionKC(Company, Card))

    If Barcode IsNot Nothing Then
      Console.WriteLine("== Tickets added to the printed barcode " & Barcode)
      Console.WriteLine("AddBarcodePermissions: " & AC.AddBarcodePermissions(NewRequest("", Tickets), Barcode).ToString)
      Show(AC.ReadPermissionBarCode(Company, Barcode, PaperId))
    End If

    Console.WriteLine("== Pay later")
    Dim HoursId As GSDControl.DataCarrierIdView = Nothing
    Dim Hours As String = If(TimeTickets.Count = 0, Nothing, SellPaper(TimeTickets.ToArray, HoursId))
    If Hours Is Nothing Then
      Console.WriteLine("no controlled time ticket given")
    Else
      Dim Stays As Integer = Listed(AC.ReadPermissionBarCode(Company, Hours, HoursId))(0).RemainingCredit + 1
      For Stay As Integer = 1 To Stays
        Console.WriteLine("stay " & Stay & " at G1: entry " & Gate(HoursId, True) & ", exit " & Gate(HoursId, False))
      Next
      For Each Permission As GSDControl.PermissionView In Listed(AC.ReadPermissionBarCode(Company, Hours, HoursId))
        Dim Paylater As GSDControl.PaylaterView = Permission.FindPaylaterData(TicketOf(Permission), PriceGroup)
        Console.WriteLine("  " & Permission.Label & ", credit left " & Permission.RemainingCredit & ", to pay: " & If(Paylater Is Nothing, "nothing", Paylater.TicketCodeUsage.Code & Paylater.TicketCodeUsage.Usage & " x " & Paylater.PermissionNumberOfUnits & " = " & Paylater.Amount))
      Next
    End If

    Console.WriteLine("== Cancel of the keycard's sales")
    For Each Permission As GSDControl.PermissionView In Listed(AC.ReadPermissionKC(Company, Card))
      If Permission.IsCancelable Then
        Console.WriteLine(Permission.Label & ": cancelled " & AC.CancelKeycard(Reader, Card, OnPermission(CardId.ToString, Permission, Permission.TicketCode & Permission.TicketUsage, 0)))
      ElseIf Permission.IsRefundable Then
        Dim Refund As GDevice.GRequest = OnPermission(CardId.ToString, Permission, Permission.TicketCode & Permission.TicketUsage, -Permission.RemainingCredit)
        Console.WriteLine(Permission.Label & ": " & Permission.RemainingCredit & " refunded " & AC.EncodeKeycard(Reader, Card, Refund, False, False, False).Success)
      Else
        Console.WriteLine(Permission.Label & ": neither cancelable nor refundable, kept")
      End If
    Next
    Show(AC.ReadPermissionKC(Company, Card))
    Return 0
  End Function

  ''' <summary>Sells the tickets on a paper ticket and reads it back; its QR code, Nothing when none is printed.</summary>
  Private Function SellPaper(ByVal Tickets() As String, ByRef PaperId As GSDControl.DataCarrierIdView) As String
    Dim Paper As GDevice.GRequest = NewRequest("", Tickets)
    Paper.IsPaper = True
    Paper.LocalPrinterCode = Printer.Code
    Dim Barcode As GSDControl.CreateBarcodePermissionsView = AC.CreateBarcodePermissions(Paper)
    Console.WriteLine("CreateBarcodePermissions " & Join(Tickets) & ": " & Barcode.Status.ToString & If(Barcode.Field Is Nothing, ", no QR code", " " & Barcode.Field.Format.ToString & " " & Barcode.Field.Info) & ", serial " & Paper.SerialNumber.Value & " " & Paper.StatusText)
    If Barcode.Field Is Nothing Then Return Nothing
    Show(AC.ReadPermissionBarCode(Company, Barcode.Field.Info, PaperId))
    Return Barcode.Field.Info
  End Function

  ''' <summary>A sale on a permission the carrier holds (its UPID): a top-up by the ticket's units, or by Units when not 0.</summary>
  Private Function OnPermission(ByVal SerialNumber As String, ByVal Permission As GSDControl.PermissionView, ByVal TicketCode As String, ByVal Units As Integer) As GDevice.GRequest
    Dim Request As GDevice.GRequest = NewRequest(SerialNumber, {TicketCode})
    Request.RTicketsCodes(0).PermissionUPID = Permission.Id
    Request.RTicketsCodes(0).PermissionType = Permission.TicketPermissionType
    Request.RTicketsCodes(0).NumberOfUnit = Units
    Return Request
  End Function

  ''' <summary>The permissions read; none when the carrier holds none.</summary>
  Private Function Listed(ByVal Response As GSDControl.PermissionResponseView) As GSDControl.GPermissionCollection
    Return If(Response.Permissions, New GSDControl.GPermissionCollection)
  End Function

  ''' <summary>The G7 ticket of a permission.</summary>
  Private Function TicketOf(ByVal Permission As GSDControl.PermissionView) As GData.GTicket
    Dim Ticket As New GData.GTicket
    GData.GDGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Company), New GBasic.GBString(Permission.TicketCode), Permission.TicketUsage, Ticket)
    Return Ticket
  End Function

  ''' <summary>A sale at cash desk 3 in price group PUB, valid from now to the end of the sixth day.</summary>
  Private Function NewRequest(ByVal SerialNumber As String, ByVal Tickets() As String) As GDevice.GRequest
    Dim Request As New GDevice.GRequest
    Request.CompanyCode.Value = Company
    Request.CashDeskCode.Value = "3"
    Request.ControlNumber = NextControlNumber()
    Request.PriceGroupCode.Value = "PUB"
    Request.TicketCode.Value = Tickets(0)
    Request.SerialNumber.Value = SerialNumber
    For Each Code As String In Tickets
      Request.RTicketsCodes.Add(New GDevice.GRTicketCode With {.TicketCode = Code, .StartValidity = Now, .EndValidity = Today.AddDays(6)})
    Next
    Return Request
  End Function

  ''' <summary>The cash desk's control numbers run on from the last one given (kept in SUITE_SCRATCH), so no run repeats one.</summary>
  Private Function NextControlNumber() As Integer
    Dim File As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("SUITE_SCRATCH"), IO.Path.GetTempPath), "GACHSH2Example.control")
    Dim Number As Integer = If(IO.File.Exists(File), CInt(IO.File.ReadAllText(File)) + 1, 1)
    IO.File.WriteAllText(File, Number.ToString)
    Return Number
  End Function

  Private Sub Show(ByVal Response As GSDControl.PermissionResponseView)
    If Not Response.RequestStatus.Value Then
      Console.WriteLine("  read failed")
      Return
    End If
    For Each Permission As GSDControl.PermissionView In Listed(Response)
      Dim Line As String = "  " & Permission.Id & " " & Permission.Label & " " & Permission.StartValididityDate.ToString("yyyy-MM-dd HH:mm") & " to " & Permission.EndValidityDate.ToString("yyyy-MM-dd HH:mm") & If(Permission.IsAlreadyUsed, " used", "")
      For Each Display As GSDControl.PermissionView.DisplayProperty In Permission.GetDisplayProperties
        Line &= ", " & Display.Label & " " & Display.Value
      Next
      Console.WriteLine(Line & ", refundable " & Permission.IsRefundable & ", cancelable " & Permission.IsCancelable)
    Next
  End Sub

  ''' <summary>A passage reported by gate G1 to the HS2 stand-in (its GET /gate); the status it gives.</summary>
  Private Function Gate(ByVal Id As GSDControl.DataCarrierIdView, ByVal Entry As Boolean) As String
    Dim Config As GSDControl.GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Company)
    Using Client As New Net.WebClient
      Return Client.DownloadString("http://" & Config.ServerAddress & ":" & Config.ServerPort & "/gate?coding=" & CInt(GHandShake.GGlobal.MakeCoding(Id.ChipType)) & "&utid=" & Id.ToHandshakeUTID & "&gate=G1" & If(Entry, "", "&exit=1"))
    End Using
  End Function
End Module

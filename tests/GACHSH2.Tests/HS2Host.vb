Imports System.Net

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does the cash desk's part once for all tests: initialises GB, GD and GGSDC on the G7 database of
''' db/start.sh, starts the HS2 stand-in on a free port (pointing company 01's HS2 config at it for
''' the run) and creates the plug-in. Each request gets a new control number.
''' </summary>
Public Class HS2Host
   Implements IDisposable

   Public Const Company As String = "01"
   Public Shared Server As HS2Server.HS2Server
   Public Shared AC As GACHSH2.GAccessControlHSH2
   Private Shared NextControl As Integer = 1000
   Private Shared NextSerial As UInteger = 4700000
   Private ReadOnly ConfiguredPort As Integer

   Public Sub New()
      GBasic.GBGlobal.GB.Init(True)
      GData.GDGlobal.GD.Init()
      GSDControl.GSDGlobal.GGSDC.Init()
      GBasic.GBGlobal.GB.ActiveSeasonCode = "S26"
      ConfiguredPort = GSDControl.GGSDHS2.GetHandshakeConfig(Company).ServerPort
      Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
      Probe.Start()
      Dim Port As Integer = CType(Probe.LocalEndpoint, IPEndPoint).Port
      Probe.Stop()
      SetPort(Port)
      Server = New HS2Server.HS2Server
      Server.Start(Port)
      AC = New GACHSH2.GAccessControlHSH2
   End Sub

   Public Shared Sub Sql(ByVal Statement As String, ByVal ParamArray Values() As Object)
      Dim rs As GBasic.GMDBResultSet = Nothing
      Assert.True(GSDControl.GSDGlobal.GGSDC.MDB.ExecuteQueryWithParameters(Statement, rs, Values), GBasic.GBGlobal.GB.Error.System)
   End Sub

   Private Shared Sub SetPort(ByVal Port As Integer)
      Sql("UPDATE ACHS2Config SET ServerPort = ? WHERE CompanyCode = ?", Port, Company)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Server.Stop()
      SetPort(ConfiguredPort)
   End Sub

   ''' <summary>A sale of the tickets ("SKD3"...) in price group PUB at cash desk 3, valid from yesterday to in six days.</summary>
   Public Shared Function NewRequest(ByVal SerialNumber As String, ByVal ParamArray Tickets() As String) As GDevice.GRequest
      Dim Request As New GDevice.GRequest
      Request.CompanyCode.Value = Company
      Request.CashDeskCode.Value = "3"
      NextControl += 1
      Request.ControlNumber = NextControl
      Request.PriceGroupCode.Value = "PUB"
      Request.ContractCustomerCode.Value = ""
      Request.ClientCode.Value = ""
      Request.TicketCode.Value = Tickets(0)
      Request.SerialNumber.Value = SerialNumber
      For Each Code As String In Tickets
         Request.RTicketsCodes.Add(New GDevice.GRTicketCode With {.TicketCode = Code, .StartValidity = Today.AddDays(-1), .EndValidity = Today.AddDays(6)})
      Next
      Return Request
   End Function

   ''' <summary>A blank keycard as the reader gives it: chip MIFARE, a new serial number, room for two layers.</summary>
   Public Shared Function NewKeycard() As GKDLibCS.RFDataCarrier
      NextSerial += 1UI
      Dim Card As New GKDLibCS.RFDataCarrier
      Card.Descriptor.ChipId = 1
      Card.Descriptor.SerialNumber = NextSerial
      Card.Descriptor.FreeLayers = 2
      Return Card
   End Function

   Public Shared Function CarrierId(ByVal Card As GKDLibCS.RFDataCarrier) As String
      Return "1-" & Card.Descriptor.SerialNumber
   End Function

   ''' <summary>Sells the tickets on a new keycard; returns the card.</summary>
   Public Shared Function SellKeycard(ByVal ParamArray Tickets() As String) As GKDLibCS.RFDataCarrier
      Dim Card As GKDLibCS.RFDataCarrier = NewKeycard()
      Assert.True(AC.EncodeKeycard(New Coder, Card, NewRequest(CarrierId(Card), Tickets), False, False, False).Success)
      Return Card
   End Function

   ''' <summary>A passage of the keycard at gate G1 of the stand-in; 0 when accepted.</summary>
   Public Shared Function Pass(ByVal Card As GKDLibCS.RFDataCarrier, Optional ByVal Entry As Boolean = True) As Integer
      Return Server.Pass(GHandShake.GGlobal.EACHS2Coding.eacKeycard, Card.Descriptor.SerialNumber.ToString, "Main", "G1", "G1", Entry)
   End Function

   ''' <summary>The keycard coder: keeps what is written on the card.</summary>
   Public Class Coder
      Implements GKDLibCS.IDataCarrierUpdater
      Public Written As GKDLibCS.RFDataCarrier

      Public Sub UpdateDataCarrier(ByVal DataCarrier As GKDLibCS.RFDataCarrier) Implements GKDLibCS.IDataCarrierUpdater.UpdateDataCarrier
         Written = DataCarrier
      End Sub
   End Class
End Class

<CollectionDefinition("HS2")>
Public Class HS2Collection
   Implements ICollectionFixture(Of HS2Host)
End Class

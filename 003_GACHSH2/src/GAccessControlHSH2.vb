''' <summary>
''' The HS2 access-control plug-in as the cash desk loads it: one object whose jobs are carried out
''' by its parts GMEncodeCancel (keycards, paper barcodes, cancel), GMInventory (products),
''' GMPermission (read, block, unblock) and GMRide (rides, counters). The cash desk has set up
''' GB, GD and GGSDC before it creates the plug-in.
''' </summary>
Public Class GAccessControlHSH2
  ''' <summary>
  ''' The four parts are built once in the constructor and never replaced, so every public method
  ''' below forwards to the same part object for the life of the plug-in. Each part is given this
  ''' object (Me) when it is built.
  ''' </summary>
  Private m_EncodeCancel As GMEncodeCancel
  Private m_Inventory As GMInventory
  Private m_Permission As GMPermission
  Private m_Ride As GMRide

  Public Sub New()
    ' The plug-in's messages are loaded from the msg folder under GB's path before any part
    ' exists. This relies on GB being set up first.
    GGlobal.MMessage.Init(GGlobal.GB.GPath & "\msg\GACHSH2.msg")
    m_EncodeCancel = New GMEncodeCancel(Me)
    m_Inventory = New GMInventory(Me)
    m_Permission = New GMPermission(Me)
    m_Ride = New GMRide(Me)
  End Sub

  ''' <summary>Paper tickets are read by their barcode.</summary>
  Public Shared Function MakeCodingBarCode() As GHandShake.GGlobal.EACHS2Coding
    ' The coding does not depend on any instance state, which is why it is Shared: the host can
    ' call it without creating a plug-in.
    Return GHandShake.GGlobal.EACHS2Coding.eacBarcode
  End Function

  ''' <summary>
  ''' All six arguments are forwarded unchanged to GMEncodeCancel. The caller judges the outcome by
  ''' the Success of the returned view.
  ''' </summary>
  Public Function EncodeKeycard(ByVal bll As GKDLibCS.IDataCarrierUpdater, ByVal dc As GKDLibCS.RFDataCarrier, ByVal Request As GDevice.GRequest, ByVal AutoRecycle As Boolean, ByVal DeleteExpiredLevels As Boolean, ByVal IsBatch As Boolean) As GSDControl.EncodeKeycardResponseView
    Return m_EncodeCancel.EncodeKeycard(bll, dc, Request, AutoRecycle, DeleteExpiredLevels, IsBatch)
  End Function

  ''' <summary>
  ''' In the example program the request arrives with IsPaper set and a local printer code. The
  ''' returned view's Field is Nothing when no QR code is produced.
  ''' </summary>
  Public Function CreateBarcodePermissions(ByVal Request As GDevice.GRequest) As GSDControl.CreateBarcodePermissionsView
    Return m_EncodeCancel.CreateBarcodePermissions(Request)
  End Function

  ''' <summary>
  ''' BarcodeData is the text of a code that was already printed. Only a status comes back, not a
  ''' new field.
  ''' </summary>
  Public Function AddBarcodePermissions(ByVal Request As GDevice.GRequest, ByVal BarcodeData As String) As GSDControl.CreateBarcodePermissionsStatusEnum
    Return m_EncodeCancel.AddBarcodePermissions(Request, BarcodeData)
  End Function

  ''' <summary>
  ''' Unlike EncodeKeycard, this takes the concrete BLLDevice rather than IDataCarrierUpdater, and
  ''' it returns a plain Boolean instead of a response view.
  ''' </summary>
  Public Function CancelKeycard(ByVal bll As GKDLibCS.BLLDevice, ByVal dc As GKDLibCS.RFDataCarrier, ByVal Request As GDevice.GRequest) As Boolean
    Return m_EncodeCancel.CancelKeycard(bll, dc, Request)
  End Function

  Public Function GetProductView(ByVal Filter As GSDControl.GProductFilter) As GSDControl.GProductView
    Return m_Inventory.GetProductView(Filter)
  End Function

  Public Function IsProductControlled(ByVal Filter As GSDControl.GProductFilter) As Boolean
    Return m_Inventory.IsProductControlled(Filter)
  End Function

  Public Function IsProductDeposit(ByVal Filter As GSDControl.GProductFilter) As Boolean
    Return m_Inventory.IsProductDeposit(Filter)
  End Function

  ''' <summary>
  ''' The properties come back through the ByRef collection, separately from the Boolean result.
  ''' </summary>
  Public Function GetDTAProductProperties(ByVal Filter As GSDControl.GProductFilter, ByRef ProductProperties As GSDControl.GCollectionDTAProperty) As Boolean
    Return m_Inventory.GetDTAProductProperties(Filter, ProductProperties)
  End Function

  ''' <summary>
  ''' This takes a carrier already read through GKDLibCS, whereas GetPermissions takes the carrier's
  ''' id as a string.
  ''' </summary>
  Public Function ReadPermissionKC(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As GSDControl.PermissionResponseView
    Return m_Permission.ReadPermissionKC(CompanyCode, DataCarrier)
  End Function

  ''' <summary>
  ''' SerialNumber is filled ByRef with the id of the carrier behind the barcode. The example
  ''' program then uses that id at the gate and for blocking.
  ''' </summary>
  Public Function ReadPermissionBarCode(ByVal CompanyCode As String, ByVal BarCodeData As String, ByRef SerialNumber As GSDControl.DataCarrierIdView) As GSDControl.PermissionResponseView
    Return m_Permission.ReadPermissionBarCode(CompanyCode, BarCodeData, SerialNumber)
  End Function

  Public Function GetPermissions(ByVal CompanyCode As String, ByVal DataCarrierId As String) As GSDControl.PermissionResponseView
    Return m_Permission.GetPermissions(CompanyCode, DataCarrierId)
  End Function

  ''' <summary>
  ''' Blocking is limited to the window from StartDate to EndDate. UnBlockDataCarrier takes no
  ''' dates.
  ''' </summary>
  Public Function BlockDataCarrier(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Message As String) As GSDControl.ValidationView
    Return m_Permission.BlockDataCarrier(CompanyCode, SerialNumber, StartDate, EndDate, Message)
  End Function

  Public Function UnBlockDataCarrier(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView) As GSDControl.ValidationView
    Return m_Permission.UnBlockDataCarrier(CompanyCode, SerialNumber)
  End Function

  ''' <summary>
  ''' Blocking acts on a whole collection, but UnBlockPermission takes one id and the carrier.
  ''' Undoing a block is therefore done one permission at a time.
  ''' </summary>
  Public Function BlockPermissions(ByVal CompanyCode As String, ByVal Permissions As GSDControl.GPermissionCollection, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Message As String) As GSDControl.ValidationView
    Return m_Permission.BlockPermissions(CompanyCode, Permissions, StartDate, EndDate, Message)
  End Function

  Public Function UnBlockPermission(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView, ByVal PermissionId As String) As GSDControl.ValidationView
    Return m_Permission.UnBlockPermission(CompanyCode, SerialNumber, PermissionId)
  End Function

  Public Function GetRideHistory(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal RideFilter As GSDControl.GRideFilter, ByVal IncludeErroneous As Boolean) As GSDControl.GCollectionGRideView
    Return m_Ride.GetRideHistory(CompanyCode, StartDate, EndDate, RideFilter, IncludeErroneous)
  End Function

  Public Function GetRideForInvoicing(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, ByVal RideFilters As GSDControl.GCollectionGRideFilter) As GSDControl.GCollectionGRideView
    Return m_Ride.GetRideForInvoicing(CompanyCode, StartDate, EndDate, Mode, RideFilters)
  End Function

  ''' <summary>
  ''' Flags is a CounterTypeEnum used as a set of flags, so several counter types can be asked for
  ''' in one call.
  ''' </summary>
  Public Function GetCounters(ByVal CompanyCode As String, ByVal Flags As GSDControl.CounterTypeEnum) As GSDControl.CounterView()
    Return m_Ride.GetCounters(CompanyCode, Flags)
  End Function
End Class

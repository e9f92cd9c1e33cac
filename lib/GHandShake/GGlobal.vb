''' <summary>
''' Enumerations and helpers of the HS2 (handshake 2) message model: how a data carrier is coded,
''' what a whitelist record does, what an inquiry asks for, and the identifiers (UTID, serial
''' numbers) made from chip serial numbers and paper barcodes.
''' A data carrier id is written "chiptype-serial", for example "12-003000001500".
''' </summary>
Public NotInheritable Class GGlobal

  Public Enum EACHS2Coding
    eacUnknown = 0
    eacKeycard = 1
    eacBarcode = 2
  End Enum

  Public Enum EACHS2Action
    INSERT = 0
    CONSUME = 1
    CANCEL = 2
    BLOCK = 3
    UNBLOCK = 4
  End Enum

  Public Enum EACHS2BlockingReason
    eirNone = 0
  End Enum

  <Flags()>
  Public Enum EACHS2InquiryOption
    eiolast = 1
    eiopermissions = 2
    eioticket = 4
    eiotransaction = 8
    eiogate = 16
    eioerrors = 32
    eiocounter = 64
    eiothresold = 128
  End Enum

  ''' <summary>Date and access counters share one value.</summary>
  Public Enum EACHS2CounterType
    eictaccess = 0
    eictdate = 0
    eictthreshold = 1
  End Enum

  Private Sub New()
  End Sub

  ''' <summary>Splits "chiptype-serial"; a text without a chip type is a keycard serial.</summary>
  Public Shared Sub SplitDataCarrierId(ByVal DataCarrierId As String, ByRef ChipType As GDevice.GDeclaration.EChipType, ByRef Serial As String)
    Dim Pos As Integer = InStr(DataCarrierId, "-")
    If Pos > 1 AndAlso IsNumeric(Left(DataCarrierId, Pos - 1)) Then
      ChipType = CType(CInt(Left(DataCarrierId, Pos - 1)), GDevice.GDeclaration.EChipType)
      Serial = Mid(DataCarrierId, Pos + 1)
    Else
      ChipType = GDevice.GDeclaration.EChipType.MIFARE
      Serial = DataCarrierId
    End If
  End Sub

  Public Shared Function MakeUTID(ByVal DataCarrierId As String) As String
    Dim ChipType As GDevice.GDeclaration.EChipType, Serial As String = ""
    SplitDataCarrierId(DataCarrierId, ChipType, Serial)
    Return MakeUTID(ChipType, Serial)
  End Function

  Public Shared Function MakeUTID(ByVal ChipType As GDevice.GDeclaration.EChipType, ByVal Serial As String) As String
    Return Serial.Trim.ToUpperInvariant
  End Function

  Public Shared Function MakeCoding(ByVal DataCarrierId As String) As EACHS2Coding
    Dim ChipType As GDevice.GDeclaration.EChipType, Serial As String = ""
    SplitDataCarrierId(DataCarrierId, ChipType, Serial)
    Return MakeCoding(ChipType)
  End Function

  ''' <summary>Paper tickets (SWISSPASS chip type) carry a barcode; every other chip is a keycard.</summary>
  Public Shared Function MakeCoding(ByVal ChipType As GDevice.GDeclaration.EChipType) As EACHS2Coding
    If ChipType = GDevice.GDeclaration.EChipType.SWISSPASS Then Return EACHS2Coding.eacBarcode
    Return EACHS2Coding.eacKeycard
  End Function

  ''' <summary>Cash desk on 3 digits and control number on 9: desk 3, control 1500 give "003000001500".</summary>
  Public Shared Function MakeSerialNumberBarCode(ByVal CashDeskID As Integer, ByVal TicketID As Integer) As String
    Return CashDeskID.ToString("000") & TicketID.ToString("000000000")
  End Function

  Public Shared Function MakeUTIDBarCode(ByVal CashDeskID As Integer, ByVal TicketID As Integer) As String
    Return MakeUTID(GDevice.GDeclaration.EChipType.SWISSPASS, MakeSerialNumberBarCode(CashDeskID, TicketID))
  End Function

End Class

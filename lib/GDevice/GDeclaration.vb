''' <summary>Enumerations of the device layer: paper sources, printers, request states, print fields, chips.</summary>
Public NotInheritable Class GDeclaration

  Public Enum EPaperSource
    Front = 0
    Stack1
    Stack2
    Stack3
    Stack4
    Stack2A
    Stack3A
    StackWL
    StackWM
    LeporelloA1
    LeporelloB1
    LeporelloAB
    BCM
    BeCoSR
    BeCo_SR
    BeCo_LHM
    BeCo_LHT
    TaCoSR
    TaCoHSR
    OPT_AFISSO_PRINTER_3
    PERSPECTIVA_DOT_LASSER
  End Enum

  Public Enum EPrinterType
    GCoderCUBE = 1
    GCoderUnlimited1S
    GCoderUnlimited3S
    OPERA_PLUS
    HCK
    HCK2
  End Enum

  Public Enum ERequestStatus
    SCS00_COMPLETED = 0
    Success = 0
    [Error] = 1
    RES25_ERRINVIOHANDSHAKE = 25
    RES26_ERRINTESTHANDSHAKEKO = 26
  End Enum

  Public Enum EStyle
    NORMAL = 0
    TRANSFORMABLE
    TRANSPARENT
  End Enum

  Public Enum EFieldType
    TEXT = 0
    BARCODE
  End Enum

  Public Enum EBarCodeFormat
    INTERLEAVED2OF5 = 0
    QRCODE
    QRCODEPF4
  End Enum

  ''' <summary>Chip types of data carriers; paper tickets read by barcode count as SWISSPASS.</summary>
  Public Enum EChipType
    MIFARE = 1
    SWISSPASS = 12
  End Enum

  Private Sub New()
  End Sub
End Class

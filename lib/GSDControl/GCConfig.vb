''' <summary>Access-control settings that the components read without an instance.</summary>
Public Class GCConfig
   ''' <summary>True when the photo rows (UAF) are written without the dcid column.</summary>
   Public Shared WithoutDCID As Boolean
   ''' <summary>True when new printers (OPERA_PLUS, HCK, HCK2) print the QR code in the PF4 format.</summary>
   Public Shared QRCodePF4 As Boolean
   ''' <summary>Where and how a paper ticket's barcode is printed; BCRow 0 means nowhere.</summary>
   Public Shared BCRow As Integer
   Public Shared BCColumn As Integer
   Public Shared BCStyle As GDevice.GDeclaration.EStyle
End Class

''' <summary>OK: nothing to send; SENT: permissions sent; ERR: the send failed.</summary>
Public Enum CreateBarcodePermissionsStatusEnum
   OK = 0
   SENT = 1
   ERR = 2
End Enum

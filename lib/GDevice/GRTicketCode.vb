''' <summary>
''' One ticket of a sale request: its code with usage ("SKI3"), validity, unit count and, once
''' sent to access control, the UPID of its permission.
''' </summary>
Public Class GRTicketCode
  Public TicketCode As String = ""
  Public StartValidity As Date
  Public EndValidity As Date
  Public NumberOfUnit As Integer
  Public PermissionUPID As String = ""
  Public PermissionSerialNumber As String = ""
  Public PermissionType As Integer
End Class

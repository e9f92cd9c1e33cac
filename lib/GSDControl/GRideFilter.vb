''' <summary>Which rides are asked for: a data carrier, a permission and ticket data to match.</summary>
Public Class GRideFilter
   Public CardSerialNumber As String = ""
   Public PermissionId As String = ""
   Public TicketCompanyCode As String = ""
   Public TicketCode As String = ""
   Public Usage As Short
   Public PriceGroupCompanyCode As String = ""
   Public PriceGroupCode As String = ""
   Public Voucher As String = ""
End Class

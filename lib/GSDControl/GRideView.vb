''' <summary>One ride (gate passage) of a permission as the cash desk shows it.</summary>
Public Class GRideView
   Public CompanyCode As String = ""
   Public CardSerialNumber As String = ""
   Public PermissionId As String = ""
   Public TicketCompanyCode As String = ""
   Public TicketCode As String = ""
   Public Usage As Short
   Public PriceGroupCompanyCode As String = ""
   Public PriceGroupCode As String = ""
   Public Voucher As String = ""
   Public RideDate As Date
   Public Location As String = ""
   Public Operation As String = ""
   Public DebitCredit As String = ""
   Public Remaining As String = ""
   Public ErrorStatus As String = ""
End Class

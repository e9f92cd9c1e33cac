''' <summary>What paying later costs: the ticket to sell, its unit count and amount.</summary>
<Serializable()>
Public Class PaylaterView
   Public TicketCodeUsage As GBasic.GTicketCodeUsage
   Public PermissionNumberOfUnits As Integer
   Public Amount As Double
End Class

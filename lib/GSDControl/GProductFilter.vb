''' <summary>The product asked about: a ticket with its usage, price group and contract customer.</summary>
Public Class GProductFilter
   Public Ticket As GData.GTicket
   Public TicketUsage As Short
   Public PriceGroup As GData.GPriceGroup
   Public ContractCustomer As GData.GContractCustomer
End Class

''' <summary>Lookups of the business data by key objects.</summary>
Public NotInheritable Class GDataProxy
   Private Sub New()
   End Sub

   ''' <summary>
   ''' The ticket sold with the usage: as the price group sells it when a price group is given,
   ''' else as the company sells it; Nothing when not sold.
   ''' </summary>
   Public Shared Function GetTicket(ByVal PriceGroup As GCodeAndCompany, ByVal Ticket As GTicketCodeUsage) As GTicket
      Dim Result As New GTicket
      If Not String.IsNullOrEmpty(PriceGroup.Code) AndAlso GDGlobal.GD.FindTicketWithoutKeyInPG(New GBString(PriceGroup.CompanyCode), New GBString(PriceGroup.Code), New GBString(Ticket.CompanyCode), New GBString(Ticket.Code), Ticket.Usage, Result) Then Return Result
      If GDGlobal.GD.FindTicketWithoutKey(New GBString(Ticket.CompanyCode), New GBString(Ticket.Code), Ticket.Usage, Result) Then Return Result
      Return Nothing
   End Function
End Class

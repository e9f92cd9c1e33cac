''' <summary>The season settings of the installation (table GDConfig): start and end of the season, its fiscal rule and term of payment.</summary>
Public Class GDConfig
   Public StartDate As New GBDate
   Public EndDate As New GBDate
   Public FrenchFiscalRule As Boolean
   Public TermPayment_Code As New GBString
End Class

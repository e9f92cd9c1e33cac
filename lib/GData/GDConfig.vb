''' <summary>The season settings of the installation (table GDConfig): start and end of the season.</summary>
Public Class GDConfig
   Public StartDate As New GBDate
   Public EndDate As New GBDate
End Class

''' <summary>Holds the one GGSale instance that every part reaches as GSLGlobal.GSL.</summary>
Public Class GSLGlobal
   Public Shared GSL As New GGSale
End Class

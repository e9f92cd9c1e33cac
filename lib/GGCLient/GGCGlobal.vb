''' <summary>Holds the one GGClient instance that every part reaches as GGCGlobal.GGC.</summary>
Public Class GGCGlobal
   Public Shared GGC As New GGClient
End Class

''' <summary>Holds the one GGSDControl instance, reached as GSDGlobal.GGSDC.</summary>
Public Class GSDGlobal
   Public Shared GGSDC As New GGSDControl
   Public Shared GGSDHS2 As New GGSDHS2
End Class

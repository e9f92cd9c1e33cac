''' <summary>Holds the one GGSDControl instance, reached as GSDGlobal.GGSDC.</summary>
Public Class GSDGlobal
   Public Shared GGSDC As New GGSDControl
End Class

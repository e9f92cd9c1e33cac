''' <summary>The HS2 access-control component, reached as GSDGlobal.GGSDHS2.</summary>
Public Class GGSDHS2
End Class

''' <summary>Holds the one GGUI instance, reached as GUIGlobal.GU.</summary>
Public Class GUIGlobal
   Public Shared GU As New GGUI
End Class

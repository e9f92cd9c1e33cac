''' <summary>Holds the one GGUIX instance that every part reaches as GUIGlobal.GU.</summary>
Public Class GUIGlobal
   Public Shared GU As New GGUIX
End Class

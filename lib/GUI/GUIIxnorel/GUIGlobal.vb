Namespace Global.GUIIxnorel
   ''' <summary>Holds the one GGUIIx instance that every part reaches as GUIIxnorel.GUIGlobal.GUG.</summary>
   Public Class GUIGlobal
      Public Shared GUG As New GGUIIx
   End Class
End Namespace

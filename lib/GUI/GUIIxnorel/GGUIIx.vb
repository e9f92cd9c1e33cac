Namespace Global.GUIIxnorel
   ''' <summary>The second screen library: it shares GUI's words, so its start only checks that they are loaded.</summary>
   Public Class GGUIIx
      Public Function Init() As Boolean
         Return GUI.GUIGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMsgOK) <> ""
      End Function
   End Class
End Namespace

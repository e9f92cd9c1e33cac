''' <summary>
''' The texts shared by every program: group 1 of msg\GUI.msg in the runtime folder, read at first use.
''' </summary>
Public Class GTranslator
   Private Messages As GMMessage

   Public Function GetGlobalMessage(ByVal Id As GDeclaration.EGGUIDglobalMessages) As String
      If Messages Is Nothing Then
         Messages = New GMMessage
         Messages.Init(IO.Path.Combine(GBGlobal.GB.GPath, "msg", "GUI.msg"))
      End If
      Return Messages.FindMessage(1, Id)
   End Function

   ''' <summary>The text without its '&amp;' access-key marks ("&amp;&amp;" stays one '&amp;').</summary>
   Public Function GetCleanMessage(ByVal Text As String) As String
      Return Text.Replace("&&", ChrW(0)).Replace("&", "").Replace(ChrW(0), "&")
   End Function
End Class

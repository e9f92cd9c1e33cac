''' <summary>The common words of the screens, read from GUI.msg (group 0).</summary>
Public Class GTranslatorX
   Friend Messages As New GBasic.GMMessage

   Public Function GetGlobalMessage(ByVal Id As GDeclaration.EGGUIDglobalMessages) As String
      Return Messages.FindMessage(0, Id)
   End Function

   ''' <summary>The text without its access-key marks (&amp;) and trailing colon.</summary>
   Public Function GetCleanMessage(ByVal Text As String) As String
      Return If(Text, "").Replace("&&", ChrW(1)).Replace("&", "").Replace(ChrW(1), "&").TrimEnd(":"c, " "c)
   End Function
End Class

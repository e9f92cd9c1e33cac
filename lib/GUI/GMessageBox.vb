''' <summary>Asks one of the common questions (texts of group 2 of GUI.msg) and returns the answer, Yes or No.</summary>
Public Class GMessageBox
   Private Shared Questions As GMMessage

   Public Shared Function Display(ByVal Type As GDeclaration.ETypeMessageBox) As MsgBoxResult
      If Questions Is Nothing Then
         Questions = New GMMessage
         Questions.Init(IO.Path.Combine(GBGlobal.GB.GPath, "msg", "GUI.msg"))
      End If
      Return MsgBox(Questions.FindMessage(2, Type), MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
   End Function
End Class

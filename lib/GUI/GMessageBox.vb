''' <summary>Asks one of the common questions (texts of group 2 of GUI.msg) and returns the answer.</summary>
Public Class GMessageBox
   Private Shared Questions As GMMessage

   Public Shared Function Display(ByVal Type As GDeclaration.ETypeMessageBox) As MsgBoxResult
      Dim style As MsgBoxStyle
      Select Case Type
         Case GDeclaration.ETypeMessageBox.YesNoCancel : style = MsgBoxStyle.YesNoCancel
         Case Else : style = MsgBoxStyle.YesNo
      End Select
      If Questions Is Nothing Then
         Questions = New GMMessage
         Questions.Init(IO.Path.Combine(GBGlobal.GB.GPath, "msg", "GUI.msg"))
      End If
      Return MsgBox(Questions.FindMessage(2, Type), style Or MsgBoxStyle.Question)
   End Function
End Class

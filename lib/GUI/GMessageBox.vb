''' <summary>Asks one of the common questions (texts of group 1 of GUI.msg) and returns the answer.</summary>
Public Class GMessageBox
   Public Shared Function Display(ByVal Type As GDeclaration.ETypeMessageBox) As MsgBoxResult
      Dim style As MsgBoxStyle
      Select Case Type
         Case GDeclaration.ETypeMessageBox.OKCancel : style = MsgBoxStyle.OkCancel
         Case GDeclaration.ETypeMessageBox.YesNoCancel : style = MsgBoxStyle.YesNoCancel
         Case Else : style = MsgBoxStyle.YesNo
      End Select
      Return MsgBox(GUIGlobal.GU.Translator.Messages.FindMessage(1, Type), style Or MsgBoxStyle.Question)
   End Function
End Class

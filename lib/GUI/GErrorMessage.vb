''' <summary>Shows an error to the user: its text, where it arose and its details.</summary>
Public Class GErrorMessage
   Public Shared Sub Display(ByVal [Error] As GBasic.GError, Optional ByVal bShow As Boolean = True, Optional ByVal Title As String = "", Optional ByVal More As String = "", Optional ByVal Owner As Object = Nothing)
      If [Error] Is Nothing Then Return
      Dim text As String = [Error].message.Message
      ' An empty message falls back to the system text, and the later test against text then keeps
      ' that same text from being appended twice.
      If text = "" Then text = [Error].System
      If [Error].Info <> "" Then text &= vbCrLf & [Error].Info
      If [Error].MoreDetails <> "" Then text &= vbCrLf & [Error].MoreDetails
      If [Error].System <> "" AndAlso [Error].System <> text Then text &= vbCrLf & [Error].System
      If [Error].Class <> "" Then text &= vbCrLf & "(" & [Error].Class & "." & [Error].Method & ")"
      ' An empty Title passes Nothing, so MsgBox uses its default caption; with bShow False the
      ' text is built but nothing is shown.
      If bShow Then MsgBox(text, MsgBoxStyle.Exclamation, If(Title = "", Nothing, Title))
   End Sub
End Class

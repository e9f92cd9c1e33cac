''' <summary>
''' A ticket code with its usage. Given as one text "code/usage" (or "code" alone), the two parts are split.
''' </summary>
Public Class GTicketCodeUsage
   Public Code As String = ""
   Public Usage As String = ""

   Public Sub New(ByVal Code As String, ByVal CodeUsage As String)
      Dim i As Integer = CodeUsage.IndexOf("/"c)
      If i >= 0 Then
         Me.Code = CodeUsage.Substring(0, i).Trim()
         Usage = CodeUsage.Substring(i + 1).Trim()
      Else
         Me.Code = If(Code <> "", Code, CodeUsage)
      End If
   End Sub
End Class

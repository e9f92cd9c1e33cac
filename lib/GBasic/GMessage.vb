''' <summary>One text of a message file.</summary>
Public Class GMessage
   Public Message As String = ""
End Class

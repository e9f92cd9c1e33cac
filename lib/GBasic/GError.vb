''' <summary>The last error of the GBasic objects: its number and the system's text.</summary>
Public Class GError
   Public ErrNumber As Integer
   Public System As String = ""

   Public Sub SetError(ByVal number As Integer, ByVal text As String)
      ErrNumber = number
      System = text
   End Sub

   Public Sub Clear()
      SetError(ErrEnumeration.gDENoError, "")
   End Sub
End Class

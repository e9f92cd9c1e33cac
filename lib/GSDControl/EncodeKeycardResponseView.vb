''' <summary>The outcome of encoding a keycard's permissions.</summary>
Public Class EncodeKeycardResponseView
   Public Success As Boolean

   Public Sub New(ByVal Success As Boolean)
      Me.Success = Success
   End Sub
End Class

''' <summary>An item of a keyed list: its key and its value.</summary>
Public Class GColItem
   Public Key As String
   Public Value As Object

   Public Sub Init(ByVal Value As Object, ByVal Key As String)
      Me.Key = Key
      Me.Value = Value
   End Sub
End Class

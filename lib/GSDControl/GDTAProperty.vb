''' <summary>A product property published to the DTA catalogue (key and value).</summary>
Public Class GDTAProperty
   Public Key As String
   Public Value As String

   Public Sub New(ByVal Key As String, ByVal Value As String)
      Me.Key = Key
      Me.Value = Value
   End Sub
End Class

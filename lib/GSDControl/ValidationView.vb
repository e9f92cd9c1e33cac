''' <summary>The outcome (True = done) of an access-control call.</summary>
<Serializable()>
Public Class ValidationView
   Public Value As Boolean

   Public Sub New()
   End Sub

   Public Sub New(ByVal Value As Boolean)
      Me.Value = Value
   End Sub
End Class

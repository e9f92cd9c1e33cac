''' <summary>A boolean value.</summary>
Public Class GBBoolean
   Public Value As Boolean
End Class

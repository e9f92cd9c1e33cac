''' <summary>A more-info value given with a request (code and value, e.g. a photo file name).</summary>
Public Class GRMoreInfo
  Public Code As String = ""
  Public Value As String = ""

  Public Sub New()
  End Sub

  Public Sub New(ByVal Code As String, ByVal Value As String)
    Me.Code = Code
    Me.Value = Value
  End Sub
End Class

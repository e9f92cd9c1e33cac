''' <summary>
''' One typed property of a permission (TS property): a type such as "Product" or "VALIDITY" with
''' its id, a from/to date range for validity properties and the picture for "PHOTO".
''' </summary>
Public Class GTSProperty
  Public TType As String = ""
  Public Id As String = ""
  Public From As New GBasic.GBDate
  Public TTo As New GBasic.GBDate
  Public Photo As Byte()

  Public Sub New()
  End Sub

  Public Sub New(ByVal TType As String, ByVal Id As String)
    Me.TType = TType
    Me.Id = Id
  End Sub
End Class

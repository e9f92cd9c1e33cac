''' <summary>An ordered list of strings.</summary>
Public Class GCollectionString
   Inherits List(Of String)
End Class

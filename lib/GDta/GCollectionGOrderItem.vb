''' <summary>A list of order items.</summary>
Public Class GCollectionGOrderItem
    Inherits List(Of AbstractOrderItem)
End Class

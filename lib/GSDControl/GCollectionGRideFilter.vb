''' <summary>Ride filters, one per permission.</summary>
Public Class GCollectionGRideFilter
   Inherits List(Of GRideFilter)
End Class

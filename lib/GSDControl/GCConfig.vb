''' <summary>Access-control settings that the components read without an instance.</summary>
Public Class GCConfig
   ''' <summary>True when the photo rows (UAF) are written without the dcid column.</summary>
   Public Shared WithoutDCID As Boolean
End Class

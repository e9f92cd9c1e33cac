''' <summary>The shared members of the access-control library; 006 imports the name and uses none of them.</summary>
Public Class GSDCGlobal
End Class

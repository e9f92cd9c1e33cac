''' <summary>The shared members of the sale library; 006 imports the name and uses none of them.</summary>
Public Class GSAGlobal
End Class

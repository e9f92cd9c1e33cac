''' <summary>The permissions of a data carrier.</summary>
<Serializable()>
Public Class GPermissionCollection
   Inherits List(Of PermissionView)
End Class

''' <summary>The permissions read from a data carrier and whether the read succeeded.</summary>
<Serializable()>
Public Class PermissionResponseView
   Public RequestStatus As ValidationView
   Public Permissions As GPermissionCollection
End Class

' Stand-in for the T370 access-control server (stubs/): it keeps the permissions it is sent and the blocks it is
' told in a file (the service's setting t370File), so that, like the server, it outlives restarts of the service
' and numbers no permission twice, and it answers inquiries from them. Not part of the product.

''' <summary>A permission kept by the T370 stand-in.</summary>
Public Class T370Permission
    Public Property Number As String
    Public Property CompanyCode As String
    Public Property ProductCode As String
    Public Property Identification As String
    Public Property ValidFrom As Date
    Public Property IsBlocked As Boolean
    Public Property IsCancelled As Boolean
End Class

''' <summary>What the T370 stand-in keeps in its file.</summary>
Public Class T370Store
    Public Property Permissions As New List(Of T370Permission)
    Public Property BlockedIdentifications As New List(Of String)
End Class

''' <summary>The T370 server as the DTA service's 370 component reaches it.</summary>
Public Class T370Server

    ''' <summary>The setting t370File of the service, relative to the folder the service is started in.</summary>
    Private Shared ReadOnly _file As String = Path.GetFullPath(ConfigurationManager.AppSettings("t370File"))
    Private Shared ReadOnly _serializer As New XmlSerializer(GetType(T370Store))
    Private Shared ReadOnly _store As T370Store = Load()

    Private Shared Function Load() As T370Store
        If Not File.Exists(_file) Then Return New T370Store
        Using stream = File.OpenRead(_file)
            Return DirectCast(_serializer.Deserialize(stream), T370Store)
        End Using
    End Function

    Private Shared Sub Save()
        Using stream = File.Create(_file)
            _serializer.Serialize(stream, _store)
        End Using
    End Sub

    ''' <summary>Records a permission of the product for the identification and returns its number.</summary>
    Public Shared Function Book(companyCode As String, productCode As String, identification As String, validFrom As Date) As String
        SyncLock _store
            Dim permission As New T370Permission With {.Number = $"370-{_store.Permissions.Count + 1:000000}", .CompanyCode = companyCode,
                .ProductCode = productCode, .Identification = identification, .ValidFrom = validFrom}
            _store.Permissions.Add(permission)
            Save()
            Return permission.Number
        End SyncLock
    End Function

    ''' <summary>The permission, or Nothing when the server has none with this number.</summary>
    Public Shared Function Find(number As String) As T370Permission
        SyncLock _store
            Return _store.Permissions.Find(Function(p) p.Number = number)
        End SyncLock
    End Function

    Public Shared Function FindByIdentification(identification As String) As List(Of T370Permission)
        SyncLock _store
            Return _store.Permissions.FindAll(Function(p) p.Identification = identification)
        End SyncLock
    End Function

    ''' <summary>False when the permission is unknown or already cancelled.</summary>
    Public Shared Function Cancel(number As String) As Boolean
        SyncLock _store
            Dim permission = Find(number)
            If permission Is Nothing OrElse permission.IsCancelled Then Return False
            permission.IsCancelled = True
            Save()
            Return True
        End SyncLock
    End Function

    ''' <summary>False when the permission is unknown.</summary>
    Public Shared Function SetPermissionBlocked(number As String, blocked As Boolean) As Boolean
        SyncLock _store
            Dim permission = Find(number)
            If permission Is Nothing Then Return False
            permission.IsBlocked = blocked
            Save()
            Return True
        End SyncLock
    End Function

    ''' <summary>False when no permission has this identification.</summary>
    Public Shared Function SetIdentificationBlocked(identification As String, blocked As Boolean) As Boolean
        SyncLock _store
            If FindByIdentification(identification).Count = 0 Then Return False
            _store.BlockedIdentifications.Remove(identification)
            If blocked Then _store.BlockedIdentifications.Add(identification)
            Save()
            Return True
        End SyncLock
    End Function

    Public Shared Function IsIdentificationBlocked(identification As String) As Boolean
        SyncLock _store
            Return _store.BlockedIdentifications.Contains(identification)
        End SyncLock
    End Function

    ''' <summary>Whether the server answers: it does while it can keep what it is sent in its file.</summary>
    Public Shared Function IsOnline() As Boolean
        SyncLock _store
            Try
                Save()
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End SyncLock
    End Function

End Class

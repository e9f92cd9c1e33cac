' Stand-in for the T370 access-control server (stubs/): it keeps in memory, for the life of the process, the
' permissions it is sent and the blocks it is told, and answers inquiries from them. Not part of the product.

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

''' <summary>The T370 server as the DTA service's 370 component reaches it.</summary>
Public Class T370Server

    Private Shared ReadOnly _permissions As New Dictionary(Of String, T370Permission)
    Private Shared ReadOnly _blockedIdentifications As New HashSet(Of String)
    Private Shared _lastNumber As Long

    ''' <summary>Records a permission of the product for the identification and returns its number.</summary>
    Public Shared Function Book(companyCode As String, productCode As String, identification As String, validFrom As Date) As String
        SyncLock _permissions
            _lastNumber += 1
            Dim permission As New T370Permission With {.Number = $"370-{_lastNumber:000000}", .CompanyCode = companyCode,
                .ProductCode = productCode, .Identification = identification, .ValidFrom = validFrom}
            _permissions.Add(permission.Number, permission)
            Return permission.Number
        End SyncLock
    End Function

    ''' <summary>The permission, or Nothing when the server has none with this number.</summary>
    Public Shared Function Find(number As String) As T370Permission
        SyncLock _permissions
            Dim permission As T370Permission = Nothing
            _permissions.TryGetValue(If(number, ""), permission)
            Return permission
        End SyncLock
    End Function

    Public Shared Function FindByIdentification(identification As String) As List(Of T370Permission)
        SyncLock _permissions
            Return _permissions.Values.Where(Function(p) p.Identification = identification).ToList()
        End SyncLock
    End Function

    ''' <summary>False when the permission is unknown or already cancelled.</summary>
    Public Shared Function Cancel(number As String) As Boolean
        SyncLock _permissions
            Dim permission = Find(number)
            If permission Is Nothing OrElse permission.IsCancelled Then Return False
            permission.IsCancelled = True
            Return True
        End SyncLock
    End Function

    ''' <summary>False when the permission is unknown.</summary>
    Public Shared Function SetPermissionBlocked(number As String, blocked As Boolean) As Boolean
        SyncLock _permissions
            Dim permission = Find(number)
            If permission Is Nothing Then Return False
            permission.IsBlocked = blocked
            Return True
        End SyncLock
    End Function

    ''' <summary>False when no permission has this identification.</summary>
    Public Shared Function SetIdentificationBlocked(identification As String, blocked As Boolean) As Boolean
        SyncLock _permissions
            If FindByIdentification(identification).Count = 0 Then Return False
            If blocked Then _blockedIdentifications.Add(identification) Else _blockedIdentifications.Remove(identification)
            Return True
        End SyncLock
    End Function

    Public Shared Function IsIdentificationBlocked(identification As String) As Boolean
        SyncLock _permissions
            Return _blockedIdentifications.Contains(identification)
        End SyncLock
    End Function

End Class

' Hands out one lock object per string, so callers can lock on a catalog's company-contract code;
' the same string always returns the same object, and entries are never removed.
Imports System.Collections.Concurrent
Imports GDta.GDTAPersist

Public Class StringLocker
    Private ReadOnly _locks As ConcurrentDictionary(Of String, Object)

    Public Sub New()
        _locks = New ConcurrentDictionary(Of String, Object)
    End Sub

    Public Function GetLockObject(catalog As CatalogDefinition) As Object
        Return GetLockObject(String.Format("{0}-{1}", catalog.ContractCompanyCode, catalog.ContractCode))
    End Function

    Public Function GetLockObject(s As String) As Object
        Return _locks.GetOrAdd(s, Function(w) New Object)
    End Function

End Class

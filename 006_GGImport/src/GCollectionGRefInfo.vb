' Stores GRefInfo objects in one Visual Basic Collection and gives them back typed, while For Each
' and ICollection callers reach the same items. Each member forwards to the coll field, so
' positions count from 1 up to Count and one key maps to one item. FindItem and ExistItem answer a
' missing key with Nothing or False; Item and Remove raise an error instead.
Option Strict Off
Option Explicit On
Public Class GCollectionGRefInfo
    Implements System.Collections.IEnumerable, System.Collections.ICollection

    'local variable to hold collection
    Private coll As New Collection

    'IEnumerable
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = coll.GetEnumerator
    End Function

    'ICollection
    Public Sub CopyTo(ByVal array As System.Array, _
      ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        CType(coll, System.Collections.ICollection).CopyTo(array, _
        index)
    End Sub
    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Count = coll.Count()
        End Get
    End Property
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            IsSynchronized = _
              CType(coll, System.Collections.ICollection). _
              IsSynchronized
        End Get
    End Property
    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            SyncRoot = _
              CType(coll, System.Collections.ICollection).SyncRoot
        End Get
    End Property
    'Insertion , Delete, Access
    Friend Sub Add(ByVal Value As GRefInfo, Optional ByVal Key As String = vbNullString, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Leaving out the key stores the item unkeyed, so only its position or enumeration reaches
        ' it; a key already in the collection raises an error and nothing is added.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As GRefInfo
        Get
            Item = CType(coll.Item(Index), GRefInfo)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal Key As String) As GRefInfo
        Get
            Item = CType(coll.Item(Key), GRefInfo)
        End Get
    End Property

    Friend Function Contains(ByVal value As GRefInfo) As Boolean
        Contains = CType(coll, _
          System.Collections.IList).Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GRefInfo) As Integer
        ' IList.IndexOf is 0-based and returns -1 when not found; adding 1 makes the first item 1
        ' and a missing one 0, the same numbering Item(Index) uses.
        IndexOf = CType(coll, _
          System.Collections.IList).IndexOf(value) + 1
    End Function

    'find an item with its key into the collection

    Friend Function FindItem(ByVal key As String) As GRefInfo
        Try
            ' Any lookup failure, an unknown key among them, is caught and yields Nothing.
            FindItem = CType(coll(key), GRefInfo)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            Dim temp As Object
            ' The lookup is done only for the error Collection raises when the key is not there.
            temp = coll(key)
            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function

End Class

' Keeps GColImp objects in one Visual Basic Collection and returns them already typed, while For
' Each and ICollection callers walk the same items. Every member forwards to the coll field, so
' positions run from 1 to Count and a key belongs to one item only. FindItem and ExistItem report
' a missing key as Nothing or False, whereas Item and Remove raise an error for it.
Option Strict Off
Option Explicit On
Public Class GCollectionGColImp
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
    Friend Sub Add(ByVal Value As GColImp, Optional ByVal Key As String = vbNullString, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Without a key the item can be reached only by position or enumeration; a key already in
        ' use raises an error and nothing is stored.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As GColImp
        Get
            Item = CType(coll.Item(Index), GColImp)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal Key As String) As GColImp
        Get
            Item = CType(coll.Item(Key), GColImp)
        End Get
    End Property

    Friend Function Contains(ByVal value As GColImp) As Boolean
        Contains = CType(coll, _
          System.Collections.IList).Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GColImp) As Integer
        ' IList.IndexOf counts from 0 and returns -1 when the item is absent, so adding 1 gives
        ' the third item 3 and a missing one 0, in step with Item(Index).
        IndexOf = CType(coll, _
          System.Collections.IList).IndexOf(value) + 1
    End Function

    'find an item with its key into the collection

    Friend Function FindItem(ByVal key As String) As GColImp
        Try
            ' Any failed lookup, such as an unknown key, is caught and comes back as Nothing.
            FindItem = CType(coll(key), GColImp)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            Dim temp As Object
            ' The value is read only so that Collection raises its error on an unknown key.
            temp = coll(key)
            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function

End Class

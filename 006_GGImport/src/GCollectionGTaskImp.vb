' Wraps a Visual Basic Collection that holds GTaskImp objects and returns them typed, while For
' Each and the ICollection members expose the same items. Every member forwards to coll, so
' positions run from 1 to Count and a key can be given to one item only. FindItem and ExistItem
' turn a missing key into Nothing or False, while Item and Remove raise an error for it.
Option Strict Off
Option Explicit On
Public Class GCollectionGTaskImp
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
    Friend Sub Add(ByVal Value As GTaskImp, Optional ByVal Key As String = vbNullString, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' With no key the item can be found only by position or enumeration; adding under a key
        ' already in use raises an error and leaves the collection unchanged.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As GTaskImp
        Get
            Item = CType(coll.Item(Index), GTaskImp)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal Key As String) As GTaskImp
        Get
            Item = CType(coll.Item(Key), GTaskImp)
        End Get
    End Property

    Friend Function Contains(ByVal value As GTaskImp) As Boolean
        Contains = CType(coll, _
          System.Collections.IList).Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GTaskImp) As Integer
        ' The 0-based list index, -1 when absent, becomes 1-based here: the fourth item gives 4
        ' and a missing one gives 0, as Item(Index) expects.
        IndexOf = CType(coll, _
          System.Collections.IList).IndexOf(value) + 1
    End Function

    'find an item with its key into the collection

    Friend Function FindItem(ByVal key As String) As GTaskImp
        Try
            ' A failed lookup, for example an unknown key, is caught and reported as Nothing.
            FindItem = CType(coll(key), GTaskImp)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            Dim temp As Object
            ' The result is read only to let Collection raise its error for a key it does not
            ' hold.
            temp = coll(key)
            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function

End Class

' Holds GWTInterface objects in a single Visual Basic Collection and hands them back typed, while
' For Each and the ICollection members see the same items in the same order. Every member forwards
' to coll, so positions start at 1 and a key belongs to one item only. A missing key gives Nothing
' from FindItem and False from ExistItem, but an error from Item or Remove.
Option Strict Off
Option Explicit On
Public Class GCollectionGWTInterface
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
    Friend Sub Add(ByVal Value As GWTInterface, Optional ByVal Key As String = vbNullString, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Without a key the item is reachable only by position or enumeration; a key already in
        ' use raises an error and the item is not added.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As GWTInterface
        Get
            Item = CType(coll.Item(Index), GWTInterface)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal Key As String) As GWTInterface
        Get
            Item = CType(coll.Item(Key), GWTInterface)
        End Get
    End Property

    Friend Function Contains(ByVal value As GWTInterface) As Boolean
        Contains = CType(coll, _
          System.Collections.IList).Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GWTInterface) As Integer
        ' The list index starts at 0 and is -1 for a missing item, so the +1 makes the second item
        ' 2 and a missing one 0, matching Item(Index).
        IndexOf = CType(coll, _
          System.Collections.IList).IndexOf(value) + 1
    End Function

    'find an item with its key into the collection

    Friend Function FindItem(ByVal key As String) As GWTInterface
        Try
            ' An unknown key, or any other failure in the lookup, is caught and returned as
            ' Nothing.
            FindItem = CType(coll(key), GWTInterface)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            Dim temp As Object
            ' Reading the item only serves to make Collection raise its error for an unknown key.
            temp = coll(key)
            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function

End Class

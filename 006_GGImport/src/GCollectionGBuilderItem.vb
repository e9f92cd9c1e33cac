''' <summary>
''' Wraps a Visual Basic Collection of GBuilderItem objects behind the non-generic ICollection
''' interface; GBuilder keeps its ordered parts in one of these and iterates it with For Each.
''' Positions are 1-based and keys are optional strings.
''' </summary>
Public Class GCollectionGBuilderItem
    Implements Collections.ICollection

    Private coll As New Collection

    Friend Sub Add(ByVal Value As GBuilderItem, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Without a key the item can be reached only by position; Collection keys ignore case, so
        ' a key differing only in case from an existing one raises an error.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    ''' <summary>
    ''' Index runs from 1 to Count; an Integer picks by position and a String by key, so Item("2")
    ''' looks up key 2, not the second part.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal Index As Integer) As GBuilderItem
        Get
            Return DirectCast(coll.Item(Index), GBuilderItem)
        End Get
    End Property

    Friend Default ReadOnly Property Item(ByVal Key As String) As GBuilderItem
        Get
            Return DirectCast(coll.Item(Key), GBuilderItem)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        ' Yields items in Collection order, the order GBuilder.Clone and IsValidPathBuilder walk.
        Return coll.GetEnumerator()

    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        CType(coll, Collections.ICollection).CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return coll.Count

        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return CType(coll, Collections.ICollection).IsSynchronized

        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return CType(coll, Collections.ICollection).SyncRoot

        End Get
    End Property

    Friend Function Contains(ByVal value As GBuilderItem) As Boolean
        ' Compares with Equals, so unless GBuilderItem overrides it, only the same instance counts
        ' as present.
        Return CType(coll, Collections.IList).Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GBuilderItem) As Integer
        ' Converts the 0-based IList position to the 1-based Collection position; an absent item
        ' gives -1 + 1 = 0.
        Return CType(coll, Collections.IList).IndexOf(value) + 1
    End Function

    Friend Function FindItem(ByVal key As String) As GBuilderItem
        Try
            ' The error from a missing key is caught and turned into Nothing; ExistItem catches it
            ' the same way to return False.
            Return coll.Item(key)
        Catch
            Return Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            Dim obj As Object = coll.Item(key)
            Return True
        Catch
            Return False
        End Try
    End Function

End Class

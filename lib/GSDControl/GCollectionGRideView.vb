''' <summary>
''' Ride views in the manner of a Visual Basic Collection: 1-based, Add with an optional key and
''' an optional position before which the view goes.
''' </summary>
Public Class GCollectionGRideView
   Implements IEnumerable(Of GRideView)

   Private ReadOnly Items As New List(Of GRideView)

   Public Sub Add(ByVal Item As GRideView, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
      If Before IsNot Nothing Then
         Items.Insert(CInt(Before) - 1, Item)
      ElseIf After IsNot Nothing Then
         Items.Insert(CInt(After), Item)
      Else
         Items.Add(Item)
      End If
   End Sub

   Default Public ReadOnly Property Item(ByVal Index As Integer) As GRideView
      Get
         Return Items(Index - 1)
      End Get
   End Property

   Public ReadOnly Property Count As Integer
      Get
         Return Items.Count
      End Get
   End Property

   Public Function GetEnumerator() As IEnumerator(Of GRideView) Implements IEnumerable(Of GRideView).GetEnumerator
      Return Items.GetEnumerator
   End Function

   Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
      Return Items.GetEnumerator
   End Function
End Class

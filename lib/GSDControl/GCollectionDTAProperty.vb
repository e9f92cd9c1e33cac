''' <summary>Product properties by key; adding a key twice throws, as a keyed collection does.</summary>
Public Class GCollectionDTAProperty
   Inherits System.Collections.ObjectModel.KeyedCollection(Of String, GDTAProperty)

   Protected Overrides Function GetKeyForItem(ByVal Item As GDTAProperty) As String
      Return Item.Key
   End Function

   Public Overloads Sub Add(ByVal Item As GDTAProperty, ByVal Key As String)
      Add(Item)
   End Sub

   Public Function ExistItem(ByVal Key As String) As Boolean
      Return Contains(Key)
   End Function
End Class

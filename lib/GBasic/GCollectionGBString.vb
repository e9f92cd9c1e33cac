''' <summary>GBString values kept under a key (the text itself when no key is given), found by key.</summary>
Public Class GCollectionGBString
   Inherits List(Of GBString)
   Private ReadOnly Keys As New Dictionary(Of String, GBString)

   Public Overloads Sub Add(ByVal Item As GBString, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
      MyBase.Add(Item)
      Keys(RTrim(If(Key, Item.Value))) = Item
   End Sub

   Public Function ExistItem(ByVal Key As String) As Boolean
      Return FindItem(Key) IsNot Nothing
   End Function

   ''' <summary>The item kept under Key (trailing blanks aside), or Nothing.</summary>
   Public Function FindItem(ByVal Key As String) As GBString
      Dim item As GBString = Nothing
      Keys.TryGetValue(RTrim(Key), item)
      Return item
   End Function
End Class

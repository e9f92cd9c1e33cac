''' <summary>An ordered list of strings.</summary>
Public Class GCollectionString
   Inherits List(Of String)

   Public Function ExistItem(ByVal Key As String) As Boolean
      Return Contains(Key)
   End Function

   ''' <summary>Adds the item under its key; the key is the item itself.</summary>
   Public Overloads Sub Add(ByVal Item As String, ByVal Key As String)
      Add(Key)
   End Sub
End Class

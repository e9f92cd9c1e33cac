''' <summary>An ordered list of strings; a string added under a key is found and removed by its key.</summary>
Public Class GCollectionString
   Inherits List(Of String)
   Private ReadOnly Keys As New Dictionary(Of String, String)

   ''' <summary>Adds the value under a key.</summary>
   Public Overloads Sub Add(ByVal Value As String, ByVal Key As String)
      Keys.Add(Key, Value)
      Add(Value)
   End Sub

   ''' <summary>The value added under the key.</summary>
   Default Public Overloads ReadOnly Property Item(ByVal Key As String) As String
      Get
         Return Keys(Key)
      End Get
   End Property

   Public Function ExistItem(ByVal Key As String) As Boolean
      Return Keys.ContainsKey(Key)
   End Function

   ''' <summary>Removes the value added under the key.</summary>
   Public Overloads Sub Remove(ByVal Key As String)
      MyBase.Remove(Keys(Key))
      Keys.Remove(Key)
   End Sub
End Class

''' <summary>An ordered list of strings.</summary>
Public Class GCollectionString
   Inherits List(Of String)
   Private ReadOnly Keys As New Dictionary(Of String, Integer)

   ''' <summary>Adds the value under a key.</summary>
   Public Overloads Sub Add(ByVal Value As String, ByVal Key As String)
      Keys.Add(Key, Count)
      Add(Value)
   End Sub

   ''' <summary>The value added under the key.</summary>
   Default Public Overloads ReadOnly Property Item(ByVal Key As String) As String
      Get
         Return Me(Keys(Key))
      End Get
   End Property
End Class

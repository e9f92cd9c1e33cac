''' <summary>Numbers kept under string keys.</summary>
Public Class GCollectionLong
   Private Items As New Dictionary(Of String, Long)

   ''' <summary>The number kept under the key, or 0 when there is none.</summary>
   Public Function FindItem(ByVal Key As String) As Long
      Dim value As Long
      Items.TryGetValue(Key, value)
      Return value
   End Function

   Public Sub Add(ByVal Value As Long, ByVal Key As String)
      Items.Add(Key, Value)
   End Sub

   Public Sub Remove(ByVal Key As String)
      Items.Remove(Key)
   End Sub
End Class

''' <summary>Waits: a pause, or the end of a started process.</summary>
Public Class GFSystem
   Public Sub Sleep(ByVal Milliseconds As Integer)
      Threading.Thread.Sleep(Milliseconds)
   End Sub

   Public Function WaitForEndOfProcess(ByVal ProcessId As Integer) As Boolean
      Try
         Process.GetProcessById(ProcessId).WaitForExit()
      Catch ex As ArgumentException
      End Try
      Return True
   End Function
End Class

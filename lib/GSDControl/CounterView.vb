''' <summary>A gate counter as the cash desk shows it.</summary>
Public Class CounterView
   Public Id As String = ""
   Public Name As String = ""
   Public Type As CounterTypeEnum
   Public LocationId As String = ""
   Public LocationName As String = ""
   Public Entries As Integer
   Public Exits As Integer
   Public IsCurrentlyLocked As Boolean
   Public LowerLimit As Integer
   Public UpperLimit As Integer
End Class

''' <summary>A gate counter: entries and exits at a location, or a threshold with its limits.</summary>
Public Class GCounter
  Public Id As Integer
  Public Name As String = ""
  Public TType As GGlobal.EACHS2CounterType
  Public Entries As Integer
  Public Exits As Integer
  Public Locked As Boolean
  Public LowerLimit As Integer
  Public UpperLimit As Integer
  Public Location As GLocation

  Public Class GLocation
    Public TType As String = ""
    Public Id As Integer
    Public Name As String = ""
  End Class
End Class

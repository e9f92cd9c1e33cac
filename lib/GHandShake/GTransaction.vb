''' <summary>
''' One passage of a permission at a gate: when, where (area, gate, checkpoint), entry or exit,
''' credit used and left (negative when not counted), and a status (0 = accepted).
''' </summary>
Public Class GTransaction
  Public DDate As New GBasic.GBDate
  Public Area As New GPlace
  Public Gate As New GPlace
  Public Checkpoint As New GPlace
  Public Venue As New GVenue
  Public UsedValue As Integer
  Public CurrentValue As Integer
  Public Status As Integer

  Public Class GPlace
    Public Name As String = ""
  End Class

  Public Class GVenue
    Public Entry As Boolean
    Public FirstEntry As Boolean
    Public FirstDayEntry As Boolean
  End Class
End Class

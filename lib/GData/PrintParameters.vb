''' <summary>
''' Settings of one print pass on a thermo-rewrite ticket: strobes (heating times), pressure and erase length.
''' </summary>
Public Class PrintParameters
   Public ReadOnly Metamorphosis As Boolean
   Public ReadOnly HeatingTime As Integer
   Public ReadOnly EraseTime As Integer
   Public ReadOnly FastEraseTime As Integer
   Public ReadOnly Pressure As Integer
   Public ReadOnly EraseLength As Integer

   Public Sub New(ByVal Metamorphosis As Boolean, ByVal HeatingTime As Integer, ByVal EraseTime As Integer, ByVal FastEraseTime As Integer, ByVal Pressure As Integer, ByVal EraseLength As Integer)
      Me.Metamorphosis = Metamorphosis
      Me.HeatingTime = HeatingTime
      Me.EraseTime = EraseTime
      Me.FastEraseTime = FastEraseTime
      Me.Pressure = Pressure
      Me.EraseLength = EraseLength
   End Sub
End Class

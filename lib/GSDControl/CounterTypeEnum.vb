''' <summary>Kinds of gate counters; flags, so several kinds can be asked for at once.</summary>
<Flags()>
Public Enum CounterTypeEnum
   EVenue = 1
   ELayout = 2
   EArea = 4
   EGate = 8
   ECheckpoint = 16
   EThresholdCounter = 32
End Enum

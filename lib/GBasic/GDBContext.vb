''' <summary>The base of the classes that work on the suite's databases.</summary>
Public Class GDBContext
End Class

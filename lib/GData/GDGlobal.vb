''' <summary>Holds the one GGData instance, reached as GDGlobal.GD.</summary>
Public Class GDGlobal
   Public Shared GD As New GGData
End Class

''' <summary>Where a report goes.</summary>
Public Class GReportViewer
   Public Enum DestinationEnum
      Window = 0
      Printer = 1
   End Enum
End Class

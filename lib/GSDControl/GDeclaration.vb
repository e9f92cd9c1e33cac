''' <summary>Enumerations of the access-control layer.</summary>
Public NotInheritable Class GDeclaration
   ''' <summary>How a product's duration is counted at the gates.</summary>
   Public Enum ELawControl
      ELCTrips = 0
      ELCDays = 1
      ELCPoints = 2
      ELCHours = 3
   End Enum

   Private Sub New()
   End Sub
End Class

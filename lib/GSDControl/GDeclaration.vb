''' <summary>Enumerations of the access-control layer.</summary>
Public NotInheritable Class GDeclaration
   ''' <summary>How a product's duration is counted at the gates.</summary>
   Public Enum ELawControl
      ELCTrips = 0
      ELCDays = 1
      ELCPoints = 2
      ELCHours = 3
   End Enum

   ''' <summary>The answer of FindG7Link: found or not, and the linked tickets (a List(Of GTicketCodeUsage)).</summary>
   Public Structure FindG7LinkAnswer
      Public Success As Boolean
      Public Tickets As Object
   End Structure

   Private Sub New()
   End Sub
End Class

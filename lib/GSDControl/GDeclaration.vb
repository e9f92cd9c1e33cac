Public Class GDeclaration
   ''' <summary>The answer of FindG7Link: found or not, and the linked tickets (a List(Of GTicketCodeUsage)).</summary>
   Public Structure FindG7LinkAnswer
      Public Success As Boolean
      Public Tickets As Object
   End Structure
End Class

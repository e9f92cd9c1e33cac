''' <summary>
''' Confirms one ticket item with its contact ID and reservation number, plus an OrderError giving
''' the outcome.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Class TicketItemConfirmation
    Public Property TicketItemID As String
    Public Property ContactID As String
    Public Property ReservationNumber As String
    Public Property OrderError As OrderError
End Class

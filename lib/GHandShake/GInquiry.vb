''' <summary>
''' One question to HS2: what is asked (options), for which data carrier and permission, in
''' which period. A counter inquiry names no carrier. The answer fills Tickets.
''' </summary>
Public Class GInquiry
  Public Options As GGlobal.EACHS2InquiryOption
  Public Coding As GGlobal.EACHS2Coding
  Public UTID As String = ""
  Public UPId As String
  Public DFrom As New GBasic.GBDate
  Public DTo As New GBasic.GBDate
  Public Tickets As New List(Of GTicket)

  Private m_TicketIndex As Integer

  Public Function GetFirstTicket() As GTicket
    m_TicketIndex = 0
    Return GetNextTicket()
  End Function

  Public Function GetNextTicket() As GTicket
    If m_TicketIndex >= Tickets.Count Then Return Nothing
    m_TicketIndex += 1
    Return Tickets(m_TicketIndex - 1)
  End Function
End Class

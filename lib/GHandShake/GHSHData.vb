Imports System.Xml.Serialization

''' <summary>
''' One HS2 message, the same for a request and its answer: whitelist records to apply, inquiries
''' (answered with the tickets, permissions and transactions they ask for), counters, and in an
''' answer the response status. It travels as XML.
''' </summary>
Public Class GHSHData
  Public CompanyID As Integer
  Public WhiteListRecords As New List(Of GWhiteListRecord)
  Public Inquiries As New List(Of GInquiry)
  Public Counters As New List(Of GCounter)
  Public Response As New GResponseView

  Private m_InquiryIndex As Integer

  Public Function GetFirstInquiry() As GInquiry
    m_InquiryIndex = 0
    Return GetNextInquiry()
  End Function

  Public Function GetNextInquiry() As GInquiry
    If m_InquiryIndex >= Inquiries.Count Then Return Nothing
    m_InquiryIndex += 1
    Return Inquiries(m_InquiryIndex - 1)
  End Function

  Public Function GetCounters() As List(Of GCounter)
    Return Counters
  End Function

  Public Function ToXml() As String
    Using Writer As New IO.StringWriter
      Dim Serializer As New XmlSerializer(GetType(GHSHData))
      Serializer.Serialize(Writer, Me)
      Return Writer.ToString
    End Using
  End Function

  Public Shared Function FromXml(ByVal Xml As String) As GHSHData
    Using Reader As New IO.StringReader(Xml)
      Return CType(New XmlSerializer(GetType(GHSHData)).Deserialize(Reader), GHSHData)
    End Using
  End Function
End Class

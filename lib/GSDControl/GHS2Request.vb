Imports System.Net

''' <summary>
''' One request to the HS2 server of a company: whitelist records and inquiries are gathered, then
''' Send posts them as XML to the server that the company's HS2 config names and keeps the answer.
''' </summary>
Public Class GHS2Request
   Private Const DEFAULT_TIME_OUT As Integer = 30 * 1000

   Private ReadOnly Config As GACHS2G7Config
   Private ReadOnly Data As New GHandShake.GHSHData
   Private Answer As GHandShake.GHSHData

   Public Sub New(ByVal CompanyCode As String)
      Config = GGSDHS2.GetHandshakeConfig(CompanyCode)
      If Config IsNot Nothing Then Data.CompanyID = Config.HS2CompanyID
   End Sub

   Public Sub AddWhitelistRecord(ByVal Record As GHandShake.GWhiteListRecord)
      Data.WhiteListRecords.Add(Record)
   End Sub

   ''' <summary>Asks for a data carrier's tickets and permissions (one permission when UPId is given).</summary>
   Public Sub AddInquiryPermissions(ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal Options As GHandShake.GGlobal.EACHS2InquiryOption, ByVal UPId As String)
      Data.Inquiries.Add(New GHandShake.GInquiry With {.Coding = Coding, .UTID = UTID, .Options = Options, .UPId = UPId})
   End Sub

   ''' <summary>Asks for a data carrier's transactions between two dates (of one permission when UPId is given).</summary>
   Public Sub AddInquiryTransactions(ByVal Coding As GHandShake.GGlobal.EACHS2Coding, ByVal UTID As String, ByVal Options As GHandShake.GGlobal.EACHS2InquiryOption, ByVal DFrom As GBDate, ByVal DTo As GBDate, ByVal UPId As String)
      Data.Inquiries.Add(New GHandShake.GInquiry With {.Coding = Coding, .UTID = UTID, .Options = Options, .DFrom = DFrom, .DTo = DTo, .UPId = UPId})
   End Sub

   Public Sub AddInquiryCounter(ByVal Options As GHandShake.GGlobal.EACHS2InquiryOption)
      Data.Inquiries.Add(New GHandShake.GInquiry With {.Options = Options})
   End Sub

   ''' <summary>Sends with the default time-out; True when HS2 answered OK.</summary>
   Public Function Send() As Boolean
      Return Send(DEFAULT_TIME_OUT)
   End Function

   ''' <summary>Sends, waiting at most TimeOut milliseconds; True when HS2 answered OK.</summary>
   Public Function Send(ByVal TimeOut As Integer) As Boolean
      Return Post(TimeOut).Status = GHandShake.GResponseView.StatusEnum.OK
   End Function

   ''' <summary>Sends with the default time-out and returns HS2's response; without KeepAnswer the answer is dropped.</summary>
   Public Function Send(ByVal KeepAnswer As Boolean) As GHandShake.GResponseView
      Dim Response As GHandShake.GResponseView = Post(DEFAULT_TIME_OUT)
      If Not KeepAnswer Then Answer = Nothing
      Return Response
   End Function

   Private Function Post(ByVal TimeOut As Integer) As GHandShake.GResponseView
      Answer = Nothing
      If Config Is Nothing Then
         Return New GHandShake.GResponseView With {.Status = GHandShake.GResponseView.StatusEnum.ERR, .ErrorText = "No HS2 configuration for the company"}
      End If
      Try
         Dim Request As HttpWebRequest = CType(WebRequest.Create("http://" & Config.ServerAddress & ":" & Config.ServerPort & "/hs2"), HttpWebRequest)
         Request.Method = "POST"
         Request.ContentType = "text/xml; charset=utf-8"
         Request.Timeout = TimeOut
         Request.ReadWriteTimeout = TimeOut
         Dim Body() As Byte = Text.Encoding.UTF8.GetBytes(Data.ToXml)
         Using Stream As IO.Stream = Request.GetRequestStream
            Stream.Write(Body, 0, Body.Length)
         End Using
         Using Response As WebResponse = Request.GetResponse, Reader As New IO.StreamReader(Response.GetResponseStream, Text.Encoding.UTF8)
            Answer = GHandShake.GHSHData.FromXml(Reader.ReadToEnd)
         End Using
      Catch ex As Exception
         GSDGlobal.GGSDHS2.WriteTrace(GBasicCS.TraceLevel.Error, "HS2 request failed: " & ex.Message)
         Return New GHandShake.GResponseView With {.Status = GHandShake.GResponseView.StatusEnum.ERR, .ErrorText = ex.Message}
      End Try
      Return Answer.Response
   End Function

   Public Function GetAnswer() As GHandShake.GHSHData
      Return Answer
   End Function
End Class

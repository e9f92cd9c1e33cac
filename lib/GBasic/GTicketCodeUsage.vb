''' <summary>
''' A ticket as sold: the company, the three-character ticket code and its usage, written together
''' as code and usage ("SKI3" is ticket SKI with usage 3).
''' </summary>
<Serializable()>
Public Class GTicketCodeUsage
   Public CompanyCode As String
   Public Code As String
   Public Usage As Short

   Public Sub New()
   End Sub

   Public Sub New(ByVal CompanyCode As String, ByVal CodeUsage As String)
      Me.CompanyCode = CompanyCode
      Code = Left(CodeUsage, 3)
      Usage = CShort(Val(Mid(CodeUsage, 4)))
   End Sub
End Class

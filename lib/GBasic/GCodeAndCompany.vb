''' <summary>The key of a company's object: company code and code.</summary>
Public Class GCodeAndCompany
   Public CompanyCode As String
   Public Code As String

   Public Sub New(ByVal CompanyCode As String, ByVal Code As String)
      Me.CompanyCode = CompanyCode
      Me.Code = Code
   End Sub
End Class

''' <summary>A contract (B2B) customer of a company.</summary>
Public Class GContractCustomer
   Public CompanyCode As New GBString
   Public Code As New GBString
End Class

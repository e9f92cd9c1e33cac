''' <summary>A price group of a company.</summary>
Public Class GPriceGroup
   Public CompanyCode As New GBString
   Public Code As New GBString
End Class

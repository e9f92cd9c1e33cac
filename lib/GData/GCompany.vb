''' <summary>A company of the installation (table Company).</summary>
Public Class GCompany
   Public Code As New GBString
   Public Name As New GBString
End Class

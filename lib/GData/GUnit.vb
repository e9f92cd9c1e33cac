''' <summary>A validity unit (table Unit): a number of reference units, e.g. 7 days for a week.</summary>
Public Class GUnit
   Public CompanyCode As New GBString
   Public Code As New GBString
   Public NumberOfRefUnit As New GBLong
   Public RefUnit As GDeclaration.ERefUnit
End Class

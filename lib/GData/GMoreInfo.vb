''' <summary>A more-info definition of a company (table MoreInfo): what kind of value a sale asks for.</summary>
Public Class GMoreInfo
   Public CompanyCode As New GBString
   Public Code As New GBString
   Public MIType As GDeclaration.EMoreInfoType
End Class

''' <summary>A price group of a company (table PriceGroup).</summary>
Public Class GPriceGroup
   Inherits GDataObject

   Public CompanyCode As New GBString
   Public Code As New GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "PriceGroup"
      End Get
   End Property
End Class

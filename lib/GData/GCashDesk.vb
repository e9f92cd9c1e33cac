''' <summary>A cash desk (table CashDesk).</summary>
Public Class GCashDesk
   Inherits GDataObject

   Public CompanyCode As New GBasic.GBString
   Public Code As New GBasic.GBString
   Public Label As New GBasic.GBString
   Public CashDeskModel_Code As New GBasic.GBString

   ''' <summary>
   ''' Rows are read and written in table CashDesk, keyed by CompanyCode and Code, the base's
   ''' default key.
   ''' </summary>
   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "CashDesk"
      End Get
   End Property
End Class

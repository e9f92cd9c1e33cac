''' <summary>A more-info line of a payment operation (table SPaymentMoreInfo).</summary>
Public Class GSPaymentMoreInfo
   Inherits GData.GDataObject

   Public Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public Info As New GBasic.GBString
   Public SCashState_InternalRef As New GBasic.GBString
   Public SOperation_InternalRef As Long

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "SPaymentMoreInfo"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         ' With this key an operation holds at most one line per Code. The cash state reference is
         ' stored, but the key does not include it.
         Return New String() {"CompanyCode", "SOperation_InternalRef", "Code"}
      End Get
   End Property
End Class

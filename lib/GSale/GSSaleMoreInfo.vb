''' <summary>A more-info line of a sale operation, one per unit of the sale (NumOrder) (table SSaleMoreInfo).</summary>
Public Class GSSaleMoreInfo
   Inherits GData.GDataObject

   Public Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public Info As New GBasic.GBString
   Public InternalRef As Long
   Public NumOrder As Short
   Public Quantity As Short
   Public SCashState_InternalRef As New GBasic.GBString
   Public SOperation_InternalRef As Long
   Public Store As New GBasic.GBBoolean

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "SSaleMoreInfo"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "InternalRef", "NumOrder"}
      End Get
   End Property
End Class

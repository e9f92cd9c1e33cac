''' <summary>A more-info line of an order's sale, one per unit of the sale (NumOrder) (table SMIOrder).</summary>
Public Class GSMIOrder
   Inherits GData.GDataObject

   Public Companycode As New GBasic.GBString
   Public Info As New GBasic.GBString
   Public InternalRef As Long
   Public MoreInfoCode As New GBasic.GBString
   Public MoreInfoCompanyCode As New GBasic.GBString
   Public NumOrder As Short
   Public Order_Code As New GBasic.GBString
   Public SOOrder_InternalRef As Long
   Public Property WorkTable As GDeclaration.EOrderWorkTable

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "SMIOrder"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"Companycode", "InternalRef", "NumOrder"}
      End Get
   End Property
End Class

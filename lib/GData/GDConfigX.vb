''' <summary>The season settings of the business database (table DConfig): its dates and rules.</summary>
Public Class GDConfigX
   Inherits GDataObject

   Public StartDate As New GBasic.GBDate
   Public EndDate As New GBasic.GBDate
   Public FrenchFiscalRule As Boolean
   Public TermPayment_Code As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "DConfig"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {}
      End Get
   End Property
End Class

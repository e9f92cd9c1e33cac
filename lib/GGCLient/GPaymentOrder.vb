''' <summary>A payment of an order (table PaymentOrder).</summary>
Public Class GPaymentOrder
   Inherits GData.GDataObject

   Public Amount As New GBasic.GBDouble
   Public Client_Code As New GBasic.GBString
   Public Code As New GBasic.GBString
   Public Comment As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public CurrencyAmount As New GBasic.GBDouble
   Public CurrencyCode As New GBasic.GBString
   Public Currency_CompanyCode As New GBasic.GBString
   Public EndValidityDate As New GBasic.GBDate
   Public ExternalRef As New GBasic.GBString
   Public MainCurrencyCode As New GBasic.GBString
   Public MainCurrency_CompanyCode As New GBasic.GBString
   Public PaymentDate As New GBasic.GBDate
   Public PaymentTypeCode As New GBasic.GBString
   Public Payment_CompanyCode As New GBasic.GBString
   ''' <summary>
   ''' Holds the work table given to the last FindFromRef call. It is set before the lookup,
   ''' whatever the lookup's outcome.
   ''' </summary>
   Public Property WorkTable As GDeclaration.EOrderWorkTable

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "PaymentOrder"
      End Get
   End Property

   ''' <summary>
   ''' Looks up a payment by company and external reference through FindBy. Called without
   ''' arguments, it uses the EOWTOrder work table and passes Nothing for both search values.
   ''' </summary>
   Public Function FindFromRef(Optional ByVal WorkTable As GDeclaration.EOrderWorkTable = GDeclaration.EOrderWorkTable.EOWTOrder, Optional ByVal CompanyCode As GBasic.GBString = Nothing, Optional ByVal Ref As GBasic.GBString = Nothing) As Boolean
      Me.WorkTable = WorkTable
      Return FindBy("CompanyCode", CompanyCode, "ExternalRef", Ref)
   End Function
End Class

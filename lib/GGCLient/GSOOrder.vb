''' <summary>A sale line of an order (table SOOrder).</summary>
Public Class GSOOrder
   Inherits GData.GDataObject

   Public Amount As New GBasic.GBDouble
   Public ClientCompanyCode As New GBasic.GBString
   Public Client_Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public Deposit As New GBasic.GBBoolean
   Public EndValidityDate As New GBasic.GBDate
   Public ExternalRef As New GBasic.GBString
   Public InsertNum As Short
   ''' <summary>
   ''' A plain Long that forms the line's key together with CompanyCode. GOrder.FindSOOrder searches
   ''' on it along with OrderCompanyCode and Order_Code.
   ''' </summary>
   Public InternalRef As Long
   Public MainCurrencyCode As New GBasic.GBString
   Public MainInternalRef As Long
   ''' <summary>
   ''' The owning order's company and code are kept apart from the key. GOrder reads them to load
   ''' the order a line belongs to.
   ''' </summary>
   Public OrderCompanyCode As New GBasic.GBString
   Public Order_Code As New GBasic.GBString
   Public PriceGroupCode As New GBasic.GBString
   Public Quantity As Short
   Public StartValidityDate As New GBasic.GBDate
   Public TaxRate As Double
   Public TicketCode As New GBasic.GBString
   Public TicketCompanyCode As New GBasic.GBString
   Public TicketLabel As New GBasic.GBString
   Public TicketMinUnit As Short
   Public TicketPrice As New GBasic.GBDouble
   Public TicketUsage As Short
   Public Property WorkTable As GDeclaration.EOrderWorkTable

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "SOOrder"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "InternalRef"}
      End Get
   End Property
   ''' <summary>
   ''' Matches on the line's own CompanyCode, not OrderCompanyCode, and on ExternalRef.
   ''' GOrder.FindFromExternalRef calls it without a work table, so EOWTOrder is used there.
   ''' </summary>
   Public Function FindFromExternalRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, Optional ByVal WorkTable As GDeclaration.EOrderWorkTable = GDeclaration.EOrderWorkTable.EOWTOrder) As Boolean
      Me.WorkTable = WorkTable
      Return FindBy("CompanyCode", CompanyCode, "ExternalRef", Ref)
   End Function

End Class

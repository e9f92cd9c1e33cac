''' <summary>An order (table COrder).</summary>
Public Class GOrder
   Inherits GData.GDataObject

   Public Address1 As New GBasic.GBString
   Public Address2 As New GBasic.GBString
   Public Address3 As New GBasic.GBString
   Public Client_Code As New GBasic.GBString
   Public Code As New GBasic.GBString
   Public Comment As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public Country_ListCode As New GBasic.GBString
   Public ExpectedSaleDate As New GBasic.GBDate
   Public ExternalRef As New GBasic.GBString
   Public OrderDate As New GBasic.GBDate
   Public OrderSource_ListCode As New GBasic.GBString
   Public PostCode As New GBasic.GBString
   Public SaleCashDeskModel As New GBasic.GBString
   Public SendToHome As New GBasic.GBBoolean
   Public Status_ListCode As New GBasic.GBString
   Public TotalAmount As New GBasic.GBDouble
   Public Town As New GBasic.GBString
   ''' <summary>
   ''' Set to the work table given to Find or FindFromRef before the lookup runs, so it keeps that
   ''' value even when nothing is found.
   ''' </summary>
   Public Property WorkTable As GDeclaration.EOrderWorkTable

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "COrder"
      End Get
   End Property

   Public Function Find(ByVal WorkTable As GDeclaration.EOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
      Me.WorkTable = WorkTable
      ' The arguments, not the object's own fields, are the search values, and FindBy's result is
      ' returned as it is.
      Return FindBy("CompanyCode", CompanyCode, "Code", Code)
   End Function

   ''' <summary>The order whose external reference is Ref.</summary>
   Public Function FindFromRef(Optional ByVal WorkTable As GDeclaration.EOrderWorkTable = GDeclaration.EOrderWorkTable.EOWTOrder, Optional ByVal CompanyCode As GBasic.GBString = Nothing, Optional ByVal Ref As GBasic.GBString = Nothing) As Boolean
      Me.WorkTable = WorkTable
      Return FindBy("CompanyCode", CompanyCode, "ExternalRef", Ref)
   End Function

   ''' <summary>The order holding the sale line whose external reference is Ref.</summary>
   Public Function FindFromExternalRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString) As Boolean
      Dim line As New GSOOrder
      ' This takes two steps. The sale line is found by its own company and external reference,
      ' then the order is found by the line's OrderCompanyCode and Order_Code. AndAlso skips the
      ' second lookup when no line matches.
      Return line.FindFromExternalRef(CompanyCode, Ref) AndAlso FindBy("CompanyCode", line.OrderCompanyCode, "Code", line.Order_Code)
   End Function

   ''' <summary>The number of sale lines of the order.</summary>
   Public Function CountSOOrder(ByRef Count As Short, ByVal bValidOnly As Boolean) As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing
      ' Uses the object's own CompanyCode and Code, so the order must be loaded first. When the
      ' query fails, Count keeps its old value.
      If Not Database.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) AS n FROM SOOrder WHERE OrderCompanyCode=? AND Order_Code=?", rs, CompanyCode.Value, Code.Value) Then Return False
      ' CShort throws an OverflowException when there are more than 32767 lines.
      Count = CShort(rs.rdoColumns("n").Value)
      Return True
   End Function

   ''' <summary>The sum of the amounts of the order's sale lines.</summary>
   Public Function CalculateTotalAmount(ByVal Amount As GBasic.GBDouble) As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing
      ' COALESCE gives 0 rather than NULL for an order without lines: lines of 10.5 and 4.5 give
      ' 15, and no lines give 0. The sum goes into the caller's Amount object, not into
      ' TotalAmount.
      If Not Database.ExecuteQueryWithResultNoNbr("SELECT COALESCE(SUM(Amount),0) AS total FROM SOOrder WHERE OrderCompanyCode=? AND Order_Code=?", rs, CompanyCode.Value, Code.Value) Then Return False
      Amount.Value = CDbl(rs.rdoColumns("total").Value)
      Return True
   End Function

   ''' <summary>The sale line of the order with the internal reference.</summary>
   Public Function FindSOOrder(ByVal InternalRef As Object, ByRef Line As GSOOrder) As Boolean
      ' Accepts a GBDouble or a plain number. CLng rounds halves to even, so an internal reference
      ' of 2.5 becomes 2.
      If TypeOf InternalRef Is GBasic.GBDouble Then InternalRef = CType(InternalRef, GBasic.GBDouble).Value
      ' Reuses the caller's line object when one is given; otherwise a new one is handed back
      ' through ByRef.
      If Line Is Nothing Then Line = New GSOOrder
      Return Line.FindBy("OrderCompanyCode", CompanyCode, "Order_Code", Code, "InternalRef", CLng(InternalRef))
   End Function
End Class

''' <summary>A cash state: the operations of a cashier on a cash desk for an accounting day (table SCashState).</summary>
Public Class GSCashState
   Inherits GData.GDataObject

   Public AccountingDate As New GBasic.GBDate
   Public CashDeskCode As New GBasic.GBString
   Public CashDeskModelCode As New GBasic.GBString
   Public UserCode As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public InternalRef As New GBasic.GBString
   Public Stopped As New GBasic.GBBoolean
   Public Signature As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "SCashState"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "InternalRef"}
      End Get
   End Property
   ''' <summary>Seals the cash state: its signature sums up its operations (count and total amount).</summary>
   Public Function UpdateSignature() As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing
      If Not Database.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) AS n, COALESCE(SUM(Amount),0) AS total FROM SOperation WHERE CompanyCode=? AND SCashState_InternalRef=?", rs, CompanyCode.Value, InternalRef.Value) Then Return False
      Signature.Value = rs.rdoColumns("n").Value & ";" & Format(CDbl(rs.rdoColumns("total").Value), "0.00")
      Return Update(True)
   End Function

End Class

''' <summary>A cashier (table Cashier) and the rights given to it (table CashierRight).</summary>
Public Class GCashier
   Inherits GDataObject

   Public CompanyCode As New GBasic.GBString
   Public Code As New GBasic.GBString
   Public Name As New GBasic.GBString
   Public Surname As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "Cashier"
      End Get
   End Property


   ''' <summary>True when the cashier holds the right.</summary>
   Public Function Allow(ByVal RightCode As String) As Boolean
      Dim rs As GBasic.GMDBResultSet = Nothing
      Return Database.ExecuteQueryWithResultNoNbr("SELECT RightCode FROM CashierRight WHERE CompanyCode=? AND Cashier_Code=? AND RightCode=?", rs, CompanyCode.Value, Code.Value, RightCode) AndAlso Not rs.EOF
   End Function
End Class

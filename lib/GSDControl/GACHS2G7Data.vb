''' <summary>
''' One G7 -> HS2 mapping row (table ACHS2G7Data): a category of the cash desk (Product_Category,
''' Validity_Type, Price_Group, B2B_Customer, Additional_Attribute...) and a code of it ("*" for
''' all) that HS2 controls for a company.
''' </summary>
Public Class GACHS2G7Data
   Public CompanyCode As New GBString
   Public G7Category As New GBString
   Public G7Code As New GBString

   ''' <summary>True when the company maps this code of the category.</summary>
   Public Function Find(ByVal CompanyCode As GBString, ByVal Category As String, ByVal Code As String) As Boolean
      Dim rs As GMDBResultSet = Nothing
      If GSDGlobal.GGSDC.MDB.ExecuteQueryWithParameters("SELECT CompanyCode, G7Category, G7Code FROM ACHS2G7Data WHERE CompanyCode = ? AND G7Category = ? AND G7Code = ?", rs, CompanyCode.Value, Category, Code) = False Then Return False
      If rs.EOF Then Return False
      Fill(rs)
      rs.Close()
      Return True
   End Function

   Private Sub Fill(ByVal rs As GMDBResultSet)
      CompanyCode.Value = CStr(rs.rdoColumns("CompanyCode").Value)
      G7Category.Value = CStr(rs.rdoColumns("G7Category").Value)
      G7Code.Value = CStr(rs.rdoColumns("G7Code").Value)
   End Sub

   ''' <summary>
   ''' All rows of the category and of its sub-categories ("Additional_Attribute" also gives
   ''' "Additional_Attribute-C1"), in category and code order. False when there is none.
   ''' </summary>
   Public Shared Function FindAllData(ByVal CompanyCode As GBString, ByVal Category As String, ByRef List As List(Of GACHS2G7Data)) As Boolean
      Dim rs As GMDBResultSet = Nothing
      List = New List(Of GACHS2G7Data)
      If GSDGlobal.GGSDC.MDB.ExecuteQueryWithParameters("SELECT CompanyCode, G7Category, G7Code FROM ACHS2G7Data WHERE CompanyCode = ? AND (G7Category = ? OR G7Category LIKE ?) ORDER BY G7Category, G7Code", rs, CompanyCode.Value, Category, Category & "-%") = False Then Return False
      While Not rs.EOF
         Dim Data As New GACHS2G7Data
         Data.Fill(rs)
         List.Add(Data)
         rs.MoveNext()
      End While
      rs.Close()
      Return List.Count > 0
   End Function
End Class

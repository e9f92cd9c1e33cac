''' <summary>A company of the installation (table Company) and the rights given to it (table CompanyRight).</summary>
Public Class GCompany
   Inherits GDataObject

   Public Code As New GBString
   Public Name As New GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "Company"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"Code"}
      End Get
   End Property

   ''' <summary>True when the company holds the right.</summary>
   Public Function Allow(ByVal RightCode As String) As Boolean
      Dim rs As GMDBResultSet = Nothing
      Return Database.ExecuteQueryWithResultNoNbr("SELECT RightCode FROM CompanyRight WHERE CompanyCode=? AND RightCode=?", rs, Code.Value, RightCode) AndAlso Not rs.EOF
   End Function
End Class

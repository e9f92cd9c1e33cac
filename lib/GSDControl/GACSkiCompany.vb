''' <summary>A company's access-control server (DAZ): its server and database, from the table SDSkiCompany.</summary>
Public Class GACSkiCompany
   Public CompanyCode As New GBString
   Public DAZServer As New GBString
   Public DAZDatabase As New GBString

   ''' <summary>
   ''' Reads the company's row from SDSkiCompany and fills the three fields. On a query error or no
   ''' row it returns False and leaves the fields unchanged.
   ''' </summary>
   Public Function Find(ByVal Code As String) As Boolean
      Dim rs As GMDBResultSet = Nothing
      If GSDGlobal.GGSDC.MDB.ExecuteQueryWithResultNoNbr("SELECT CompanyCode, DAZServer, DAZDatabase FROM SDSkiCompany WHERE CompanyCode=?", rs, Code) = False OrElse rs.EOF Then
         Return False
      End If
      CompanyCode.Value = CStr(rs.rdoColumns("CompanyCode").Value)
      ' A NULL server or database column becomes an empty string, because CStr on DBNull would
      ' throw.
      DAZServer.Value = If(TypeOf rs.rdoColumns("DAZServer").Value Is DBNull, "", CStr(rs.rdoColumns("DAZServer").Value))
      DAZDatabase.Value = If(TypeOf rs.rdoColumns("DAZDatabase").Value Is DBNull, "", CStr(rs.rdoColumns("DAZDatabase").Value))
      rs.Close()
      Return True
   End Function
End Class

''' <summary>
''' The HS2 settings of one cash-desk company (table ACHS2Config of the business database): its
''' company id at HS2, the time of day at which the business day changes, and where the HS2
''' server is reached.
''' </summary>
Public Class GACHS2G7Config
   Public CompanyCode As String = ""
   Public HS2CompanyID As Integer
   Public DayChange As New GBDate
   Public ServerAddress As String = ""
   Public ServerPort As Integer

   ''' <summary>Loads the company's row; False when there is none.</summary>
   Public Function Find(ByVal CompanyCode As String) As Boolean
      Dim rs As GMDBResultSet = Nothing
      If GSDGlobal.GGSDC.MDB.ExecuteQueryWithParameters("SELECT CompanyCode, HS2CompanyID, DayChange, ServerAddress, ServerPort FROM ACHS2Config WHERE CompanyCode = ?", rs, CompanyCode) = False Then Return False
      If rs.EOF Then Return False
      Me.CompanyCode = CStr(rs.rdoColumns("CompanyCode").Value)
      HS2CompanyID = CInt(rs.rdoColumns("HS2CompanyID").Value)
      DayChange.Value = Date.MinValue.Add(CType(rs.rdoColumns("DayChange").Value, TimeSpan))
      ServerAddress = CStr(rs.rdoColumns("ServerAddress").Value)
      ServerPort = CInt(rs.rdoColumns("ServerPort").Value)
      rs.Close()
      Return True
   End Function
End Class

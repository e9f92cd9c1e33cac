''' <summary>
''' The access-control settings, read at Init from the table SDCommonConfig of the business database
''' (the DSN of GData).
''' </summary>
Public Class GGSDControl
   Public MDB As GMDB
   Public UseOcc As Boolean
   Public CommonConfig As New GCommonConfig

   Public Function Init() As Boolean
      Dim rs As GMDBResultSet = Nothing
      MDB = New GMDB
      If MDB.Init(GDGlobal.GD.DSN, GDeclaration.EDBJob.MANUAL, "", "", False) = False Then
         MDB = Nothing
         Return False
      End If
      If MDB.ExecuteQueryWithResultNoNbr("SELECT RegionId, SqlLogin, SqlPassword, UseOcc, WithoutDCID FROM SDCommonConfig", rs) = False Then Return False
      If rs.EOF Then
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEDatabase, "SDCommonConfig holds no row")
         Return False
      End If
      CommonConfig.RegionId = CInt(rs.rdoColumns("RegionId").Value)
      CommonConfig.SqlLogin = CStr(rs.rdoColumns("SqlLogin").Value)
      CommonConfig.SqlPassword = If(TypeOf rs.rdoColumns("SqlPassword").Value Is DBNull, "", CStr(rs.rdoColumns("SqlPassword").Value))
      UseOcc = CInt(rs.rdoColumns("UseOcc").Value) <> 0
      GCConfig.WithoutDCID = CInt(rs.rdoColumns("WithoutDCID").Value) <> 0
      rs.Close()
      Return True
   End Function

   Public Sub DisconnectDB()
      If MDB IsNot Nothing Then
         MDB.Dispose()
         MDB = Nothing
      End If
   End Sub
End Class

''' <summary>The settings shared by the access-control components.</summary>
Public Class GCommonConfig
   Public RegionId As Integer
   Public SqlLogin As String = ""
   Public SqlPassword As String = ""
End Class

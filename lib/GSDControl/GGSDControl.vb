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
      If MDB.Init(GDGlobal.GD.DSN, GBasic.GDeclaration.EDBJob.MANUAL, "", "", False) = False Then
         MDB = Nothing
         Return False
      End If
      If MDB.ExecuteQueryWithResultNoNbr("SELECT RegionId, SqlLogin, SqlPassword, UseOcc, WithoutDCID, ReadOnlyModeForCoder, UseBarCode, MoreInfoPhotoControl, QRCodePF4, BCRow, BCColumn, BCStyle FROM SDCommonConfig", rs) = False Then Return False
      If rs.EOF Then
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEDatabase, "SDCommonConfig holds no row")
         Return False
      End If
      CommonConfig.RegionId = CInt(rs.rdoColumns("RegionId").Value)
      CommonConfig.SqlLogin = CStr(rs.rdoColumns("SqlLogin").Value)
      CommonConfig.SqlPassword = If(TypeOf rs.rdoColumns("SqlPassword").Value Is DBNull, "", CStr(rs.rdoColumns("SqlPassword").Value))
      UseOcc = CInt(rs.rdoColumns("UseOcc").Value) <> 0
      GCConfig.WithoutDCID = CInt(rs.rdoColumns("WithoutDCID").Value) <> 0
      CommonConfig.ReadOnlyModeForCoder = CInt(rs.rdoColumns("ReadOnlyModeForCoder").Value) <> 0
      CommonConfig.UseBarCode = CInt(rs.rdoColumns("UseBarCode").Value) <> 0
      MoreInfoPhotoControl = CStr(rs.rdoColumns("MoreInfoPhotoControl").Value)
      GCConfig.QRCodePF4 = CInt(rs.rdoColumns("QRCodePF4").Value) <> 0
      GCConfig.BCRow = CInt(rs.rdoColumns("BCRow").Value)
      GCConfig.BCColumn = CInt(rs.rdoColumns("BCColumn").Value)
      GCConfig.BCStyle = CType(CInt(rs.rdoColumns("BCStyle").Value), GDevice.GDeclaration.EStyle)
      rs.Close()
      Return True
   End Function

   Public Sub DisconnectDB()
      If MDB IsNot Nothing Then
         MDB.Dispose()
         MDB = Nothing
      End If
   End Sub
   ''' <summary>The tickets linked to the access references (table G7Link); a reference of -1 is not given.</summary>
   Public Function FindG7Link(ByVal RefRight As Integer, ByVal RefLeft As Integer) As GDeclaration.FindG7LinkAnswer
      Dim answer As New GDeclaration.FindG7LinkAnswer, rs As GMDBResultSet = Nothing
      Dim tickets As New List(Of GTicketCodeUsage)
      If MDB.ExecuteQueryWithResultNoNbr("SELECT TicketCode, Usage FROM G7Link WHERE (RefRight=? OR ?=-1) AND (RefLeft=? OR ?=-1) ORDER BY TicketCode", rs, RefRight, RefRight, RefLeft, RefLeft) Then
         While Not rs.EOF
            Dim t As New GTicketCodeUsage
            t.Code = RTrim(CStr(rs.rdoColumns("TicketCode").Value))
            t.Usage = CShort(rs.rdoColumns("Usage").Value)
            tickets.Add(t)
            rs.MoveNext()
         End While
      End If
      answer.Tickets = tickets
      answer.Success = tickets.Count > 0
      Return answer
   End Function

   ''' <summary>The more-info code whose scanned photo goes with a permission ("" = any photo field).</summary>
   Public MoreInfoPhotoControl As String = ""

   ''' <summary>
   ''' Places the barcode on a paper ticket at the configured position (BCRow, BCColumn) with the
   ''' configured style; False when no barcode position is configured.
   ''' </summary>
   Public Shared Function SDBCPosition(ByVal Request As GDevice.GRequest, ByVal Field As GDevice.GRField) As Boolean
      If GCConfig.BCRow <= 0 Then Return False
      Field.Row = GCConfig.BCRow
      Field.Column = GCConfig.BCColumn
      Field.Style = GCConfig.BCStyle
      Return True
   End Function
End Class

''' <summary>The settings shared by the access-control components.</summary>
Public Class GCommonConfig
   Public RegionId As Integer
   Public SqlLogin As String = ""
   Public SqlPassword As String = ""
   Public ReadOnlyModeForCoder As Boolean
   Public UseBarCode As Boolean
End Class

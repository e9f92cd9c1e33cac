' Imports JPEG photos from shared folders into the UAF table through a single database connection.
' OpenDB connects and, when OCC is used, loads a workstation mapping keyed by wsid. For each file,
' InsertPhotos calls DecodeName to parse the key values out of the file name into private fields.
' InsertRecord then consumes those fields, so decoding must precede each insert. After a
' successful insert the file is exported or deleted. Files whose names cannot be decoded are moved
' to a skip folder.
Imports GBasic
Imports GBasic.GBDate
Imports GBasic.GBString

Imports GBasicCS
Imports Microsoft.VisualBasic.DateAndTime
Imports System.IO

Friend Class SD350
   ''' <summary>
   ''' Nothing means no connection is open; IsDatabaseOpened and OpenDB rely on this.
   ''' </summary>
   Private MDB As GMDB = Nothing

   ''' <summary>
   ''' These fields describe the current photo; DecodeName overwrites them for each file, and
   ''' InsertRecord and its WHERE clause read them.
   ''' </summary>
   Private _grnr As Integer
   Private _gsnr As Integer
   Private _kanr As Integer
   Private _psnr As String
   Private _chipID As Short
   Private _SerialNumber As New GBString
   Private _NumControl As Integer
   Private _EndValidityDate As New GBDate

   Private Enum ELabel
      EErrDecodeName
      EErrInsertPhoto
   End Enum

   ''' <summary>
   ''' Keyed by wsid. DecodeName looks it up with the cash-desk number taken from a file name whose
   ''' region equals the OCC region.
   ''' </summary>
   Private dictOccMappping As New Dictionary(Of Integer, OccMapping)
   Private Class OccMapping
      Public wsid As Integer
      Public kanr As Integer
      Public gsnr As Integer
      Public grnr As Integer

      Public Sub New(wsid As Integer, kanr As Integer, gsnr As Integer, grnr As Integer)
         Me.wsid = wsid
         Me.kanr = kanr
         Me.gsnr = gsnr
         Me.grnr = grnr
      End Sub
   End Class

   Public ReadOnly Property IsDatabaseOpened As Boolean
      Get
         Return MDB IsNot Nothing
      End Get
   End Property

   Public Function OpenDB() As Boolean
      ' Calling OpenDB while already connected only sets the Run state again.
      If MDB Is Nothing Then
         Dim bResult As Boolean
         Dim bReadOnly As Boolean

         MDB = New GMDB

         bReadOnly = False
         bResult = MDB.Init(GGlobal.TSK.strDSN, GBasic.GDeclaration.EDBJob.MANUAL, GGlobal.TSK.SqlLogin, GGlobal.TSK.SqlPassword, bReadOnly)
         If bResult = False Then
            '----- set database object to nothing and return -----
            MDB = Nothing

            '----- log the error and set state of program -----
            GGlobal.DisplayErrorAndLog()
            GGlobal.SetAppState(GDeclaration.eState.EStateErrorDB)
            Return False
         End If

         ' The OCC mapping is reloaded on every new connection, so changes in the database show up
         ' after a reconnect.
         LoadOccWorkstationMappping()

         _Trace.Print(TraceLevel.Info, "Open Database")
      End If

      GGlobal.SetAppState(GDeclaration.eState.EStateRun)
      Return True
   End Function

   Private Function LoadOccWorkstationMappping() As Boolean
      If GGlobal.UseOcc = False Then
         Return True
      End If

      Dim strQuery As String
      Dim rs As GMDBResultSet = Nothing
      Dim bResult As Boolean

      ' The query joins cash desks, groups and points of sale, keeping only rows with wsid, kanr
      ' and gsnr all set.
      strQuery = "SELECT kanr, wsid, gsnr, GGR.grnr FROM GKI, GGR, PPO " &
         "WHERE GGR.grnr = GKI.grnr " &
         "AND PPO.ponr = GGR.ponr " &
         "AND wsid is not null " &
         "AND kanr IS NOT NULL " &
         "and gsnr IS NOT NULL"
      bResult = MDB.ExecuteQueryWithResultNoNbr(strQuery, rs)
      If bResult = False Then
         GGlobal.LogGError("Error LoadOccWorkstationMappping")
         Return False
      End If

      dictOccMappping.Clear()

      Do While rs.EOF = False
         Dim wsid As Integer = CInt(rs.rdoColumns("wsid").value)
         Dim kanr As Integer = CInt(rs.rdoColumns("kanr").value)
         Dim gsnr As Integer = CInt(rs.rdoColumns("gsnr").value)
         Dim grnr As Integer = CInt(rs.rdoColumns("grnr").value)

         Dim existingMapping As OccMapping = Nothing
         ' If two rows share a wsid, the first one read is kept and the later one is only traced.
         ' For example, wsid 5 mapped to kanr 3 and then to kanr 8 keeps kanr 3.
         If dictOccMappping.TryGetValue(wsid, existingMapping) Then
            _Trace.Print(TraceLevel.Warning, "Cannot add mapping for OCC  [wsid={0} kanr={1} gsnr={2}] because there is already an existing mapping [wsid={0} kanr={3} gsnr={4}]",
               wsid, kanr, gsnr, existingMapping.kanr, existingMapping.gsnr)
         Else
            dictOccMappping.Add(wsid, New OccMapping(wsid, kanr, gsnr, grnr))
         End If

         rs.MoveNext()
      Loop
      rs.Close()

      Return True
   End Function

   Public Sub CloseDB()
      If MDB IsNot Nothing Then
         _Trace.Print(TraceLevel.Info, "Close Database")
         ' Setting MDB back to Nothing makes IsDatabaseOpened False; the tick relies on this after
         ' a failed insert in batch mode.
         MDB.Dispose()
         MDB = Nothing
      End If
   End Sub

   '*******************************************************************************
   '* Procedure:
   '*    InsertPhotos
   '* Purpose:
   '*    Insert all photos present in strPath
   '* Inputs:
   '*	   ByVal strPath As String 
   '*    ByVal bExport As Boolean
   '* Outputs:
   '*	   None
   '* Globals Used:
   '*    GGlobal.TSK
   '* Logic:
   '* For each file in Path Loop
   '*    If Length File = 0 Then Next
   '*    If Decodename Then Exit Function
   '*    If Insertrecord Then Exit Function
   '*    Else
   '*       If bExport Then
   '*          If ExportPhoto Then Exit Function
   '*       Else
   '*          If killfile Then Exit Function
   '*		   End If
   '*    End If
   '* Next
   '* Return True
   '*******************************************************************************
   Public Function InsertPhotos(strPath As String, bExport As Boolean) As Boolean
      Dim bDecodeName As Boolean
      Dim bExportPhoto As Boolean
      Dim bSkipPhoto As Boolean
      Dim byteData() As Byte
      Dim strFiles() As String

      '----- If there is no path specified, leave -----
      If Directory.Exists(strPath) = False Then
         ' A missing folder means nothing to import, and counts as success.
         Return True
      End If

      '----- get the files in the path -----
      Try
         ' Only the top folder is searched; subfolders are ignored.
         strFiles = Directory.GetFiles(strPath, "*.JPG")
      Catch ex As Exception
         _Trace.Print(TraceLevel.Error, "Invalid Path <{0}> : {1}", strPath, ex.Message)
         Return False
      End Try

      '----- browse all the files matching JPG within the specified directory -----
      For Each strFileName As String In strFiles
         Dim fi As FileInfo

         Try
            fi = New FileInfo(strFileName)
         Catch ex As Exception
            _Trace.Print(TraceLevel.Warning, "Skip file {0} : {1}", strFileName, ex.Message)
            Continue For
         End Try

         '----- if the file length is zero then nothing, skip the file -----
         If fi.Length = 0 Then
            _Trace.Print(TraceLevel.Verbose, "Skip file {0} : length is zero", strFileName)
            Continue For
         End If

         '----- decode the name in order to fit variables -----
         bDecodeName = DecodeName(strFileName)
         If bDecodeName = False Then
            ' An undecodable file is moved aside so it is not retried forever; the pass stops with
            ' False only when that move fails.
            bSkipPhoto = SkipPhoto(strFileName)
            If bSkipPhoto = True Then
               Continue For
            End If
            Return False
         End If

         '----- load the file as an array of bytes -----
         Try
            ' A file that cannot be read stays in the folder for the next pass.
            byteData = File.ReadAllBytes(strFileName)
         Catch ex As Exception
            _Trace.Print(TraceLevel.Warning, "Skip file {0} : {1}", strFileName, ex.Message)
            Continue For
         End Try

         '----- insert the data into the dB -----
         If InsertRecord(byteData) = False Then
            '----- in BATCH mode, set to ErrorDB and retry after a delay -----
            If GGlobal.bBatchMode = True Then
               ' Returning True keeps the application alive. The closed connection makes the tick
               ' skip the ControlImport pass, and a later tick reopens the database.
               GGlobal.SetAppState(GDeclaration.eState.EStateErrorDB)
               CloseDB()
               Return True
            End If
            Return False
         End If

         '----- if insert was successful, export or erase the photo -----
         If bExport = True Then
            ' Files are removed from the source folder only after a successful insert, so a failed
            ' photo is retried on the next pass.
            bExportPhoto = GGlobal.ExportPhoto(strFileName)
            If bExportPhoto = False Then
               Return False
            End If
         Else
            If GGlobal.KillFile(strFileName) = False Then
               Return False
            End If
         End If
      Next

      Return True
   End Function


   Private Function InsertRecord(byteData() As Byte) As Boolean
      Dim strQuery As String
      Dim strMsg As String
      Dim bContinue As Boolean
      ' Import timestamp, written into andt.
      Dim dateNow As New GBDate(Now)

      ' The same key columns select the old row in TestRecord and the new row's blob in
      ' UpdateBlob.
      Dim strWhere As String = _
        "WHERE chid=" & _chipID & _
        " AND rsnr" & _SerialNumber.VBtoSQLEgal & _
        " AND gsnr=" & _gsnr & _
        " AND kanr=" & _kanr & _
        " AND esnr=" & _NumControl & _
        " AND bect=" & TSK.UAFbect & _
        " AND adnr=" & TSK.UAFadnr & _
        " AND grnr=" & _grnr

      '----- test if the record already exist then delete it -----
      TestRecord(strWhere)

      '----- start transaction -----
      MDB.BeginTransaction()

      ' The row is inserted with an empty bmps value, and the image bytes are written into it
      ' afterwards by UpdateBlob, inside the same transaction.
      strQuery = "INSERT INTO UAF(chid,rsnr,gsnr,kanr,esnr,vfdt,andt,bect,adnr,grnr,btyp,psnr,bmps"
      ' The dcid column is written only when the configuration allows it; its value joins the chip
      ' ID and the serial number, so chip 12 and serial "ABC" give "12-ABC".
      If GSDControl.GCConfig.WithoutDCID = False Then
         strQuery &= ",dcid"
      End If

      strQuery &= ") VALUES (" &
         _chipID & "," &
         _SerialNumber.VBtoSQL & "," &
         _gsnr & "," &
         _kanr & "," &
         _NumControl & "," &
         _EndValidityDate.DateVBtoSQL(MDB.BaseType) & "," &
         dateNow.DateTimeVBtoSQL(MDB.BaseType) & "," &
         TSK.UAFbect & "," &
         TSK.UAFadnr & "," &
         _grnr & "," &
         TSK.UAFbtyp & "," &
         GBString.VBtoSQL(_psnr) & "," &
         (New GBString("")).VBtoSQL

      If GSDControl.GCConfig.WithoutDCID = False Then
         strQuery &= "," & GBString.VBtoSQL(_chipID & "-" & _SerialNumber.Value)
      End If
      strQuery &= ")"
      bContinue = MDB.ExecuteQuery(strQuery)

      If bContinue Then
         bContinue = MDB.UpdateBlob("UAF", "bmps", strWhere, byteData)
      End If

      ' The outcome of both statements is passed to EndTransaction, so the row and its blob are
      ' handled together.
      MDB.EndTransaction(bContinue)

      If bContinue = False Then
         strMsg = GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUISD350, ELabel.EErrInsertPhoto)
         strMsg &= " (InsertRecord)"
         strMsg &= ControlChars.CrLf & GBasicGBGlobal_definst.GB.Error.System

         ' The gDESetFound error is treated as success with no message box, so the photo goes on
         ' to export or deletion.
         If (GBasicGBGlobal_definst.GB.Error.ErrNumber = ErrEnumeration.gDESetFound) Then
            bContinue = True
         Else
            GGlobal.DisplayMsgBoxAndLog(strMsg, MsgBoxStyle.OkOnly, "")
         End If
      End If

      Return bContinue
   End Function


   Private Function TestRecord(whereClause As String) As Boolean
      Dim strQuery As String
      Dim rs As GMDBResultSet = Nothing
      Dim bResult As Boolean
      Dim lCount As Integer

      ' Run before the insert so that importing the same photo again replaces the existing row.
      strQuery = "SELECT * FROM UAF " & whereClause
      bResult = MDB.ExecuteQueryWithResult(strQuery, rs, lCount)
      If bResult = False Then
         GGlobal.LogGError("Error TestRecord")
         Return False
      End If

      '----- if the record does not exist then return -----
      If lCount = 0 Then
         ' No match: nothing to delete.
         Return True
      End If

      '----- this should never happen -----
      If lCount <> 1 Then
         ' More than one matching row: nothing is deleted.
         Return False
      End If

      If rs IsNot Nothing Then
         rs.Close()
      End If

      ' The delete runs in its own transaction, committed before InsertRecord starts its own.
      MDB.BeginTransaction()
      strQuery = "DELETE FROM UAF " & whereClause

      If MDB.ExecuteQuery(strQuery) = False Then
         MDB.EndTransaction(False)
         GGlobal.LogGError("Error Delete in TestRecord")
         Return False
      End If

      MDB.EndTransaction(True)

      Return True
   End Function


   '*******************************************************************************
   '* Procedure:
   '*    DecodeName
   '* Purpose:
   '*    Decode the name of the picture in order to fit variables
   '* Inputs:
   '*	   ByVal strFile As String 
   '* Outputs:
   '*	   None
   '* Globals Used:
   '*    GGlobal.TSK
   '* Logic:
   '*    # Search l'emplacement des caracteres
   '*    # Decode name
   '*    Return True
   '*******************************************************************************
   Private Function DecodeName(FileName As String) As Boolean
      Dim strName As String
      Dim lPos As Integer  ' Emplacement du _
      Dim gsnr As Integer
      Dim kanr As Integer

      ' The loop strips folder parts one backslash at a time; once InStr returns 0, Mid from
      ' position 1 leaves the bare file name.
      strName = FileName
      Do
         lPos = InStr(strName, "\")
         strName = Mid(strName, lPos + 1)
      Loop While lPos
      On Error GoTo ERR_DecodeName

      ' The first two underscore-separated fields are skipped. For
      ' "a_b_7_15_12-ABC_42_YYYYMMDD.jpg" the steps below give gsnr 7, kanr 15, chip ID 12, serial
      ' "ABC" and control number 42.
      lPos = InStr(strName, "_")
      lPos = InStr(lPos + 1, strName, "_")
      strName = Mid(strName, lPos + 1)
      lPos = InStr(strName, "_")

      ' A missing separator makes lPos 0, and Left with length -1 raises an error that lands in
      ' ERR_DecodeName. A gsnr above the Short range fails the same way.
      gsnr = CShort(Left(strName, lPos - 1))
      strName = Mid(strName, lPos + 1)
      lPos = InStr(strName, "_")
      kanr = CInt(Left(strName, lPos - 1))
      strName = Mid(strName, lPos + 1)
      lPos = InStr(strName, "-")
      _chipID = CShort(Left(strName, lPos - 1))
      strName = Mid(strName, lPos + 1)
      lPos = InStr(strName, "_")
      _SerialNumber.Value = Left(strName, lPos - 1)
      strName = Mid(strName, lPos + 1)
      lPos = InStr(strName, "_")
      _NumControl = CInt(Left(strName, lPos - 1))
      strName = Mid(strName, lPos + 1)
      ' The eight characters after the last underscore are read as year, month and day; the stored
      ' end of validity is the following day.
      _EndValidityDate.Value = DateSerial(CInt(Left(strName, 4)), CInt(Mid(strName, 5, 2)), CInt(Mid(strName, 7, 2)))
      _EndValidityDate.Value = DateAdd(DateInterval.Day, 1.0, _EndValidityDate.Value)

      ' Photos from the OCC region take kanr, gsnr and grnr from the mapping. The file's cash-desk
      ' number is used as the wsid key.
      If GGlobal.UseOcc AndAlso gsnr = GGlobal.OccRegionId Then

         Dim occMapping As OccMapping = Nothing
         If dictOccMappping.TryGetValue(kanr, occMapping) = False Then
            _Trace.Print(TraceLevel.Warning, "Cannot load photo <{0}> because OCC mapping is missing for Cash desk {1}", FileName, kanr)
            ' Returning False sends the file to the skip folder.
            Return False
         End If

         _kanr = occMapping.kanr
         _gsnr = occMapping.gsnr
         _grnr = occMapping.grnr

         ' The OCC psnr keeps the numbers from the file name without the chip ID: gsnr 7, kanr 15
         ' and control 42 give "7-15-42".
         _psnr = gsnr & "-" & kanr & "-" & _NumControl
      Else

         _kanr = kanr
         _gsnr = gsnr
         _grnr = GGlobal.TSK.UAFgrnr
         ' Here psnr starts with the chip ID, for example "12-7-15-42".
         _psnr = _chipID & "-" & gsnr & "-" & kanr & "-" & _NumControl

      End If

      Return True

ERR_DecodeName:
      ' Any conversion or Left/Mid error while parsing lands here; the file name is traced with
      ' the localized message.
      _Trace.Print(TraceLevel.Warning, GGlobal.MMessage.FindMessage(GDeclaration.EUITSKPHDomain.EUISD350, ELabel.EErrDecodeName) & " <" & FileName & ">")
      Return False
   End Function

   '*******************************************************************************
   '* Procedure:
   '*    SkipPhoto
   '* Purpose:
   '*    Skip a photo thanks to a copy in the folder SkipPhoto
   '* Inputs:
   '*	ByVal path As String 
   '* Outputs:
   '*	None
   '* Globals Used:
   '*    GGlobal.GSharedPath 
   '* Logic:
   '*    # Move file
   '*    If MoveFile Then Return True
   '*******************************************************************************

   Public Function SkipPhoto(path As String) As Boolean
      Dim FileName As String
      Dim FilePath As String
      Dim SkipPath As String

      ' Only the file name is kept; the file moves into Photo\ControlSkip under the shared path,
      ' and the result of the move is returned.
      GBasicGBGlobal_definst.GB.AnalyzePath(path, FilePath, FileName)
      SkipPath = GGlobal.GSharedPath & "\Photo\ControlSkip\" & FileName

      '----- move the file -----
      Return GGlobal.MoveFile(path, SkipPath)

   End Function

End Class

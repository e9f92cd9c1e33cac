' Maps Import rows to GImport objects and keeps the tables linked to them, BatchImport, TaskImp
' and the line link, consistent. Lookups by line or by batch use the same cursor pattern as the
' ColImp mapper: a FindFirst method opens the shared result field and fills the first row, and the
' matching FindNext moves it forward until EOF closes it. Find reads a single import through a
' local result set, so it can run during such a walk. IsDeleteValid is meant to run before Delete;
' it lists the batches using the import and asks the user to confirm. Delete then removes
' dependent rows before the Import row, all inside one transaction when GCommit is True.
Imports GBasic.GDeclaration

Friend Class GMImport

    ''' <summary>
    ''' Shared cursor for FindFirstImportUsingLine and FindFirstImportFromBatch with their FindNext
    ''' partners; only one of these walks can be open at a time.
    ''' </summary>
    Private result As GMDBResultSet

    ''' <summary>
    ''' Opens a cursor over the line's imports ordered by code and fills Import from the first row;
    ''' with no rows the result is closed and False is returned.
    ''' </summary>
    Public Function FindFirstImportUsingLine(ByVal Line As GLine, ByRef Import As GImport) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        Dim lNumrows As Integer
        bOK = True
        sSQL = "SELECT " & GetFieldList()
        sSQL = sSQL & " FROM Import as I"
        sSQL = sSQL & " WHERE I.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND I.Line_Code" & Line.Code.VBtoSQLEgal
        sSQL = sSQL & " ORDER BY I.Code"

        bOK = MDB.ExecuteQueryWithResult(sSQL, result, lNumrows)
        If bOK Then
            If lNumrows Then
                InitWithResult(result, Import)
            Else
                result.Close()
                bOK = False
            End If
        End If
        FindFirstImportUsingLine = bOK
    End Function

    Public Function FindNextImportUsingLine(ByRef Import As GImport) As Boolean
        FindNextImportUsingLine = FindNextImportInResult(Import)
    End Function

    ''' <summary>
    ''' Deletes the BatchImport rows that tie batches to this import; the batch rows themselves
    ''' stay. It is private and called with GCommit False from Delete.
    ''' </summary>
    Private Function UnlinkAllBatchFromImport(Import As GImport, GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "DELETE FROM BatchImport WHERE CompanyCode" & Import.CompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND Import_Code" & Import.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then MDB.EndTransaction(bOK)
        UnlinkAllBatchFromImport = bOK
    End Function

    ''' <summary>
    ''' Clears Line_Code on every Import row of the line, keeping the imports themselves.
    ''' </summary>
    Public Function UnlinkAllFromLine(Line As GLine, GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "UPDATE Import SET Line_Code=NULL"
            sSQL = sSQL & " WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND Line_Code" & Line.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then MDB.EndTransaction(bOK)
        UnlinkAllFromLine = bOK
    End Function

    ''' <summary>
    ''' Rewrites every editable field of the import; Code and CompanyCode only pick the row and
    ''' cannot be changed here.
    ''' </summary>
    Public Function Update(ByVal Import As GImport, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "UPDATE Import SET Label=" & Import.Label.VBtoSQL
            sSQL = sSQL & ", Line_Code=" & Import.Line_Code.VBtoSQL
            sSQL = sSQL & ", FilePath=" & Import.FilePath.VBtoSQL
            ' FilePathType, the line numbers and DataOperation are numeric and are appended as
            ' they are, without VBtoSQL.
            sSQL = sSQL & ", FilePathType=" & Import.FilePathType
            sSQL = sSQL & ", FirstLineNumber=" & Import.FirstLineNumber
            sSQL = sSQL & ", LastLineNumber=" & Import.lastLineNumber
            sSQL = sSQL & ", DataOperation=" & Import.DataOperation
            sSQL = sSQL & ", StartSectionTag=" & Import.StartSectionTag.VBtoSQL
            sSQL = sSQL & ", EndSectionTag=" & Import.EndSectionTag.VBtoSQL
            sSQL = sSQL & ", Comment=" & Import.Comment.VBtoSQL
            sSQL = sSQL & " WHERE Code" & Import.Code.VBtoSQLEgal
            sSQL = sSQL & " AND CompanyCode" & Import.CompanyCode.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then MDB.EndTransaction(bOK)

        Update = bOK
    End Function

    ''' <summary>
    ''' Column list and VALUES list are matched by position, so both must keep the same order.
    ''' </summary>
    Public Function AddNew(ByVal Import As GImport, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "INSERT INTO Import (CompanyCode,Code,Label,Line_Code"
            sSQL = sSQL & ",FilePath,FilePathType,FirstLineNumber,lastLineNumber,DataOperation"
            sSQL = sSQL & ",StartSectionTag,EndSectionTag,Comment)"
            sSQL = sSQL & "VALUES(" & Import.CompanyCode.VBtoSQL
            sSQL = sSQL & "," & Import.Code.VBtoSQL
            sSQL = sSQL & "," & Import.Label.VBtoSQL
            sSQL = sSQL & "," & Import.Line_Code.VBtoSQL
            sSQL = sSQL & "," & Import.FilePath.VBtoSQL
            sSQL = sSQL & "," & Import.FilePathType
            sSQL = sSQL & "," & Import.FirstLineNumber
            sSQL = sSQL & "," & Import.lastLineNumber
            sSQL = sSQL & "," & Import.DataOperation
            sSQL = sSQL & "," & Import.StartSectionTag.VBtoSQL
            sSQL = sSQL & "," & Import.EndSectionTag.VBtoSQL
            sSQL = sSQL & "," & Import.Comment.VBtoSQL
            sSQL = sSQL & ")"
            bOK = MDB.ExecuteQuery(sSQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)
        AddNew = bOK
    End Function
    ''' <summary>
    ''' Returns True when no batch uses the import. Otherwise it shows each using batch in a
    ''' delete-list dialog and returns True only if the user confirms with OK.
    ''' </summary>
    Public Function IsDeleteValid(ByVal Import As GImport) As Boolean
        Dim lCol As Collection
        Dim Msg As GUI.GDeleteList
        Dim Batch As GBatch
        Dim bFound As Boolean
        Dim bOK As Boolean
        lCol = New Collection
        Msg = New GUI.GDeleteList
        Batch = New GBatch
        bOK = True
        'Check if some batch use Import
        bFound = GGlobal.MBatch.FindFirstBatchUsingImport(Import, Batch)
        Do While bFound
            ' Each entry reads as the batch object name, then its code and label.
            lCol.Add(GGlobal.MMsg.GetSingleObjectName(EObjectName.EONBatch, True) & " " & Batch.Code.Value & " " & Batch.Label.Value)
            bFound = GGlobal.MBatch.FindNextBatchUsingImport(Batch)
        Loop

        If lCol.Count > 0 Then
            Msg.EnableDelete = True
            Msg.ObjectCode = Import.Code.Value
            bOK = (UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(Msg, lCol) = System.Windows.Forms.DialogResult.OK)
        End If

        IsDeleteValid = bOK
    End Function

    ''' <summary>
    ''' Removes the BatchImport links, then the TaskImp rows, then the Import row, so no link or
    ''' task is left pointing at a deleted import. The helpers get GCommit False so all three steps
    ''' share this method's transaction, and a failure at any step skips the later ones.
    ''' </summary>
    Public Function Delete(Import As GImport, GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then bOK = UnlinkAllBatchFromImport(Import, False)
        If bOK Then bOK = MTaskImp.DeleteAllTaskImpFromImport(Import, False)
        If bOK Then
            sSQL = "DELETE FROM Import WHERE Code" & Import.Code.VBtoSQLEgal
            sSQL = sSQL & " AND CompanyCode" & Import.CompanyCode.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        Delete = bOK
    End Function

    ''' <summary>
    ''' Column list for every Import SELECT; the names must match those read in InitWithResult.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim sSQL As String

        sSQL = "I.CompanyCode, I.Code, I.Label, I.Line_Code"
        sSQL = sSQL & ", I.FilePath, I.FilePathType, I.FirstLineNumber, I.LastLineNumber, StartSectionTag, EndSectionTag"
        sSQL = sSQL & ", I.DataOperation, I.Comment"
        GetFieldList = sSQL

    End Function

    ''' <summary>
    ''' Reads a single import by company and code through a local result set. It closes that set
    ''' whether or not a row was found and returns False when none matches.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Import As GImport) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        Dim lNumrows As Integer
        Dim result As GMDBResultSet
        result = Nothing
        sSQL = "SELECT " & GetFieldList()
        sSQL = sSQL & " FROM Import as I"
        sSQL = sSQL & " WHERE Code" & Code.VBtoSQLEgal
        sSQL = sSQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal

        bOK = MDB.ExecuteQueryWithResult(sSQL, result, lNumrows)
        If bOK Then
            If lNumrows Then
                InitWithResult(result, Import)
            Else
                bOK = False
            End If
            result.Close()
        End If
        Find = bOK
    End Function

    ''' <summary>
    ''' Moves the shared cursor forward and fills Import from the new row; at EOF it closes the
    ''' result and returns False, ending the caller's loop.
    ''' </summary>
    Private Function FindNextImportInResult(ByRef Import As GImport) As Boolean
        Dim bOK As Boolean
        bOK = True
        result.MoveNext()
        If result.EOF Then
            result.Close()
            bOK = False
        End If
        If bOK Then
            InitWithResult(result, Import)
        End If
        FindNextImportInResult = bOK
    End Function


    ''' <summary>
    ''' Walks the imports attached to a batch, joining BatchImport to Import on company and code and
    ''' ordering by NumOrder.
    ''' </summary>
    Public Function FindFirstImportFromBatch(ByVal Batch As GBatch, ByRef Import As GImport) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        Dim lNumrows As Integer

        bOK = True
        sSQL = "SELECT " & GetFieldList()
        sSQL = sSQL & " FROM BatchImport as BI, Import as I"
        sSQL = sSQL & " WHERE BI.CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND BI.Batch_Code" & Batch.Code.VBtoSQLEgal
        sSQL = sSQL & " AND BI.CompanyCode=I.CompanyCode"
        sSQL = sSQL & " AND BI.Import_Code=I.Code"
        sSQL = sSQL & " ORDER BY NumOrder"

        bOK = MDB.ExecuteQueryWithResult(sSQL, result, lNumrows)
        If bOK Then
            If lNumrows Then
                InitWithResult(result, Import)
            Else
                result.Close()
                bOK = False
            End If
        End If

        FindFirstImportFromBatch = bOK
    End Function

    Public Function FindNextImportFromBatch(ByRef Import As GImport) As Boolean
        FindNextImportFromBatch = FindNextImportInResult(Import)
    End Function


    ''' <summary>
    ''' Closes a line or batch walk that the caller stops before FindNext returns False.
    ''' </summary>
    Public Sub CloseResult()
        result.Close()
    End Sub
    ''' <summary>
    ''' Copies one row into Import by column name; the numeric fields are assigned straight from the
    ''' column value and the text fields go through SQLToVB.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef Import As GImport)
        Import.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Import.Code.SQLToVB(result.rdoColumns("Code").Value)
        Import.Label.SQLToVB(result.rdoColumns("Label").Value)
        Import.Line_Code.SQLToVB(result.rdoColumns("Line_Code").Value)
        Import.FilePath.SQLToVB(result.rdoColumns("FilePath").Value)
        Import.FirstLineNumber = result.rdoColumns("FirstLineNumber").Value
        Import.lastLineNumber = result.rdoColumns("LastLineNumber").Value
        Import.DataOperation = result.rdoColumns("DataOperation").Value
        Import.Comment.SQLToVB(result.rdoColumns("Comment").Value)
        Import.StartSectionTag.SQLToVB(result.rdoColumns("StartSectionTag").Value)
        Import.EndSectionTag.SQLToVB(result.rdoColumns("EndSectionTag").Value)
        Import.FilePathType = result.rdoColumns("FilePathType").Value
    End Sub

End Class

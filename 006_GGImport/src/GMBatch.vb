' Stores and reads batch records in the Batch table and their ordered links to imports in
' BatchImport, by building SQL text and running it through GGlobal.MDB. Each write method takes
' GCommit: when True it opens its own transaction and hands the outcome to EndTransaction, and
' when False it runs inside the caller's transaction, which is how Delete chains the link removal
' and the row removal. Lookups fill a GBatch through InitWithResult from the columns named by
' GetFieldList. FindFirstBatchUsingImport and FindNextBatchUsingImport walk one result set kept in
' a field, so they must be called in that order, and the set is closed at its end or through
' CloseResult. Two helpers convert between a 14-digit timestamp text and a readable form, and
' ClearHistory deletes a batch's subfolders under its archive path.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class GMBatch
	
    ''' <summary>
    ''' Result set shared by FindFirstBatchUsingImport, FindNextBatchInResult and CloseResult; Find
    ''' declares its own local set, so a lookup never disturbs a walk in progress.
    ''' </summary>
    Private result As GBasic.GMDBResultSet

    ''' <summary>
    ''' Error numbers reported under the GMBatch domain; Find raises EBatchNotFound.
    ''' </summary>
    Private Enum EGMBatch
        EBatchNotFound
    End Enum

    Private Function GetFieldList() As String

        ' The columns carry the B alias because FindFirstBatchUsingImport joins BatchImport, which
        ' also has a CompanyCode column; InitWithResult still reads them back by their plain
        ' names.
        GetFieldList = "B.CompanyCode,B.Code,B.Label,B.ArchivePath,B.ArchiveContent" & ",B.Simulation,B.Atomicity,B.AllowAutomatic,B.Comment,B.CultureName"

    End Function

    Public Function AddNew(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim Query As String

        b = True

        ' With GCommit False the insert joins whatever transaction the caller holds; with True, a
        ' failed BeginTransaction skips the insert and False is returned.
        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            Query = "INSERT INTO Batch (CompanyCode,Code,Label,ArchivePath,ArchiveContent"
            Query = Query & ",Simulation,Atomicity,AllowAutomatic,Comment,CultureName)"
            Query = Query & " VALUES(" & Batch.CompanyCode.VBtoSQL
            Query = Query & "," & Batch.Code.VBtoSQL
            Query = Query & "," & Batch.Label.VBtoSQL
            Query = Query & "," & Batch.ArchivePath.VBtoSQL
            ' ArchiveContent and Atomicity go in as bare numbers, while Simulation and
            ' AllowAutomatic are converted with the database type so their SQL form can follow the
            ' engine in use.
            Query = Query & "," & CStr(Batch.ArchiveContent)
            Query = Query & "," & Batch.Simulation.VBtoSQL(GGlobal.MDB.BaseType)
            Query = Query & "," & CStr(Batch.Atomicity)
            Query = Query & "," & Batch.AllowAutomatic.VBtoSQL(GGlobal.MDB.BaseType)
            Query = Query & "," & Batch.Comment.VBtoSQL
            Query = Query & "," & Batch.CultureName.VBtoSQL
            Query = Query & ")"
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            ' EndTransaction is given the outcome, so the transaction opened above is settled by
            ' whether the insert ran.
            GGlobal.MDB.EndTransaction(b)
        End If

        AddNew = b

    End Function

    Public Function Delete(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim Query As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Links in BatchImport are removed first, in the same transaction because GCommit is
            ' False, so no link row is left naming a batch that is gone; if unlinking fails the
            ' Batch row is kept.
            b = UnlinkAllImportFromBatch(Batch, False)
        End If


        If b Then
            ' The row is matched on the pair Code and CompanyCode, the same key every method here
            ' uses.
            Query = "DELETE FROM Batch WHERE Code" & Batch.Code.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        Delete = b

    End Function

    Public Function LinkImportToBatch(ByVal Batch As GBatch, ByVal Import_Code As GBasic.GBString, ByVal NumOrder As Short, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim Query As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Adds one link row under the batch's company; NumOrder is written as a plain number.
            Query = "INSERT INTO BatchImport (CompanyCode,Batch_Code,Import_Code,NumOrder)"
            Query = Query & "VALUES (" & Batch.CompanyCode.VBtoSQL
            Query = Query & "," & Batch.Code.VBtoSQL
            Query = Query & "," & Import_Code.VBtoSQL
            Query = Query & "," & CStr(NumOrder)
            Query = Query & ")"
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        LinkImportToBatch = b

    End Function

    Public Function UnlinkAllImportFromBatch(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim Query As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Removes all import links of the batch in one statement; the import records
            ' themselves are not touched.
            Query = "DELETE FROM BatchImport WHERE CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
            Query = Query & " AND Batch_Code" & Batch.Code.VBtoSQLEgal
            b = GGlobal.MDB.ExecuteQuery(Query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        UnlinkAllImportFromBatch = b

    End Function

    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Batch As GBatch) As Boolean

        Dim b As Boolean
        Dim Query As String
        Dim result As GBasic.GMDBResultSet
        Dim nRow As Integer

        ' Cleared first so the Close below is skipped when the query produced no set.
        result = Nothing

        Query = "SELECT " & GetFieldList
        Query = Query & " FROM Batch as B"
        Query = Query & " WHERE B.Code" & Code.VBtoSQLEgal
        Query = Query & " AND B.CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Success needs the query to run and to return exactly one row; zero rows and several rows
        ' both count as not found.
        b = GGlobal.MDB.ExecuteQueryWithResult(Query, result, nRow) And (nRow = 1)

        If b Then
            InitWithResult(result, Batch)
        Else
            ' The failure is recorded with the EBatchNotFound number and the requested code at
            ' level NoError, and Batch is left as it was.
            GGlobal.GGIMPI.Error.Init(GGlobal.MMessage, EGGIMPDomain.EGGIMPDGMBatch, EGMBatch.EBatchNotFound, GBasic.GDeclaration.EErrorLevel.NoError, "GMBatch", "Find", Code.Value)
        End If
        ' The set is closed whether or not a batch was found, since only this method reads it.
        If Not result Is Nothing Then result.Close()

        Find = b

    End Function

    Public Function FindFirstBatchUsingImport(ByVal Import As GImport, ByRef Batch As GBatch) As Boolean

        Dim b As Boolean
        Dim Query As String
        Dim nRow As Integer

        ' Ouvre un jeu d'enregistrement vers les champs de la table "Batch"
        '---------------------------------------------------------------------
        b = True

        Query = "SELECT " & GetFieldList
        ' Joins each link of the import to its batch on code and company; ordering by B.Code makes
        ' the first batch returned the one with the lowest code.
        Query = Query & " FROM Batch as B, BatchImport as BI"
        Query = Query & " WHERE BI.CompanyCode" & Import.CompanyCode.VBtoSQLEgal
        Query = Query & " AND BI.Import_Code" & Import.Code.VBtoSQLEgal
        Query = Query & " AND BI.Batch_Code=B.Code"
        Query = Query & " AND BI.CompanyCode=B.CompanyCode"
        Query = Query & " ORDER BY B.Code"

        ' The set is kept in the field so FindNextBatchUsingImport can continue from the first
        ' row.
        b = GGlobal.MDB.ExecuteQueryWithResult(Query, result, nRow)

        If b Then
            If nRow <> 0 Then
                InitWithResult(result, Batch)
            Else
                ' With no linked batch the set is closed at once and False is returned, so the
                ' caller must not go on to FindNextBatchUsingImport.
                result.Close()
                b = False
            End If
        End If

        FindFirstBatchUsingImport = b

    End Function

    Public Function FindNextBatchUsingImport(ByRef Batch As GBatch) As Boolean

        FindNextBatchUsingImport = FindNextBatchInResult(Batch)

    End Function

    Private Function FindNextBatchInResult(ByRef Batch As GBatch) As Boolean

        Dim b As Boolean

        b = True

        ' Moves past the row already handed out; reaching the end closes the shared set and
        ' returns False, which ends the caller's loop.
        result.MoveNext()

        If result.EOF Then
            result.Close()
            b = False
        End If

        If b Then
            InitWithResult(result, Batch)
        End If

        FindNextBatchInResult = b

    End Function

    Public Function Update(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean

        Dim b As Boolean
        Dim UpdateQuery As String

        b = True

        If GCommit Then
            b = GGlobal.MDB.BeginTransaction()
        End If

        If b Then
            ' Code and CompanyCode serve only as the key and are never changed here; every other
            ' column is overwritten with the values held in Batch.
            UpdateQuery = "UPDATE Batch SET Label=" & Batch.Label.VBtoSQL
            UpdateQuery = UpdateQuery & ",ArchivePath=" & Batch.ArchivePath.VBtoSQL
            UpdateQuery = UpdateQuery & ",ArchiveContent=" & CStr(Batch.ArchiveContent)
            UpdateQuery = UpdateQuery & ",Atomicity=" & CStr(Batch.Atomicity)
            UpdateQuery = UpdateQuery & ",Simulation=" & Batch.Simulation.VBtoSQL(GGlobal.MDB.BaseType)
            UpdateQuery = UpdateQuery & ",AllowAutomatic=" & Batch.AllowAutomatic.VBtoSQL(GGlobal.MDB.BaseType)
            UpdateQuery = UpdateQuery & ",Comment=" & Batch.Comment.VBtoSQL
            UpdateQuery = UpdateQuery & ",CultureName=" & Batch.CultureName.VBtoSQL
            UpdateQuery = UpdateQuery & " WHERE Code" & Batch.Code.VBtoSQLEgal
            UpdateQuery = UpdateQuery & " AND CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
            b = GGlobal.MDB.ExecuteQuery(UpdateQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(b)
        End If

        Update = b

    End Function

    Public Sub CloseResult()
        ' Lets a caller that stops walking batches early close the shared set; once a walk has run
        ' to its end the set is already closed.
        result.Close()
    End Sub

    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Batch As GBatch)

        ' Columns are read by name, so the SELECT must return these names; ArchiveContent and
        ' Atomicity are assigned straight from the column value, the others go through each
        ' property's SQLToVB.
        Batch.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Batch.Code.SQLToVB(result.rdoColumns("Code").Value)
        Batch.Label.SQLToVB(result.rdoColumns("Label").Value)
        Batch.ArchivePath.SQLToVB(result.rdoColumns("ArchivePath").Value)
        Batch.ArchiveContent = result.rdoColumns("ArchiveContent").Value
        Batch.Atomicity = result.rdoColumns("Atomicity").Value
        Batch.Simulation.SQLToVB(result.rdoColumns("Simulation").Value, GGlobal.MDB.BaseType)
        Batch.AllowAutomatic.SQLToVB(result.rdoColumns("AllowAutomatic").Value, GGlobal.MDB.BaseType)
        Batch.Comment.SQLToVB(result.rdoColumns("Comment").Value)
        Batch.CultureName.SQLToVB(result.rdoColumns("CultureName").Value)

    End Sub

    Public Function DirToDate(ByVal s As String, ByVal Separator As String) As String

        ' Expects a 14-character stamp laid out as year, month, day, hour, minute, second, and
        ' returns day/month/year, then Separator, then hours:minutes:seconds; the seconds come
        ' from the last two characters, so a longer input changes only that part.
        DirToDate = VB.Mid(s, 7, 2) & "/" & VB.Mid(s, 5, 2) & "/" & VB.Left(s, 4) & Separator & VB.Mid(s, 9, 2) & ":" & VB.Mid(s, 11, 2) & ":" & VB.Right(s, 2)

    End Function

    Public Function DateToDir(ByVal s As String) As String

        ' Produces the 14-digit layout that DirToDate reads; in this format the mm after hh stands
        ' for minutes.
        DateToDir = VB6.Format(s, "yyyymmddhhmmss")

    End Function

    Public Sub ClearHistory(ByVal Batch As GBatch)

        Dim Directory As GBasic.GDirectory
        Dim b As Boolean
        Dim Dir As String

        Dir = ""
        Directory = New GBasic.GDirectory

        Directory.Root = Batch.ArchivePath.Value

        ' Walks the direct subfolders of the archive path by name only; each one whose name starts
        ' with the batch code and a hyphen is deleted with everything below it.
        b = Directory.FindFirstSubDirectoryWithoutPath(Dir)
        Do While b
            ' Only the folder name is upper-cased, so a match needs the stored code itself in
            ' upper case; for code AB the first three characters must read AB-, which matches
            ' AB-01 but not ABC-01.
            If UCase(VB.Mid(Dir, 1, VB.Len(Batch.Code.Value) + 1)) = Batch.Code.Value & "-" Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.DeleteAllDirectory(Batch.ArchivePath.Value & "\" & Dir)
            End If
            b = Directory.FindNextSubDirectoryWithoutPath(Dir)
        Loop

    End Sub

End Class

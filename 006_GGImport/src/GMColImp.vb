' Reads and writes ColImp rows for a line, translation or builder, building each SQL statement as
' text and running it through MDB. Lookups that return several rows work as a cursor: a FindFirst
' method runs its query into the shared result field and fills the caller's GColImp from the first
' row, then the matching FindNext method moves that same result set forward one row per call. The
' cursor lives in one field, so only one such walk can run at a time per instance, and a walk
' stopped early must be ended with CloseResult. Write methods take GCommit: when True they open
' and end their own transaction, and when False they run inside the caller's transaction.
Imports GBasic.GDeclaration

Friend Class GMColImp
    ''' <summary>
    ''' Open result set shared by the FindFirst and FindNext methods; it is opened by a FindFirst
    ''' call and closed by the last FindNext, by a FindFirst that finds no rows, or by CloseResult.
    ''' </summary>
    Private result As GMDBResultSet

    Private Enum EGMColExp
        EFormatNotValid = 0
        ETextTruncated
        ENumberTruncated
        EDateTruncated
        EExpandTsInvalid
        EExpandAccsInvalid
        EDataTruncated
        EExpandTTypesInvalid
        EEmptyZoneNotAllowed
    End Enum

    ''' <summary>
    ''' Moves the shared cursor forward and fills ColImp from the new row. With three matching rows,
    ''' FindFirst fills row 1, two calls here fill rows 2 and 3, and the third call reaches EOF,
    ''' closes the result and returns False, so a loop that runs until False needs no CloseResult.
    ''' </summary>
    Private Function FindNextColImpInResult(ByRef ColImp As GColImp) As Boolean
        Dim bOK As Boolean
        bOK = True
        result.MoveNext()
        If result.EOF Then
            result.Close()
            bOK = False
        End If
        If bOK Then
            InitWithResult(result, ColImp)
        End If
        FindNextColImpInResult = bOK
    End Function

    ''' <summary>
    ''' Column list shared by every SELECT in this class; each column named here must match a name
    ''' read back in InitWithResult, and all carry the CI alias, so queries must alias ColImp as CI.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim sSQL As String
        sSQL = "CI.CompanyCode, CI.Line_Code, CI.RefInfo_Code, CI.Length"
        sSQL = sSQL & ", CI.DefaultValue, CI.Translation_Code, CI.Builder_Code"
        sSQL = sSQL & ", CI.Visible, CI.Asked, CI.Reported, CI.Comment, CI.NumOrder"
        GetFieldList = sSQL
    End Function

    ''' <summary>
    ''' Ends a cursor walk that the caller stops before FindNext returns False; the result is
    ''' already closed after any method here returns False for lack of rows.
    ''' </summary>
    Public Sub CloseResult()
        result.Close()
    End Sub

    ''' <summary>
    ''' Deletes every ColImp row of the line, matched on both company and line code.
    ''' </summary>
    Public Function DeleteAllColImpFromLine(Line As GLine, GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        ' With GCommit set, a failed BeginTransaction leaves bOK False, so the statement is
        ' skipped and the failure is returned.
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "DELETE FROM ColImp WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND Line_Code" & Line.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If
        ' The success flag goes to EndTransaction, so the transaction is closed according to
        ' whether the statement worked.
        If GCommit Then MDB.EndTransaction(bOK)
        DeleteAllColImpFromLine = bOK
    End Function

    ''' <summary>
    ''' Inserts one ColImp row; the column list and the VALUES list must stay in the same order,
    ''' since values are matched by position.
    ''' </summary>
    Public Function AddNew(ByVal ColImp As GColImp, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "INSERT INTO ColImp (CompanyCode,Line_Code,RefInfo_Code"
            sSQL = sSQL & ",Visible,Asked,Reported,Translation_Code,Builder_Code,DefaultValue"
            sSQL = sSQL & ",Length,Comment"
            sSQL = sSQL & ",NumOrder)"
            sSQL = sSQL & "VALUES (" & ColImp.CompanyCode.VBtoSQL
            sSQL = sSQL & "," & ColImp.Line_Code.VBtoSQL
            sSQL = sSQL & "," & ColImp.RefInfo_Code
            ' Boolean fields are converted with MDB.BaseType, the same argument InitWithResult
            ' uses to read them back.
            sSQL = sSQL & "," & ColImp.Visible.VBtoSQL(MDB.BaseType)
            sSQL = sSQL & "," & ColImp.Asked.VBtoSQL(MDB.BaseType)
            sSQL = sSQL & "," & ColImp.Reported.VBtoSQL(MDB.BaseType)
            sSQL = sSQL & "," & ColImp.Translation_Code.VBtoSQL
            sSQL = sSQL & "," & ColImp.Builder_Code.VBtoSQL
            sSQL = sSQL & "," & ColImp.DefaultValue.VBtoSQL
            sSQL = sSQL & "," & ColImp.Length
            sSQL = sSQL & "," & ColImp.Comment.VBtoSQL
            sSQL = sSQL & "," & ColImp.NumOrder
            sSQL = sSQL & ")"
            bOK = MDB.ExecuteQuery(sSQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)
        AddNew = bOK
    End Function

    ''' <summary>
    ''' Clears the translation link on every ColImp row of the company that points at this
    ''' translation; the rows themselves stay.
    ''' </summary>
    Public Function UnlinkAllColImpFromTranslation(Translation As GTranslation, GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "UPDATE ColImp SET Translation_Code=NULL"
            sSQL = sSQL & " WHERE CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then MDB.EndTransaction(bOK)

        UnlinkAllColImpFromTranslation = bOK
    End Function

    ''' <summary>
    ''' Clears the builder link on matching ColImp rows in the same way, keeping the rows.
    ''' </summary>
    Public Function UnlinkAllColImpFromBuilder(Builder As GBuilder, GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            sSQL = "UPDATE ColImp SET Builder_Code=NULL"
            sSQL = sSQL & " WHERE CompanyCode" & Builder.CompanyCode.VBtoSQLEgal
            sSQL = sSQL & " AND Builder_Code" & Builder.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then MDB.EndTransaction(bOK)

        UnlinkAllColImpFromBuilder = bOK
    End Function

    ''' <summary>
    ''' Starts a cursor walk over the builder's ColImp rows in NumOrder order; returns False both
    ''' when the query fails and when it finds no rows.
    ''' </summary>
    Public Function FindFirstColImpUsingBuilder(ByVal Builder As GBuilder, ByRef ColImp As GColImp) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        Dim lNumrows As Integer

        bOK = True
        sSQL = "SELECT " & GetFieldList()
        sSQL = sSQL & ", RI.DataType"
        sSQL = sSQL & " FROM ColImp as CI, RefInfo as RI"
        sSQL = sSQL & " WHERE CI.CompanyCode" & Builder.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND Builder_Code" & Builder.Code.VBtoSQLEgal
        ' Inner join with RefInfo, so a ColImp row whose RefInfo_Code has no RefInfo row is not
        ' returned.
        sSQL = sSQL & " AND CI.RefInfo_Code=RI.Code"
        sSQL = sSQL & " ORDER BY NumOrder"

        bOK = MDB.ExecuteQueryWithResult(sSQL, result, lNumrows)
        If bOK Then
            ' A non-zero row count converts to True; with zero rows the result is closed here, so
            ' FindNext must not be called after a False return.
            If lNumrows Then
                InitWithResult(result, ColImp)
            Else
                result.Close()
                bOK = False
            End If
        End If
        FindFirstColImpUsingBuilder = bOK
    End Function

    Public Function FindNextColImpUsingBuilder(ByRef ColImp As GColImp) As Boolean
        FindNextColImpUsingBuilder = FindNextColImpInResult(ColImp)
    End Function

    ''' <summary>
    ''' Same cursor walk as the builder version, selecting rows by translation code instead.
    ''' </summary>
    Public Function FindFirstColImpUsingTranslation(Translation As GTranslation, ByRef ColImp As GColImp) As Boolean
        Dim bOK As Boolean
        Dim sSQL As String
        Dim lNumrows As Integer

        bOK = True
        sSQL = "SELECT " & GetFieldList()
        sSQL = sSQL & ", RI.DataType"
        sSQL = sSQL & " FROM ColImp as CI, RefInfo as RI"
        sSQL = sSQL & " WHERE CI.CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
        sSQL = sSQL & " AND CI.RefInfo_Code=RI.Code"
        sSQL = sSQL & " ORDER BY NumOrder"

        bOK = MDB.ExecuteQueryWithResult(sSQL, result, lNumrows)
        If bOK Then
            If lNumrows Then
                InitWithResult(result, ColImp)
            Else
                result.Close()
                bOK = False
            End If
        End If
        FindFirstColImpUsingTranslation = bOK
    End Function

    Public Function FindNextColImpUsingTranslation(ByRef ColImp As GColImp) As Boolean
        FindNextColImpUsingTranslation = FindNextColImpInResult(ColImp)
    End Function


    ''' <summary>
    ''' Loads all ColImp rows of the line into a new Line.ColImpList, replacing any earlier list. A
    ''' local result set is used, so a cursor walk open in the shared field is not disturbed.
    ''' </summary>
    Public Function GetAllColImpFromLine(ByVal Line As GLine) As Boolean
        Dim sSQL As String
        Dim bOK As Boolean
        Dim ResultLocal As GMDBResultSet
        Dim ColImp As GColImp
        Dim RefInfo As GRefInfo

        ResultLocal = Nothing
        bOK = True
        sSQL = "SELECT " & GetFieldList()
        sSQL = sSQL & " FROM ColImp as CI"
        sSQL = sSQL & " WHERE CI.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND CI.Line_Code" & Line.Code.VBtoSQLEgal
        sSQL = sSQL & " ORDER BY NumOrder"

        ' This query gives no row count, so the loop checks EOF before reading; with no rows, the
        ' line gets an empty list and the method still returns True.
        bOK = MDB.ExecuteQueryWithResultNoNbr(sSQL, ResultLocal)
        If bOK Then
            Line.ColImpList = New GCollectionGColImp
            Do While Not ResultLocal.EOF
                'Create ColImp
                ColImp = New GColImp
                RefInfo = New GRefInfo
                ColImp.RefInfo = RefInfo
                InitWithResult(ResultLocal, ColImp)
                ' Each ColImp gets its own GRefInfo, loaded by code after InitWithResult has set
                ' RefInfo_Code.
                RefInfo.Find(ColImp.RefInfo_Code)
                Line.ColImpList.Add(ColImp)
                ResultLocal.MoveNext()
            Loop
            ResultLocal.Close()
        End If

        GetAllColImpFromLine = bOK
    End Function

    ''' <summary>
    ''' Copies one row into ColImp by column name; text and code fields go through SQLToVB, while
    ''' RefInfo_Code, Length and NumOrder are assigned straight from the column value.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef ColImp As GColImp)
        ColImp.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        ColImp.Line_Code.SQLToVB(result.rdoColumns("Line_Code").Value)
        ColImp.RefInfo_Code = result.rdoColumns("RefInfo_Code").Value

        ColImp.Translation_Code.SQLToVB(result.rdoColumns("Translation_Code").Value)
        ColImp.Builder_Code.SQLToVB(result.rdoColumns("Builder_Code").Value)
        ColImp.DefaultValue.SQLToVB(result.rdoColumns("DefaultValue").Value)
        ColImp.Visible.SQLToVB(result.rdoColumns("Visible").Value, MDB.BaseType)
        ColImp.Asked.SQLToVB(result.rdoColumns("Asked").Value, MDB.BaseType)
        ColImp.Reported.SQLToVB(result.rdoColumns("Reported").Value, MDB.BaseType)

        ColImp.Length = result.rdoColumns("Length").Value
        ColImp.Comment.SQLToVB(result.rdoColumns("Comment").Value)
        ColImp.NumOrder = result.rdoColumns("NumOrder").Value
    End Sub

End Class

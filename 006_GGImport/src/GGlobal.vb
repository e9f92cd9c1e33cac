''' <summary>
''' Holds the library's shared state: the GGGImport instance, configuration, main and work
''' databases, entity managers and report files. It also provides helpers that convert tab markers,
''' append lines to files, and adapt values between SQL and strings.
''' </summary>
Module GGlobal

    Public InitOK As Boolean
    Public MMessage As GBasic.GMMessage
    Public Config As GBasic.GConfig
    Public MDB As GBasic.GMDB
    Public WMDB As GBasic.GMDB
    Public GGIMPI As GGGImport
    Public Automatic As Boolean
    Public MBatch As GMBatch
    Public MImport As GMImport
    Public MLine As GMLine
    Public MColImp As GMColImp
    Public MRefInfo As GMRefInfo
    Public MTranslation As GMTranslation
    Public MTranslationItem As GMTranslationItem
    Public MBuilder As GMBuilder
    Public MBuilderItem As GMBuilderItem
    Public MTaskImp As GMTaskImp
    Public TraceFile As GFileTrace
    Public SummaryFile As GFile
    Public DataReportFile As GFile

    Public Const TRANS_DEFAULT As String = "<DEFAULT>"
    Public Const TRANS_EMPTY As String = "<EMPTY>"
    Public Const TRANS_BOOL_TRUE As Short = 1
    Public Const TRANS_BOOL_FALSE As Short = 0
    Public Const TRANS_CLI_SEXM As String = "M"
    Public Const TRANS_CLI_SEXF As String = "F"
    ''' <summary>
    ''' TabToSQL turns this literal text into a real tab character, and SQLToTab turns tabs back
    ''' into it.
    ''' </summary>
    Private Const TABSEP As String = "<TAB>"

    Public MMsg As New GMMsg
    Public Validator As New GValidator

    Public Sub DisplayFile(ByRef path As String)
        GBasicCS.Tool.ShowTextFileInBrowser(path)
    End Sub

    Public Function TabToSQL(ByRef Value As String) As String
        Dim s As New GBasic.GBString

        s.Value = Value
        ' Passes CompareMethod.Text for the match, while SQLToTab uses the default comparison. For
        ' example, "A<TAB>B" becomes "A", a tab, then "B".
        s.Replace(TABSEP, vbTab, CompareMethod.Text)
        TabToSQL = s.Value
    End Function

    Public Function SQLToTab(ByRef Value As String) As String
        Dim s As New GBasic.GBString

        s.Value = Value
        s.Replace(vbTab, TABSEP)
        SQLToTab = s.Value
    End Function

    ''' <summary>
    ''' Opens the file in append mode with UTF-16 encoding on every call and closes it at once. On
    ''' failure it fills GGIMPI.Error as fatal and returns False, so GGIMPI must already be set.
    ''' </summary>
    Public Function WriteLine(ByRef path As String, ByRef s As String) As Boolean
        Try
            Dim sw As New System.IO.StreamWriter(path, True, System.Text.Encoding.Unicode)
            sw.WriteLine(s)
            sw.Flush()
            sw.Close()
            WriteLine = True
        Catch
            GGIMPI.Error.InitWithString("Ecriture impossible dans le fichier", GBasic.GDeclaration.EErrorLevel.ERLFatal, "GGlobal", "WriteLine", path, Err.Description, Err.Number, "")
            WriteLine = False
        End Try
    End Function

    Public Function VBToSQLWithPipe(ByVal s As GBasic.GBString) As String
        ' A lone pipe value becomes the literal text Chr(124) instead of going through VBtoSQL.
        If s.Value = "|" Then
            VBToSQLWithPipe = "Chr(124)"
        Else
            VBToSQLWithPipe = s.VBtoSQL()
        End If
    End Function

    Public Function SQLToVBWithoutTrim(ByVal SQLValue As Object) As String
        ' DBNull gives an empty string. Any other value goes through CStr with surrounding spaces
        ' kept.
        If IsDBNull(SQLValue) Then
            SQLToVBWithoutTrim = ""
        Else
            SQLToVBWithoutTrim = CStr(SQLValue)
        End If
    End Function

    Public Sub RefreshFrmMain()
        ' Errors are ignored, including a missing form. DoEvents lets queued messages run so the
        ' refreshed form repaints during long work.
        On Error Resume Next
        If Not GGIMPI.frmMain Is Nothing Then
            GGIMPI.frmMain.Refresh()
            Application.DoEvents()
        End If
    End Sub

    ' The message groups that frmWorking reads, as GDeclaration.EGGIMPDomain numbers them.
    Public Enum EMessageId
        ''' <summary>
        ''' Both members have the same value.
        ''' </summary>
        EMsgImportFunction = EGGIMPDomain.EGGIMPDfrmWorking
        EMsgCommon = EGGIMPDomain.EGGIMPDfrmWorking
    End Enum

    Public Enum ECommonMessageId
        ECommonTrace = 8
        ECommonSummuary = 9
    End Enum
End Module

' Persistence and lookup for translation records: it builds SQL text against the Translation
' table, reads rows into GTranslation objects through InitWithResult, and writes inserts, updates
' and deletes. FindFirstTranslationFromRefInfo and FindNextTranslationFromRefInfo share the
' class-level result set, so a caller calls First, then Next until it returns False, or calls
' CloseResult to stop early. Insert, update and delete run inside their own transaction when
' GCommit is True and otherwise inside whatever transaction the caller has open. Translate maps an
' input value through the translation's item list, loading the items on demand. IsDeleteValid asks
' the user to confirm a deletion while import columns still reference the translation.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class GMTranslation
    
    ''' <summary>
    ''' Holds the open result set between FindFirstTranslationFromRefInfo and
    ''' FindNextTranslationFromRefInfo; Find declares its own local of the same name, so it does not
    ''' disturb an iteration in progress.
    ''' </summary>
    Private result As GBasic.GMDBResultSet
    ''' <summary>
    ''' Returns True at once when no import column uses the translation. Otherwise it lists every
    ''' referencing column as the line code plus the column's NumOrder formatted "00" (NumOrder 3
    ''' gives "03"), and returns True only if the user answers OK in the delete list dialog.
    ''' </summary>
    Public Function IsDeleteValid(ByVal Translation As GTranslation) As Boolean
        Dim GDeleteObj As Collection
        Dim GDeleteList As GUI.GDeleteList
        Dim ColImp As GColImp
        Dim RetVal As Boolean
        Dim FindOK As Boolean
        
        GDeleteObj = New Collection
        GDeleteList = New GUI.GDeleteList
        ColImp = New GColImp
        RetVal = True
        
        ' ColImp serves as the cursor object and each FindNext call overwrites it, so its text is
        ' added to the list before the next call.
        FindOK = GGlobal.MColImp.FindFirstColImpUsingTranslation(Translation, ColImp)
        Do While FindOK
            
            GDeleteObj.Add(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine, True) & " " & ColImp.Line_Code.Value & " - " & GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONColImp, True) & " " & VB6.Format(ColImp.NumOrder, "00"))
            FindOK = GGlobal.MColImp.FindNextColImpUsingTranslation(ColImp)
        Loop 
        
        If GDeleteObj.Count > 0 Then
            GDeleteList.EnableDelete = True
            GDeleteList.ObjectCode = Translation.Code.Value
            RetVal = UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(GDeleteList, GDeleteObj) = System.Windows.Forms.DialogResult.OK
        End If
        
        IsDeleteValid = RetVal
    End Function
    
    ''' <summary>
    ''' Lets a caller stop a FindFirst/FindNext iteration before its end; the iteration methods
    ''' close the set themselves when they run out of rows.
    ''' </summary>
    Public Sub CloseResult()
        result.Close()
    End Sub
    ''' <summary>
    ''' Selects the translations of the given RefInfo type for the cashier's company, ordered by
    ''' Code. The first row is loaded into Translation and the set stays open in the field for
    ''' FindNext. A query that succeeds with zero rows closes the set and returns False.
    ''' </summary>
    Public Function FindFirstTranslationFromRefInfo(ByVal RefInfo_Code As GDeclaration.ERefInfoCode, ByRef Translation As GTranslation) As Boolean
        Dim QueryString As String
        Dim FindOK As Boolean
        Dim NbrEnr As Integer
        FindOK = True
        
        QueryString = "SELECT CompanyCode, Code, Label, RefInfo_Code, Comment"
        QueryString = QueryString & " FROM Translation"
        ' No operator follows the column name here, because VBtoSQLEgal supplies the comparison
        ' along with the value; the RefInfo_Code clause writes "=" itself and appends the enum's
        ' numeric value.
        QueryString = QueryString & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
        QueryString = QueryString & " AND RefInfo_Code=" & RefInfo_Code
        QueryString = QueryString & " ORDER BY Code"
        
        FindOK = GGlobal.MDB.ExecuteQueryWithResult(QueryString, result, NbrEnr)
        If FindOK Then
            If NbrEnr <> 0 Then
                
                InitWithResult(result, Translation)
                
            Else
                
                result.Close()
                FindOK = False
            End If
        End If
        
        FindFirstTranslationFromRefInfo = FindOK
    End Function
    ''' <summary>
    ''' Only valid after FindFirst returned True and before the set is closed. It advances one row,
    ''' closes the set and returns False at EOF, and otherwise loads that row into Translation.
    ''' </summary>
    Public Function FindNextTranslationFromRefInfo(ByRef Translation As GTranslation) As Boolean
        Dim FindOK As Boolean
        FindOK = True
        
        result.MoveNext()
        If result.EOF Then
            result.Close()
            FindOK = False
        End If
        
        If FindOK Then
            Call InitWithResult(result, Translation)
        End If
        
        FindNextTranslationFromRefInfo = FindOK
    End Function
    
    ''' <summary>
    ''' Returns True only when exactly one row matches the company and the code; zero or several
    ''' matches both give False and leave Translation untouched.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Translation As GTranslation) As Boolean
        Dim result As GBasic.GMDBResultSet
        Dim Nb_Rec As Integer
        Dim QueryString As String
        Dim FindOK As Boolean
        
        ' Starting from Nothing lets the later check tell whether the query assigned a result set
        ' that needs closing, whether or not a match was found.
        result = Nothing
        QueryString = "SELECT CompanyCode, Code, Label, RefInfo_Code, Comment"
        QueryString = QueryString & " FROM Translation"
        QueryString = QueryString & " WHERE Code" & Code.VBtoSQLEgal
        QueryString = QueryString & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        FindOK = ((GGlobal.MDB.ExecuteQueryWithResult(QueryString, result, Nb_Rec)) And (Nb_Rec = 1))
        
        If FindOK Then
            Call InitWithResult(result, Translation)
        End If
        
        If Not result Is Nothing Then result.Close()
        
        Find = FindOK
    End Function
    ''' <summary>
    ''' With GCommit True, a transaction is begun and the outcome is passed to EndTransaction. With
    ''' GCommit False, the insert joins the caller's transaction, as Delete does for the dependent
    ''' rows. RefInfo_Code is written as its numeric enum value.
    ''' </summary>
    Public Function AddNew(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
        Dim QueryString As String
        Dim AddOK As Boolean
        
        AddOK = True
        
        If GCommit Then
            AddOK = GGlobal.MDB.BeginTransaction
        End If
        
        If AddOK Then
            QueryString = "INSERT INTO Translation (CompanyCode,Code,Label,RefInfo_Code,Comment)"
            QueryString = QueryString & "VALUES (" & Translation.CompanyCode.VBtoSQL
            QueryString = QueryString & "," & Translation.Code.VBtoSQL
            QueryString = QueryString & "," & Translation.Label.VBtoSQL
            QueryString = QueryString & "," & Translation.RefInfo_Code
            QueryString = QueryString & "," & Translation.Comment.VBtoSQL
            QueryString = QueryString & ")"
            
            AddOK = GGlobal.MDB.ExecuteQuery(QueryString)
        End If
        
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddOK)
        End If
        
        AddNew = AddOK
    End Function
    ''' <summary>
    ''' Only Label and Comment change. CompanyCode and Code identify the row, and RefInfo_Code keeps
    ''' its stored value. Transaction handling matches AddNew.
    ''' </summary>
    Public Function Update(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
        Dim QueryString As String
        Dim UpdOK As Boolean
        
        
        UpdOK = True
        
        If GCommit Then
            UpdOK = GGlobal.MDB.BeginTransaction
        End If
        
        If UpdOK Then
            QueryString = "UPDATE Translation SET Label=" & Translation.Label.VBtoSQL
            QueryString = QueryString & ",Comment=" & Translation.Comment.VBtoSQL
            QueryString = QueryString & " WHERE Code" & Translation.Code.VBtoSQLEgal
            QueryString = QueryString & " AND CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
            UpdOK = GGlobal.MDB.ExecuteQuery(QueryString)
        End If
        
        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdOK)
        End If
        
        Update = UpdOK
    End Function
    ''' <summary>
    ''' Dependent data goes first: import columns are unlinked, then the translation's items are
    ''' deleted, and only then the Translation row. Each step is skipped once an earlier one has
    ''' failed. The inner calls pass False so that they join this transaction instead of ending
    ''' their own.
    ''' </summary>
    Public Function Delete(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
        Dim QueryString As String
        Dim DelOK As Boolean
        
        DelOK = True
        
        If GCommit Then
            DelOK = GGlobal.MDB.BeginTransaction
        End If
        
        If DelOK Then
            DelOK = GGlobal.MColImp.UnlinkAllColImpFromTranslation(Translation, False)
        End If
        
        If DelOK Then
            DelOK = GGlobal.MTranslationItem.DeleteAllItemFromTranslation(Translation, False)
        End If
        
        If DelOK Then
            QueryString = "DELETE FROM Translation WHERE Code" & Translation.Code.VBtoSQLEgal
            QueryString = QueryString & " AND CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
            DelOK = GGlobal.MDB.ExecuteQuery(QueryString)
        End If
        
        If GCommit Then
            GGlobal.MDB.EndTransaction(DelOK)
        End If
        
        Delete = DelOK
    End Function
    
    ''' <summary>
    ''' Error code reported in the GMTranslation domain when Translate finds neither the value nor a
    ''' default item.
    ''' </summary>
    Private Enum EGMTranslation
        EValTransNotFound
    End Enum
    
    'If Translate can't find Val then it sets an error
    Public Function Translate(ByVal Translation As GTranslation, ByVal Val_Renamed As String, ByRef ValTrans As String) As Boolean
        Dim SearchVal As String
        Dim TranslationItem As GTranslationItem = Nothing
        Dim RetVal As Boolean
        
        RetVal = True
        
        ' Items are loaded once and cached on the translation; after that, a list that is already
        ' loaded is reused without reading the database again.
        If Translation.ItemList Is Nothing Then
            RetVal = Translation.FindAllItem
        End If
        
        If RetVal Then
            SearchVal = CStr(IIf(Val_Renamed = "", "<EMPTY>", Val_Renamed))
            TranslationItem = Translation.ItemList.FindItem(SearchVal)
            RetVal = TranslationItem IsNot Nothing
            If Not RetVal Then
                TranslationItem = Translation.ItemList.FindItem("<DEFAULT>")
                RetVal = TranslationItem IsNot Nothing
            End If
            
            If Not RetVal Then
                '(custom error)
                Call GGlobal.GGIMPI.Error.Init(GGlobal.MMessage, EGGIMPDomain.EGGIMPDGMTranslation, EGMTranslation.EValTransNotFound, GBasic.GDeclaration.EErrorLevel.NoError, "GMTranslation", "Translate", Translation.Code.Value & " " & Val_Renamed & "->?", "", 0, "")
            End If
        End If
        
        If RetVal Then
            ValTrans = TranslationItem.ValTrans.Value
        End If
        
        Translate = RetVal
    End Function
    
    ''' <summary>
    ''' Copies the current row's columns into the given object without moving the cursor; advancing
    ''' is left to the caller.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Translation As GTranslation)
        Translation.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Translation.Code.SQLToVB(result.rdoColumns("Code").Value)
        Translation.Label.SQLToVB(result.rdoColumns("Label").Value)
        Translation.RefInfo_Code = result.rdoColumns("RefInfo_Code").Value
        Translation.Comment.SQLToVB(result.rdoColumns("Comment").Value)
    End Sub
    
    ''' <summary>
    ''' Prepares a report for one translation. Its parameters restrict it to the cashier's company
    ''' and this translation code, and its formulas carry localised header texts, the print time,
    ''' the active season and the company name. The report file comes from the configuration section
    ''' "Report", key "Translation", joined to G7Path, and the connection string uses the
    ''' application's DSN and login.
    ''' </summary>
    Public Sub PrintReport(ByVal Translation As GTranslation)
        Dim ReportSectionInfoSection As String
        Dim ReportDoc As GUI.GReportDoc
        Dim Company As GData.GCompany
        
        ReportSectionInfoSection = ""
        Company = New GData.GCompany
        
        ReportDoc = New GUI.GReportDoc
        ReportDoc.ParameterFields(0) = "PCompanyCode;" & GGlobal.GGIMPI.Cashier.CompanyCode.Value & ";TRUE"
        ReportDoc.ParameterFields(1) = "PTranslationCode;" & Translation.Code.Value & ";TRUE"
        
        ' If FindCompany finds nothing, Company keeps the values of a freshly created object and
        ' the header formula shows those.
        Call UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(GGlobal.GGIMPI.Cashier.CompanyCode, Company)
        
        ' Text goes through VBtoCR before it is wrapped in single quotes inside the formula
        ' string; Now is inserted in its default string form.
        ReportDoc.FFormulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMEditionDate, False)) & " " & Now & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel & "'"
        ReportDoc.FFormulas(1) = "FRHEditComp='" & Company.Name.VBtoCR() & " (" & Company.Code.VBtoCR() & ")'"
        
        ReportDoc.ReportTitle = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONTranslation, True) & " " & Translation.Code.Value & " (" & Translation.Label.Value & ")"
        ReportDoc.WindowTitle = ReportDoc.ReportTitle
        
        ReportDoc.FFormulas(2) = "FRHVal='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMTransVal, True)) & "'"
        ReportDoc.FFormulas(3) = "FRHValTrans='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMTransValTrans, True)) & "'"
        ReportDoc.FFormulas(4) = "FSTDefault='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMOtherValue, True)) & "'"
        
        ReportDoc.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ReportDoc.Destination = GUI.GReportViewer.DestinationEnum.Window
        ' With the empty default, a missing key leaves the file name as G7Path followed by a
        ' backslash.
        Call GGlobal.Config.ReadString("Report", "Translation", "", ReportSectionInfoSection, False)
        ReportDoc.ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportSectionInfoSection
        ReportDoc.Connect = "DSN=" & GGlobal.GGIMPI.DSN & ";" & "UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";" & "PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
        ReportDoc.Action = 1
    End Sub
End Class

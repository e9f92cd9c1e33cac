' Stores import lines (company code, code, label, import type) in the Line table and prints a
' report of a line's columns. AddNew, Update and Delete each build SQL text and run it through the
' shared database object. They open and end their own transaction only when GCommit is True, so
' passing False lets a caller group them in a transaction it already holds. Delete removes the
' line's column records and import links before the Line row, and IsDeleteValid is the check that
' lists the imports still using the line. Find reads one row into a GLine through InitWithResult,
' and PrintReport refills the ReportLine table from the line's column list before it sets up the
' report.
Option Strict Off
Option Explicit On

Friend Class GMLine
	
	'Internal reference
	Public InternalRef As Integer

	Public Function AddNew(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean
		'Finalities  : Adds a new Line to the database
		'Return      : True if completed
		
		Dim SQLQuery As String
		Dim Result As Boolean
		Result = True
		
		' When BeginTransaction fails, Result becomes False, so the insert is skipped and
		' EndTransaction still receives False.
		If GCommit Then Result = GGlobal.MDB.BeginTransaction()
		
		If Result Then
			
			'Execute the request AddNew for table Line
			SQLQuery = "INSERT INTO Line (" & "CompanyCode" & "," & "Code" & "," & "Label" & "," & "TypeImp" & ")"
			SQLQuery = SQLQuery & "VALUES (" & Line.CompanyCode.VBtoSQL
			SQLQuery = SQLQuery & "," & Line.Code.VBtoSQL
			SQLQuery = SQLQuery & "," & Line.label.VBtoSQL
			' TypeImp is an integer and goes into the SQL as plain text, while the string fields
			' are converted with VBtoSQL.
			SQLQuery = SQLQuery & "," & CStr(Line.TypeImp)
			SQLQuery = SQLQuery & ")"
			Result = GGlobal.MDB.ExecuteQuery(SQLQuery)
			
		End If
		
		' EndTransaction gets the final Result, so how the transaction ends depends on whether
		' every step succeeded.
		If GCommit Then GGlobal.MDB.EndTransaction(Result)
		
		AddNew = Result
		
	End Function
	
	
	Public Function IsDeleteValid(ByVal Line As GLine) As Boolean
		'Finalities  : Checks if the Line if valid to be deleted
		'Return      : True if deletion allowed
		
		Dim ImportList As Collection
		Dim Result As Boolean
		Dim ImportDL As GUI.GDeleteList
		Dim Import As GImport
		Dim Cont As Boolean
		
		
		ImportList = New Collection
		ImportDL = New GUI.GDeleteList
		Import = New GImport
		Result = True
		
		'Scan the list of all imports which use this line
		Cont = GGlobal.MImport.FindFirstImportUsingLine(Line, Import)
		
		Do While Cont
			' Each entry reads as the import object name, then the import code, then its label.
			ImportList.Add(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONImport, True) & " " & Import.Code.Value & " " & Import.label.Value)
			Cont = GGlobal.MImport.FindNextImportUsingLine(Import)
		Loop 
		
		' When no import uses the line, Result stays True and no dialog is shown.
		If ImportList.Count > 0 Then
			
			'Various accesses exist, display the error list
			ImportDL.EnableDelete = True
			ImportDL.ObjectCode = Line.Code.Value
			' Deletion is allowed only when the user closes the list with OK, and any other answer
			' blocks it.
			If UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(ImportDL, ImportList) = System.Windows.Forms.DialogResult.OK Then
				Result = True
			Else
				Result = False
			End If
			
		End If
		
		IsDeleteValid = Result
		
	End Function
	
	Public Function Delete(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean
		'Finalities  : Deletes a Line from the database
		'Return      : True if completed
		
		Dim SQLQuery As String
		Dim Result As Boolean
		Result = True
		
		If GCommit Then Result = GGlobal.MDB.BeginTransaction()
		
		If Result Then
			
			'Delete links between LineImp and ColImp
			Result = GGlobal.MColImp.DeleteAllColImpFromLine(Line, False)
			
		End If
		
		If Result Then
			
			'Delete links between line and import(s)
			Result = GGlobal.MImport.UnlinkAllFromLine(Line, False)
			
		End If
		
		If Result Then
			
			'Execute the request delete for table Line
			SQLQuery = "DELETE FROM Line WHERE " & "Code" & Line.Code.VBtoSQLEgal
			' Rows are matched on both Code and CompanyCode, the same key that Find and Update
			' use.
			SQLQuery = SQLQuery & " AND " & "CompanyCode" & Line.CompanyCode.VBtoSQLEgal
			Result = GGlobal.MDB.ExecuteQuery(SQLQuery)
			
		End If
		
		If GCommit Then GGlobal.MDB.EndTransaction(Result)
		
		Delete = Result
		
	End Function
	
	Public Function Update(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean
		'Finalities  : Updates the line informations
		'Return      : TRUE if completed
		
		Dim SQLQuery As String
		Dim Result As Boolean
		
		Result = True
		
		If GCommit Then Result = GGlobal.MDB.BeginTransaction()
		
		If Result Then
			
			' Only Label is changed. Code and CompanyCode identify the row, and TypeImp is left as
			' stored.
			SQLQuery = "UPDATE Line SET " & "Label=" & Line.label.VBtoSQL
			SQLQuery = SQLQuery & " WHERE " & "Code" & Line.Code.VBtoSQLEgal
			SQLQuery = SQLQuery & " AND " & "CompanyCode" & Line.CompanyCode.VBtoSQLEgal
			Result = GGlobal.MDB.ExecuteQuery(SQLQuery)
			
		End If
		
		If GCommit Then GGlobal.MDB.EndTransaction(Result)
		
		Update = Result
		
	End Function
	
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Line As GLine) As Boolean
		'Finalities  : Returns the Line corresponding to the Primary Key
		'Return      : True if found
		
		Dim SQLQuery As String
		Dim Result As GBasic.GMDBResultSet
		Dim Number As Integer
		Dim FindLine As Boolean
		
		Result = Nothing
		
		SQLQuery = "SELECT CompanyCode, Code, Label, TypeImp"
		SQLQuery = SQLQuery & " FROM Line"
		SQLQuery = SQLQuery & " WHERE " & "Code" & Code.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND " & "CompanyCode" & CompanyCode.VBtoSQLEgal
		
		' The line counts as found only when the query succeeds and returns exactly one row. Zero
		' rows or several rows both record an ELineNotFound error that carries the requested code.
		FindLine = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, Number) And (Number = 1)
		
		If FindLine Then
			Call InitWithResult(Result, Line)
		Else
			Call GGlobal.GGIMPI.Error.Init(GGlobal.MMessage, EGGIMPDomain.EGGIMPDGMLine, EGMLine.ELineNotFound, GBasic.GDeclaration.EErrorLevel.EEError, "GMLine", "Find", Code.Value, "", 0, "")
		End If
		' The result set is closed whether or not a line was found, as long as the query created
		' one.
		If Not Result Is Nothing Then Result.Close()
		
		Find = FindLine
		
	End Function
	
	''' <summary>
	''' Line is filled in place, so its CompanyCode, Code and label members must already exist
	''' before SQLToVB is called on them.
	''' </summary>
	Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Line As GLine)
		'Finalities  : Initializes the members of the class GLine with Result of
		'              the request Find executed by GMLine
		
		Line.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
		Line.Code.SQLToVB(result.rdoColumns("Code").Value)
		Line.label.SQLToVB(result.rdoColumns("Label").Value)
		' TypeImp is read with CInt, so a null or non-numeric value in the column raises an error
		' here.
		Line.TypeImp = CInt(result.rdoColumns("TypeImp").Value)
		
	End Sub
	
	''' <summary>
	''' Error codes reported under this class's error domain, such as the one Find records.
	''' </summary>
	Private Enum EGMLine
		ELineNotFound = 0
	End Enum


    Public Function PrintReport(ByVal LineImp As GLine, ByRef CR As GUI.GReportDoc) As Boolean
        'Finalities  : This function initialize and print a LineImp report
        'Parameters  : - LineImp : LineImp that has to be printed.
        '              - CR      : Concerned report
        'Return      : True in case of success.

        Dim SQLQuery As String
        Dim Result As Boolean
        Dim ColImp As GColImp
        Dim RefInfoLabel As GBasic.GBString
        Dim CurCompany As GData.GCompany
        Dim ReportFileName As String

        RefInfoLabel = New GBasic.GBString
        CurCompany = New GData.GCompany
        ReportFileName = ""

        'Initializes the ReportLineImp table with all content
        SQLQuery = "DELETE FROM ReportLine"
        ' ReportLine is emptied on every call, so the report holds only this line's columns. This
        ' uses WMDB, not the MDB used for the Line table.
        Result = GGlobal.WMDB.ExecuteQuery(SQLQuery)


        If Result Then

            ' One ReportLine row is written per column in the line's ColImpList.
            For Each ColImp In LineImp.ColImpList

                ' The reference information label is looked up from RefInfo_Code and stored beside
                ' it, so the report shows both the code and its text.
                RefInfoLabel.Value = GGlobal.MMsg.GetRefInfoLabel(ColImp.RefInfo_Code)

                SQLQuery = "INSERT INTO ReportLine (NumOrder,RefInfo_Code,RefInfo_Label"
                SQLQuery = SQLQuery & ", Translation_Code, Builder_Code"
                SQLQuery = SQLQuery & ", Length, DefaultValue"
                SQLQuery = SQLQuery & ", Visible, Comment"
                SQLQuery = SQLQuery & ") VALUES ("
                SQLQuery = SQLQuery & ColImp.NumOrder
                SQLQuery = SQLQuery & "," & CStr(ColImp.RefInfo_Code)
                SQLQuery = SQLQuery & "," & RefInfoLabel.VBtoSQL
                SQLQuery = SQLQuery & "," & ColImp.Translation_Code.VBtoSQL
                SQLQuery = SQLQuery & "," & ColImp.Builder_Code.VBtoSQL
                SQLQuery = SQLQuery & "," & ColImp.Length
                SQLQuery = SQLQuery & "," & ColImp.DefaultValue.VBtoSQL
                ' Visible is converted according to the WMDB base type.
                SQLQuery = SQLQuery & "," & ColImp.Visible.VBtoSQL(GGlobal.WMDB.BaseType)
                SQLQuery = SQLQuery & "," & ColImp.Comment.VBtoSQL
                SQLQuery = SQLQuery & ")"
                Result = GGlobal.WMDB.ExecuteQuery(SQLQuery)

                ' The first failed insert ends the loop with Result False, which skips all the
                ' report setup below.
                If Not Result Then Exit For

            Next

            'To avoid DeadLock with Watcom
            UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.Sleep(500)

        End If

        If Result Then

            ' CR is reset before any formula or title is set, so nothing carries over from an
            ' earlier report.
            CR.Reset()

            'Get Current Company.
            Result = UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(GGlobal.GGIMPI.Cashier.CompanyCode, CurCompany)

            'Set Formulas
            CR.FFormulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMEditionDate)) & " " & Now & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel & "'"
            ' The company appears as its name followed by its code in parentheses.
            CR.FFormulas(1) = "FRHEditComp='" & CurCompany.Name.VBtoCR & " (" & CurCompany.Code.VBtoCR & ")'"

            'Set ReportTitles
            CR.ReportTitle = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONLine) & " " & LineImp.Code.Value & " - " & LineImp.label.Value
            CR.WindowTitle = CR.ReportTitle
            CR.WindowState = System.Windows.Forms.FormWindowState.Maximized
            CR.Destination = GUI.GReportViewer.DestinationEnum.Window

            ' Formula slots 2 to 7 carry translated column header labels for the report layout.
            CR.FFormulas(2) = "FRHRefInfoLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONRefInfo)) & "'"
            CR.FFormulas(3) = "FRHTranslation='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONTranslation)) & "'"
            CR.FFormulas(4) = "FRHBuilder='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONBuilder)) & "'"

            'Repeat formulas.
            CR.FFormulas(5) = "FRHDefaultValue='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPValue)) & "'"
            CR.FFormulas(6) = "FRHLength='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPLength)) & "'"
            CR.FFormulas(7) = "FRHComment='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment, True)) & "'"


            'Select report file according to ControlConfSys info...
            Result = GGlobal.Config.ReadString("Report", "Line", "", ReportFileName, False)

            'Call report.
            CR.ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFileName
            CR.Connect = "DSN=" & GGlobal.GGIMPI.WDSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
            ' Action is set last, after the file, connection, titles and formulas are all in
            ' place.
            CR.Action = 1

        End If

        ' When clearing or filling ReportLine fails, False is returned and CR is left untouched.
        PrintReport = Result

    End Function


End Class

' Edits one import definition: its identification, line, source path, data operation, section
' limits and an ordered list of tasks run around the import. Init must hand over the GImport
' before the form loads, because Load reads and fills every control from it and builds the task
' grid through XTab bound to List. Nearly every edit sets Modify and calls UpdateContext, which
' recomputes field validity and which controls are enabled or visible. OK copies the controls back
' into Import and saves the record and its tasks in one database transaction. Grid rows are
' 0-based while TaskImpList items are 1-based, so row i always maps to item i + 1.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmImport
#Region "local properties to manage the Command"
    ''' <summary>
    ''' These values are passed as message codes within the frmImport message domain in LoadMessage;
    ''' numbering starts at 1 and runs on implicitly, so inserting or reordering members changes
    ''' which message each control receives.
    ''' </summary>
    Private Enum EfrmExport
        ElblDataOperation = 1
        EmsgFilePath
        ElblFirstLineNumber
        ElblLastLineNumber
        EtabTask
        ElblStartSectionTag
        ElblEndSectionTag
        EfraSection
        EmsgDefaultFileDir
        ElblFilePathType
    End Enum
#End Region
#Region "declaration of attributes property"
    '**********************************************************************************************************************
    'Description : Declaration of attributes : error code, name ...
    Private Import As GImport
    ''' <summary>
    ''' Number of task rows in the grid, kept equal to Import.TaskImpList.Count by LoadGrid, AddRow
    ''' and cmdDelete_Click; several index calculations below rely on that.
    ''' </summary>
    Private nbList As Short
    ''' <summary>
    ''' Backing array bound to the List grid; rows 0 to nbList - 1, columns addressed by the
    ''' constants that follow.
    ''' </summary>
    Private XTab As New GUI.GXArray
    ''' <summary>
    ''' Column indexes shared by XTab and List; NBCOL is the column count used for Redim and for the
    ''' swap loop in Permut.
    ''' </summary>
    Private Const CNUMORDER As Short = 0
    Private Const CTASKTYPE As Short = 1
    Private Const CSTARTTYPE As Short = 2
    Private Const CTASKVALUE As Short = 3
    Private Const NBCOL As Short = 4
    ''' <summary>
    ''' True when the import had an empty code at load; it decides between AddNew and Update in OK
    ''' and makes the code field mandatory.
    ''' </summary>
    Private GCreate As Boolean
    ''' <summary>
    ''' Set by the edit handlers; OK only touches the database when it is True, and Closing asks for
    ''' confirmation while it stays True.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Read once at load from the "SIUpdate" permission and ANDed into the enabled state of OK and
    ''' every task button.
    ''' </summary>
    Private AllowUpd As Boolean
#End Region
#Region "message  and declaration of local variables used for SShab management"
    '********************************************************************************************************************************
    'Description : declaration of local variables used for SShab management
    Private Const TABPARAM As Short = 0
    Private Const TABSECTION As Short = 1
    Private Const TABTASK As Short = 2
    '********************************************************************************************************************************
    'Description : declaration of messages
    Dim msgFilePath, msgDefaultFileDir, msgPathBuilder As String
#End Region

#Region "Description : procedure to Initialize command variables"
    '**********************************************************************************************************************
    'Description : procedure to Initialize command variables

    'Description : procedure to initialize active command with its parent and its parameters
    Public Sub Init(ByRef pImport As GImport)
        ' Must run before the form is shown, since frmImport_Load reads Import.Code straight away.
        Import = pImport
    End Sub

    'Description: procedure to create a Task of this import
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' New task defaults: NumOrder = nbList + 1 places it after the last task, e.g. with 3
        ' tasks it gets 4, matching its future 1-based position in TaskImpList.
        Dim PTaskImp As New GTaskImp
        ' a new task

        PTaskImp.NumOrder = nbList + 1
        PTaskImp.TaskType = GDeclaration.ETaskImpType.ETITShellCmd
        PTaskImp.Import_Code.Value = Import.Code.Value
        PTaskImp.StartType = ETaskStartType.ETSTBeforeRun
        ' Create this new Task
        PTaskImp.Show()
        ' The task is only kept when its CompanyCode is non-empty after its own dialog closes;
        ' otherwise nothing is added and Modify is left unchanged.
        If PTaskImp.CompanyCode.Value <> "" Then

            ' The task must be appended before AddRow, because AddRow calls FillRow(nbList - 1),
            ' which reads item nbList, the new task.
            Import.TaskImpList.Add(PTaskImp, Nothing, Nothing, Nothing)

            AddRow()

            ' the import is modified -> to update
            Modify = True

        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        ' Any runtime error in the steps below jumps to the handler, which reports it through
        ' EndError.
        On Error GoTo cmdDeleteClick_Error

        Dim i As Short
        Dim J As Short

        ' Bookmark is the 0-based selected row; its task is item i + 1 in the collection.
        i = List.Bookmark
        ' The count is lowered first; List.Update is only called while at least one row remains.
        nbList = nbList - 1
        If nbList Then
            List.Update()
        End If
        ' After the removal every later item moves down one place, so the loop renumbers items i +
        ' 1 to nbList and refills their rows. Example: 4 tasks, row 1 deleted: nbList becomes 3,
        ' item 2 is removed, then items 2 and 3 get NumOrder 2 and 3 and rows 1 and 2 are redrawn.
        Import.TaskImpList.Remove(i + 1)
        XTab.Delete(1, i)
        For J = CShort(i + 1) To nbList
            Import.TaskImpList.Item(J).NumOrder = J
            FillRow(CShort(J - 1))
        Next J
        ' Selection moves to the previous row, or stays on row 0 when the first row was deleted;
        ' with no rows left the bookmark is not set.
        If nbList > 0 Then
            If i > 0 Then
                List.Bookmark = i - 1
            Else
                List.Bookmark = 0
            End If
        End If
        List.Refresh()
        UpdateContext()
        Modify = True
        Exit Sub

cmdDeleteClick_Error:

        UpgradeSupport.GUIGUIGlobal_definst.GU.EndError((2))

    End Sub

    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        Dim i As Short
        Dim PTask As GTaskImp

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        i = List.Bookmark
        ' Collection is 1-based, hence i + 1.
        PTask = Import.TaskImpList.Item(i + 1)
        PTask.Show()
        ' The row is redrawn and the import marked modified only when the task dialog reports a
        ' change.
        If PTask.Modified Then
            FillRow(i)
            List.Refresh()
            Modify = True
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim TL As New GBasic.GBString

        ' To Update and NOT Create mode
        Dim bOk As Boolean

        ' Starting True lets OK close the form without opening a transaction when nothing was
        ' modified.
        bOk = True
        'Continu if  Modification done
        If Modify Then

            ' Begin the transaction on the database
            bOk = GGlobal.MDB.BeginTransaction()


            ' Every write below, the import record and its tasks, happens inside one transaction,
            ' and EndTransaction receives bOk, which is False if any step failed.
            If bOk Then
                ' Fill the record with all fields
                Import.Label.Value = txtLabel.Text
                Import.Line_Code.Value = GSelLine.Code
                ' With the builder path type, FilePath stores the chosen builder code instead of
                ' the typed path; Load splits it back the same way.
                Import.FilePath.Value = CStr(IIf(GcmbFilePathType.BoundText = CStr(EFilePathType.EFPTBuilderType), GSelPathBuilder.Code, txtFilePath.Text))
                Import.DataOperation = CShort(GcmbDataOperation.BoundText)
                ' An empty numeric field is saved as 0, and Load shows 0 as empty, so both forms
                ' mean the same value. A first line of 0 reloads the import in tag mode.
                Import.FirstLineNumber = CShort(IIf(GNumFirstLineNumber.Text = "", 0, GNumFirstLineNumber.Text))
                Import.lastLineNumber = CShort(IIf(GNumLastLineNumber.Text = "", 0, GNumLastLineNumber.Text))
                Import.Comment.Value = txtComment.Text
                Import.StartSectionTag.Value = txtStartSectionTag.Text
                Import.EndSectionTag.Value = txtEndSectionTag.Text
                Import.FilePathType = CShort(GcmbFilePathType.BoundText)
                ' Code and company are only written in create mode; an existing import keeps its
                ' code.
                If GCreate Then
                    Import.Code.Value = mskCode.Text
                    Import.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
                    bOk = Import.AddNew(False)
                Else
                    bOk = Import.Update(False)
                End If

                ' Tasks are saved only once the import record itself was written.
                If bOk Then bOk = Import.SaveAllTask(False)

                ' End the transaction
                GGlobal.MDB.EndTransaction(bOk)
            End If
        End If

        ' On failure the form stays open with Modify still True so the user can correct and retry.
        If bOk Then
            'to close  when the record is saved
            Modify = False
            Me.Close()
        Else
            ' error message to the user
            GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
        End If

    End Sub

    Private Sub frmImport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' nbList is reset before LoadGrid. Create mode follows from an empty import code, and the
        ' update permission is read once for the life of the form.
        nbList = 0

        ' to verify if it is a create mode or an update mode
        GCreate = (Import.Code.Value = "")

        ' to verify if the user is allow to update
        AllowUpd = GGlobal.GGIMPI.Cashier.Allow("SIUpdate")

        ' to load all combo and browse the customer
        loadGSelLine()

        loadGSelPathBuilder()

        ' GSelLine does not yet hold the import's line at this point; the data operation list is
        ' rebuilt from the line by GSelLine_Change whenever that control raises Change.
        loadGcmbDataOperation()

        loadGcmbFilePathType()

        ' display the values

        GcmbDataOperation.BoundText = CStr(Import.DataOperation)
        GcmbFilePathType.BoundText = CStr(Import.FilePathType)
        ' Zero is shown as an empty field, the reverse of the save in cmdOK_Click.
        GNumFirstLineNumber.Text = CStr(IIf(Import.FirstLineNumber = 0, "", Import.FirstLineNumber))
        GNumLastLineNumber.Text = CStr(IIf(Import.lastLineNumber = 0, "", Import.lastLineNumber))

        ' Section mode comes from FirstLineNumber: above 0 selects line numbers, exactly 0 selects
        ' tags, and a negative value checks neither option.
        optSectionNum.Checked = Import.FirstLineNumber > 0

        optSectionTag.Checked = Import.FirstLineNumber = 0

        If GCreate Then
            lblCodeValue.Visible = False
        Else
            ' Tasks are read from the database only for an existing import; in create mode the
            ' grid starts from TaskImpList as received.
            Import.GetAllTaskImp()
            mskCode.Visible = False
            lblCodeValue.Text = Import.Code.Value
            txtLabel.Text = Import.Label.Value
            GSelLine.Code = Import.Line_Code.Value
            txtFilePath.Text = CStr(IIf(GcmbFilePathType.BoundText = CStr(EFilePathType.EFPTBuilderType), "", Import.FilePath.Value))
            GSelPathBuilder.Code = CStr(IIf(GcmbFilePathType.BoundText = CStr(EFilePathType.EFPTBuilderType), Import.FilePath.Value, ""))
            txtComment.Text = Import.Comment.Value
            txtStartSectionTag.Text = Import.StartSectionTag.Value
            txtEndSectionTag.Text = Import.EndSectionTag.Value

        End If

        ' XTab is filled first so that InitGrid, which binds it to List, shows the rows.
        LoadGrid()

        LoadMessage()

        InitGrid()

        UpdateContext()
        'fixes the size to which the Form can be made smaller
        MyBase.MinimumSize = Me.Size

        ' Reset last, because the control assignments above raise change events that set Modify to
        ' True.
        Modify = False

    End Sub
#End Region
#Region "Enable Context - Grids - Sheets"
    '**********************************************************************************************************************
    'Description : Enable.Disable management of buttons
    Private Sub UpdateContext()

        ' Collects every validity check; each IsFieldValid result is ANDed in, and the total
        ' decides whether OK is enabled.
        Dim bOk As Boolean
        bOk = True


        ' management of Identification
        bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)

        bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)

        ' Keeps the two section modes exclusive: line-number mode clears both tags and defaults
        ' the first line to 1, tag mode clears both numbers. These assignments raise the fields'
        ' change handlers, which call UpdateContext again.
        If optSectionNum.Checked Then
            txtStartSectionTag.Text = ""
            txtEndSectionTag.Text = ""
            If GNumFirstLineNumber.Text = "" Then GNumFirstLineNumber.Text = CStr(1)
        End If
        If optSectionTag.Checked Then
            GNumFirstLineNumber.Text = ""
            GNumLastLineNumber.Text = ""
        End If
        GNumFirstLineNumber.GEnabled = optSectionNum.Checked
        GNumLastLineNumber.GEnabled = optSectionNum.Checked

        UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(txtStartSectionTag, optSectionTag.Checked)
        UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(txtEndSectionTag, optSectionTag.Checked)

        ' The builder type swaps the text box and browse button for the builder selector; the EXE
        ' type keeps the text box visible but disabled.
        txtFilePath.Visible = (GcmbFilePathType.BoundText <> CStr(EFilePathType.EFPTBuilderType))
        cmdSelect.Visible = (GcmbFilePathType.BoundText <> CStr(EFilePathType.EFPTBuilderType))
        GSelPathBuilder.Visible = (GcmbFilePathType.BoundText = CStr(EFilePathType.EFPTBuilderType))
        UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(txtFilePath, GcmbFilePathType.BoundText <> CStr(EFilePathType.EFPTEXE))
        cmdSelect.Enabled = (GcmbFilePathType.BoundText <> CStr(EFilePathType.EFPTEXE))

        ' The caption comes from the message fields filled by LoadMessage; Load runs its final
        ' UpdateContext after LoadMessage so the caption is set by then.
        Select Case GcmbFilePathType.BoundText
            Case CStr(EFilePathType.EFPTDIR)
                lblFilePath.Text = msgDefaultFileDir
            Case CStr(EFilePathType.EFPTBuilderType)
                lblFilePath.Text = msgPathBuilder
            Case Else
                lblFilePath.Text = msgFilePath
        End Select


        ' Each line-number check first marks its control valid, then tests the value only when the
        ' field is not empty; for example "0" fails because CDbl gives 0, which is not above 0.
        UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, optSectionNum)
        If GNumFirstLineNumber.Text <> "" Then
            bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(CDbl(GNumFirstLineNumber.Text) > 0, optSectionNum)
        End If

        UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(GNumLastLineNumber.Text = "", lblLastLineNumber)

        If GNumLastLineNumber.Text <> "" Then
            bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(CDbl(GNumLastLineNumber.Text) > 0, lblLastLineNumber)
        End If
        UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, optSectionTag)

        ' Tag mode requires only a start tag; the end tag may stay empty.
        If optSectionTag.Checked Then
            bOk = bOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(txtStartSectionTag.Text <> "", optSectionTag)

        End If

        ' OK needs every field to be valid and the update permission.
        cmdOK.Enabled = bOk And AllowUpd

        ' Up needs a row above the selection and Down a row below it; e.g. with 3 rows and row 2
        ' selected, Down is disabled.
        If Not IsDBNull(List.Bookmark) Then
            cmdUp.Enabled = List.Bookmark > 0 And AllowUpd
            cmdDown.Enabled = List.Bookmark < nbList - 1 And AllowUpd
        End If
        cmdEdit.Enabled = List.VisibleRows > 0 And AllowUpd
        cmdDelete.Enabled = List.VisibleRows > 0 And AllowUpd

        cmdAdd.Enabled = AllowUpd

    End Sub

    'Description : to load the line code
    Private Sub GSelLine_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.Change
        Dim Line As New GLine

        ' The label is only prefilled from the line when it is still empty, so a label the user
        ' typed is never overwritten; the data operation list is then rebuilt because the allowed
        ' operations depend on the new line.
        If (txtLabel.Text = "") Then
            Line.Code.Value = GSelLine.Code
            If Line.Find(GGlobal.GGIMPI.Cashier.CompanyCode, Line.Code) Then
                txtLabel.Text = Line.Label.Value
            End If
        End If
        ' then , check if the Data Operation is available for this line
        loadGcmbDataOperation()

        Modify = True
        UpdateContext()

    End Sub

    Private Sub GcmbFilePathType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbFilePathType.Change

        Modify = True
        UpdateContext()
        ' Switching to the EXE type clears the path text, which UpdateContext has just disabled.
        If GcmbFilePathType.BoundText = CStr(EFilePathType.EFPTEXE) Then
            txtFilePath.Text = ""
        End If

    End Sub

    Private Sub GNumFirstLineNumber_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumFirstLineNumber.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GNumLastLineNumber_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumLastLineNumber.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GcmbDataOperation_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbDataOperation.Change
        Modify = True

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
        Modify = True
    End Sub

    Private Sub optSectionNum_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSectionNum.CheckedChanged
        ' CheckedChanged fires for both radio buttons when the mode switches; only the one
        ' becoming checked acts. Errors from the Focus call are ignored.
        If CBool(eventSender.Checked) Then
            Modify = True
            UpdateContext()
            On Error Resume Next
            GNumFirstLineNumber.Focus()
        End If
    End Sub

    Private Sub optSectionTag_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSectionTag.CheckedChanged
        If CBool(eventSender.Checked) Then
            Modify = True
            UpdateContext()
            On Error Resume Next
            txtStartSectionTag.Focus()
        End If
    End Sub

    Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
        Modify = True
    End Sub

    Private Sub txtEndSectionTag_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndSectionTag.TextChanged
        UpdateContext()
        Modify = True
    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        UpdateContext()
        Modify = True
    End Sub

    Private Sub txtFilePath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilePath.TextChanged
        ' The tooltip repeats the path only when it is longer than 47 characters; e.g. a
        ' 60-character path gets one, while a 30-character path clears it.
        ToolTip1.SetToolTip(txtFilePath, CStr(IIf(Len(txtFilePath.Text) > 47, txtFilePath.Text, "")))
        UpdateContext()
        Modify = True
    End Sub

    Private Sub txtFilePath_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilePath.DoubleClick
        DisplayFile((txtFilePath.Text))
    End Sub

    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        ' Only the directory and file types open a browser; for the other types the button is
        ' hidden or disabled by UpdateContext.
        Select Case GcmbFilePathType.BoundText
            Case CStr(EFilePathType.EFPTDIR)
                SelectDir()
            Case CStr(EFilePathType.EFPTFile)
                SelectFile()
        End Select
    End Sub

    'Description : procedure to open the dialog  selection 

    Private Sub SelectDir()
        Dim sFilePath As String

        ' An empty result leaves the text unchanged; a single trailing backslash is removed, so
        ' "X:\dir\" is stored as "X:\dir".
        sFilePath = GUI.GGUI.ShowFolders("", Nothing)
        If sFilePath <> "" Then
            If Microsoft.VisualBasic.Right(sFilePath, 1) = "\" Then
                sFilePath = Strings.Left(sFilePath, Len(sFilePath) - 1)
            End If
            txtFilePath.Text = sFilePath
        End If

    End Sub

    Private Sub SelectFile()
        Dim XFilePath As New GBasic.GBString
        ' The file dialog opens in the folder currently typed in the path field.
        dialog.InitialDirectory = txtFilePath.Text

        If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtFilePath.Text = dialog.FileName
        End If

    End Sub

    'Description : procedure to select the line code 
    Private Sub GSelLine_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.ButtonClick

        Dim LineCode As New GBasic.GBString
        Dim Line As New GLine
        Dim LineList As New frmLineList

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The list form receives this GBString object and can set its Value; an empty value
        ' afterwards means no line was chosen.
        LineList.CodeSelected = LineCode

        LineList.GSelect = True
        LineList.GAllowCreate = True
        LineList.ShowDialog()
        LineList.Dispose()

        ' The combo source is reloaded because the list form was allowed to create lines.
        loadGSelLine()

        If LineCode.Value <> "" Then

            GSelLine.Code = Trim(LineCode.Value)
            Modify = True

            If txtLabel.Text = "" Then
                ' When an action is done for the first time , we propose to take the same label than the line
                If Line.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LineCode) Then
                    txtLabel.Text = Line.Label.Value
                End If
            End If

        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    'Description : to display the line
    Private Sub GSelLine_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.DblClick
        Dim bOk As Boolean
        Dim Line As New GLine

        ' The line's own form opens only if the line is found for the cashier's company; otherwise
        ' the error is shown.
        If GSelLine.Code <> "" Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Line.Code.Value = GSelLine.Code
            bOk = Line.Find(GGlobal.GGIMPI.Cashier.CompanyCode, Line.Code)
            If bOk Then
                Line.Show(Me)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not bOk Then
                GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
            End If
        End If

    End Sub

#End Region
#Region "management of combo Line - data operation "
    '**********************************************************************************************************************
    'Description : to load the line code

    Private Sub loadGSelLine()

        Dim SQL As String

        ' Selects trimmed codes and "code label" display texts, restricted to the cashier's
        ' company through the comparison text VBtoSQLEgal supplies.
        SQL = "SELECT trim(Code) as SCode, trim(Code) + ' ' + trim(Label) as SLabel"
        SQL = SQL & " FROM Line"
        SQL = SQL & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
        ' combo line
        GSelLine.DSN = GGlobal.GGIMPI.DSN
        GSelLine.SQL = SQL
        GSelLine.CodeField = "SCode"
        GSelLine.LabelField = "SLabel"

    End Sub

    'Description : to load format path type  combo
    Private Sub loadGcmbFilePathType()
        GcmbFilePathType.DatabaseName = GGlobal.GGIMPI.MMessage.Source
        GcmbFilePathType.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
        GcmbFilePathType.Domain = 30

    End Sub

    'Description : to load data  combo
    Private Sub loadGcmbDataOperation()

        Dim Line As New GLine
        Dim PTypeImp As GDeclaration.EImportType
        Dim Worker As GWTInterface
        Dim bOk As Boolean
        Dim bOkAllwed As Boolean
        Dim bFind As Boolean
        Dim FirstOp As GDeclaration.EDataOperation
        Dim PDataOperation As GDeclaration.EDataOperation
        Dim SLimit As String = ""
        Dim CodeNb As Short
        Dim XMessage As New GBasic.GMessage

        ' The current selection is kept so it can be restored if the new line still allows it.
        If GcmbDataOperation.BoundText <> "" Then PDataOperation = CType(GcmbDataOperation.BoundText, GDeclaration.EDataOperation)
        Line.Code.Value = GSelLine.Code

        ' line must be Find
        bOk = Line.Find(GGlobal.GGIMPI.Cashier.CompanyCode, Line.Code)

        ' get the line worker
        PTypeImp = Line.TypeImp
        ' The line's import type picks the worker; when no worker is returned, only the non-zero
        ' code test below filters the operations.
        bOk = GWGlobal.GetWorker(PTypeImp, Worker)
        ' To find all the data operations available
        bOk = GGlobal.MMessage.FindFirstMessage(CShort(GDeclaration.EObjectName.EONDataOperation), XMessage)
        ' Walks every data operation message; code 0 is always excluded, and the allowed codes are
        ' joined with commas, e.g. allowed 1 and 3 give "Code IN (1,3)".
        Do While bOk
            bOkAllwed = CBool(XMessage.Code <> 0)

            If Not Worker Is Nothing Then
                bOkAllwed = bOkAllwed And Worker.IsDataOperationAllowed(CType(XMessage.Code, GDeclaration.EDataOperation))
            End If

            If bOkAllwed Then

                ' allowed data operation
                SLimit = CStr(SLimit & IIf(SLimit = "", "", ",") & XMessage.Code)
                CodeNb = CodeNb + 1
                If XMessage.Code = PDataOperation Then
                    bFind = True
                End If
                If (CodeNb = 1) Then
                    FirstOp = CType(XMessage.Code, EDataOperation)
                End If
            End If
            bOk = GGlobal.MMessage.FindNextMessage(XMessage)
        Loop

        SLimit = "Code IN (" & SLimit & ")"

        ' load of the combo data operation
        GcmbDataOperation.DatabaseName = GGlobal.GGIMPI.MMessage.Source
        GcmbDataOperation.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
        GcmbDataOperation.CodeLimit = SLimit
        GcmbDataOperation.Domain = 9

        ' The previous operation is restored if it is still allowed, otherwise the first allowed
        ' one is chosen; the combo is disabled when at most one operation is allowed.
        If bFind Then
            GcmbDataOperation.BoundText = CStr(PDataOperation)
        Else
            GcmbDataOperation.BoundText = CStr(FirstOp)
        End If
        GcmbDataOperation.GEnabled = CodeNb > 1


    End Sub

    Private Sub txtPreShellCmd_Change()

        Modify = True

    End Sub

    Private Sub txtStartSectionTag_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartSectionTag.TextChanged
        Modify = True
        UpdateContext()

    End Sub

    Private Sub txtPostShellCmd_Change()
        Modify = True
    End Sub
#End Region
#Region "management of columns and rows of the grid"
    '**********************************************************************************************************************
    'Description : Initialize columns

    Private Sub InitGrid()
        ' Styles and binds the grid; only the NumOrder column gets FetchStyle, so
        ' List_FetchCellStyle applies to that column alone.
        GUI.GTDBGrid.SetFlatStyle(List)
        XTab.BindToGrid(List)
        List.Splits(0).DisplayColumns(CTASKVALUE).AllowSizing = False
        List.Splits(0).DisplayColumns(CNUMORDER).FetchStyle = True
        List.Splits(0).DisplayColumns(CNUMORDER).Width = 20
        List.Splits(0).DisplayColumns(CTASKTYPE).Width = 177 - 10
        List.Splits(0).DisplayColumns(CSTARTTYPE).Width = 103 - 10
        List.Splits(0).DisplayColumns(CTASKVALUE).Width = 120

    End Sub

    Private Sub LoadGrid()
        Dim l As Short
        nbList = Import.TaskImpList.Count
        ' Sizes XTab to one row per task and NBCOL columns, then fills row l - 1 from item l.
        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        For l = 1 To nbList
            FillRow(CShort(l - 1))
        Next l

    End Sub

    Private Sub AddRow()
        Dim NewList As Boolean
        ' The first row creates the array with Redim; later rows are inserted at index nbList - 1
        ' after the count has been raised, so the new row is last and then selected.
        NewList = (nbList = 0)
        nbList = nbList + 1
        If Not NewList Then
            List.Update()
            XTab.Insert(1, nbList - 1)
        Else
            XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        End If

        FillRow(CShort(nbList - 1))
        List.Bookmark = nbList - 1
        List.Refresh()
        UpdateContext()

    End Sub

    ''' <summary>
    ''' Reads item i + 1, shows NumOrder with two digits (3 becomes "03") and turns the task type
    ''' and start type codes into their message texts.
    ''' </summary>
    Private Sub FillRow(ByRef i As Short)
        Dim PTask As New GTaskImp
        PTask = Import.TaskImpList.Item(i + 1)
        XTab.Value(i, CNUMORDER) = VB6.Format(PTask.NumOrder, "00") ' NumOrder
        XTab.Value(i, CTASKTYPE) = GGlobal.MMessage.FindMessage(CShort(EObjectName.EONTypeImpTask), CType(PTask.TaskType, Integer)) ' TaskType
        XTab.Value(i, CSTARTTYPE) = GGlobal.MMessage.FindMessage(CShort(EObjectName.EONTaskStartType), CType(PTask.StartType, Integer)) ' StartType
        XTab.Value(i, CTASKVALUE) = PTask.TaskValue.Value ' TaskValue
    End Sub

    ''' <summary>
    ''' Down swaps the selected row with the next one; Permut is always called with the lower index
    ''' first, and UpdateContext only enables the button when such a row exists.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
        Dim i As Short
        Dim j As Short

        i = List.Bookmark
        j = i + 1
        Permut(i, j)
        List.Bookmark = i + 1
        List.Refresh()
        Modify = True
    End Sub

    ''' <summary>
    ''' Up swaps the selected row with the one above it, again passing the lower index first.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
        Dim i As Short
        Dim j As Short

        i = List.Bookmark
        j = i - 1
        Permut(j, i)
        List.Bookmark = i - 1
        List.Refresh()
        Modify = True

    End Sub

    ''' <summary>
    ''' Swaps two adjacent tasks in both the grid and TaskImpList. Column 0 is skipped in the loop,
    ''' so the displayed order numbers stay with their positions while the other columns move.
    ''' Example: lineA = 1, lineB = 2: items 2 and 3 get NumOrder 3 and 2, then item 3 is removed
    ''' and added back with position 2 as its before argument, so the collection order again matches
    ''' NumOrder.
    ''' </summary>
    Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)
        Dim iCol As Short

        Dim z As String

        For iCol = 0 To NBCOL - 1
            If iCol Then
                z = XTab.Value(lineA, iCol)
                XTab.Value(lineA, iCol) = XTab.Value(lineB, iCol)
                XTab.Value(lineB, iCol) = z
            End If
        Next iCol


        'inversion of numorder
        Import.TaskImpList.Item(lineA + 1).NumOrder = CShort(lineB + 1) ' first element
        Import.TaskImpList.Item(lineB + 1).NumOrder = CShort(lineA + 1) ' second element

        ' move in collection
        Dim TL As GTaskImp
        TL = Import.TaskImpList.Item(lineB + 1)
        Import.TaskImpList.Remove(lineB + 1)
        Import.TaskImpList.Add(TL, Nothing, lineA + 1, Nothing)

    End Sub

    Private Sub List_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        ' Double-click edits only when Edit is enabled, that is, when a row exists and updates are
        ' allowed.
        If cmdEdit.Enabled Then
            cmdEdit_Click(cmdEdit, New System.EventArgs())
        End If
    End Sub

    Private Sub List_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles List.FetchCellStyle
        ' Paints every NumOrder cell black on the control colour, setting it apart from the data
        ' columns.
        eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
        eventArgs.CellStyle.BackColor = System.Drawing.SystemColors.Control
    End Sub

    Private Sub List_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.Enter

        On Error Resume Next
        ' Makes Edit the default button while the grid has focus, so Enter edits the selected
        ' task.
        VB6.SetDefault(cmdEdit, True)

    End Sub

    Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
        ' Up and Down availability follows the selected row.
        UpdateContext()
    End Sub

#End Region

#Region " Several management : load, change, close"
    '**********************************************************************************************************************
    'Description : to load the selection combo of builder

    Private Sub loadGSelPathBuilder()

        Dim SQL As String

        ' Same query shape as loadGSelLine, applied to builders.
        SQL = "SELECT trim(Code) as SCode, trim(Code) + ' ' + trim(Label) as SLabel"
        SQL = SQL & " FROM Builder"
        SQL = SQL & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
        ' combo builder
        GSelPathBuilder.DSN = GGlobal.GGIMPI.DSN
        GSelPathBuilder.SQL = SQL
        GSelPathBuilder.CodeField = "SCode"
        GSelPathBuilder.LabelField = "SLabel"

    End Sub

    'Description : to select the builder code
    Private Sub GSelPathBuilder_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelPathBuilder.ButtonClick

        Dim BuilderCode As New GBasic.GBString
        Dim PBuilderList As New frmBuilderList

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        PBuilderList.CodeSelected = BuilderCode
        PBuilderList.GSelect = True
        ' Chose the code Builder
        PBuilderList.ShowDialog()
        PBuilderList.Dispose()

        ' The selector source is reloaded after the builder list closes.
        loadGSelPathBuilder()

        If BuilderCode.Value <> "" Then

            ' Setting the code raises Change, which only sets Modify; validity is not rechecked.
            GSelPathBuilder.Code = Trim(BuilderCode.Value)

        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub GSelPathBuilder_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelPathBuilder.Change
        Modify = True
    End Sub

    'Description to display the builder
    Private Sub GSelPathBuilder_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelPathBuilder.DblClick
        Dim PBuilder As New GBuilder
        Dim bOk As Boolean
        Dim BuilderCode As New GBasic.GBString

        ' The builder's own form opens only if it is found; otherwise the error is shown.
        If GSelPathBuilder.Code <> "" Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            BuilderCode.Value = GSelPathBuilder.Code
            bOk = PBuilder.Find(GGlobal.GGIMPI.Cashier.CompanyCode, BuilderCode)

            If bOk Then
                PBuilder.Show(Me)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default

            If Not bOk Then
                GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
            End If
        End If

    End Sub

    'Description : to close the form
    Private Sub frmImport_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Asks only while unsaved changes exist and the user may update; answering No cancels the
        ' close. OK clears Modify before closing, so a successful save skips the question.
        If Modify And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBQuestion) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' release the collection
        Import = Nothing
        On Error Resume Next
        GSelLine.GConnectClose()
        GSelPathBuilder.GConnectClose()
        GcmbDataOperation.GConnectClose()


    End Sub

    '**********************************************************************************************************************
#End Region

#Region "private procedures - used by Load private"
    '**********************************************************************************************************************
    'Description : to load the different messages use in the frame
    Private Sub LoadMessage()

        ' The title includes the import code, which is empty in create mode.
        Me.Text = GGlobal.MMsg.GetObjectFormTitle(EObjectName.EONImport, Import.Code.Value)

        fraIdentification.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMIdentification, False)

        lblLine.Text = GGlobal.MMsg.GetSingleObjectName(EObjectName.EONLine, False)

        lblCode.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMCode, False)

        lblLabel.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMLabel, False)
        lblComment.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMComment, False)

        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGBAcceptKey)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGBCancelKey)

        msgFilePath = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.EmsgFilePath))
        msgDefaultFileDir = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.EmsgDefaultFileDir))
        ' The builder caption gets a leading "&", which makes its first letter the access key, and
        ' a trailing " :" to match the label captions.
        msgPathBuilder = "&" & GGlobal.MMsg.GetSingleObjectName(EObjectName.EONBuilder, True) & " :"

        lblDataOperation.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.ElblDataOperation))
        SSTab1.TabPages.Item(TABSECTION).Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.EfraSection))
        SSTab1.TabPages.Item(TABPARAM).Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMParameters, True)

        SSTab1.TabPages.Item(TABTASK).Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.EtabTask))

        'to load the Grid TASK
        List.Columns(CTASKTYPE).Caption = GGlobal.MMsg.GetTaskImpProperty(ETaskImpProperty.ETIPTaskType, True)
        List.Columns(CSTARTTYPE).Caption = GGlobal.MMsg.GetTaskImpProperty(ETaskImpProperty.ETIPStartType, True)
        List.Columns(CTASKVALUE).Caption = GGlobal.MMsg.GetTaskImpProperty(ETaskImpProperty.ETIPTaskValue, True)
        cmdEdit.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGBEditRecordSetKey)
        cmdAdd.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGBAppendRecordKey)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGBDeleteRecordKey)
        lblMove.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMMoveItem, False)

        optSectionNum.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.ElblFirstLineNumber))

        lblLastLineNumber.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.ElblLastLineNumber))

        optSectionTag.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.ElblStartSectionTag))
        lblEndSectionTag.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.ElblEndSectionTag))

        lblFilePathType.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmImport, CShort(EfrmExport.ElblFilePathType))

    End Sub

#End Region

End Class

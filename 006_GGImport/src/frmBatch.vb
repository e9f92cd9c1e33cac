' Edits one import batch: its label, archive folder and archived file types, atomicity, simulation
' and automatic flags, culture, comment, and the ordered list of imports it runs, and browses its
' archived run history. Init must hand over the batch before the form loads, because Load uses an
' empty batch code to choose between creating and editing. Field handlers only set Modify;
' cmdOK_Click then copies the controls into the batch, saves it, and rewrites the import links
' inside one database transaction. Imports are held in the in-memory table XTab, which is bound to
' the List grid, and nbList counts its rows. The History tab lists archive subfolders named after
' the batch code and loads each folder's files when it is selected.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports GUI
Imports GXMask
Imports GBasic
Friend Class frmBatch
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Message indexes within this form's message domain. Etab0 starts at 1 so that tab i maps to
	''' message 1 + i, as the loop in LoadMessage expects, and the label entries follow from there.
	''' </summary>
	Private Enum EfrmBatch
		Etab0 = 1
		Etab1
        Etab2
        ElblArchivePath
        EchkAllowAutomatic
        ElblHistory
        ElblArchiveContent
        ElblCulture
	End Enum
    ''' <summary>
    ''' Batch being edited, set by Init; cmdOK_Click writes the form's values back into this same
    ''' object.
    ''' </summary>
    Private Batch As GGImport.GBatch
    'Fields list in tab 0 (Imports)
    Private XTab As New GUI.GXArray
    ''' <summary>
    ''' Row count of XTab; the Add, Delete and Up/Down handlers keep it in step with the table, and
    ''' UpdateContext uses it to enable buttons.
    ''' </summary>
    Private nbList As Short 'Count of lines in the List field
    ''' <summary>
    ''' True when the batch had no code at load; selects AddNew instead of Update and keeps the code
    ''' entry visible.
    ''' </summary>
    Private GCreate As Boolean
    Private Modify As Boolean 'True if one of the field is modified
    Private ModifyImports As Boolean 'True if the list of imports linked to the batch was changed
    ''' <summary>
    ''' Column indexes into XTab; NBCOL is the column count.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const NBCOL As Short = 2
    'Fields list in tab 1 (Parameters)
    Private Const TABIMPORTS As Short = 0
    Private Const TABPARAM As Short = 1
    'Fields in tab 3 (History)
    Private Const TABHISTORY As Short = 2
    ''' <summary>
    ''' Image indexes for the nodes of the history tree.
    ''' </summary>
    Private Const picTrace As Short = 0
    Private Const picSummary As Short = 1
    Private Const picHistory As Short = 2
    Private Const picFileImp As Short = 3
    Private Const picDataReport As Short = 4

    ''' <summary>
    ''' Result of the "SIUpdate" permission check made in Load; it gates OK, Add, Delete, Up/Down,
    ''' the label, the browse button and the close prompt.
    ''' </summary>
    Dim AllowUpd As Boolean
    ''' <summary>
    ''' Stays False while Load fills the controls, so txtArchivePath_TextChanged neither marks the
    ''' form modified nor loads history during that time.
    ''' </summary>
    Private formLoaded As Boolean
    ''' <summary>
    ''' Default atomicity for a new batch, converted to a combo index by subtracting 1.
    ''' </summary>
    Private oldAtomicity As GGImport.GDeclaration.EAtomicity
    ''' <summary>
    ''' Must be called before the form is shown, since frmBatch_Load reads Batch.Code at once.
    ''' </summary>
    Public Sub Init(ByRef pBatch As GGImport.GBatch)
        Batch = pBatch
    End Sub
    ''' <summary>
    ''' Besides captions, this fills TreeContent with the archive file types and cmbAtomicity with
    ''' its labels, so it must run before Load selects values in either list.
    ''' </summary>
    Private Sub LoadMessage()

        '** Format the form
        Me.Text = MMsg.GetObjectFormTitle(EObjectName.EONBatch, Batch.Code.Value)
        '** Tab 1 : Identification

        fraIdentification.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMIdentification)
        lblCode.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMCode)
        lblLabel.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMLabel)
        lblMove.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMMoveItem)
        cmdAdd.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ENGUIAdd)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ENGUIDelete)

        ' Tab captions are numbered by position: tab 0 uses message 1, tab 1 message 2, and so on.
        For i As Integer = 0 To SSTab.TabPages.Count - 1
            SSTab.TabPages(i).Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmBatch, 1 + i)
        Next

        List.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(EGlobalMessage.EGMCode))
        List.Columns(CLABEL).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(EGlobalMessage.EGMLabel))

        'Set the bottom of the screen
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ENGUIValidate)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.ENGUICancel)

        cmdClear.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMClear)
        lblArchivePath.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmBatch, EfrmBatch.ElblArchivePath)
        lblAtomicity.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMAtomicity)
        chkSimulation.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMSimulation)
        chkAllowAutomatic.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmBatch, EfrmBatch.EchkAllowAutomatic)
        lblCulture.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmBatch, EfrmBatch.ElblCulture)
        ' Call order fixes the order of the checked list; each entry's Key is its file type, which
        ' GetArchiveContentValue and LoadHistoContent use.
        AddArchiveContent(EFileType.EHFTTrace)
        AddArchiveContent(EFileType.EHFTSummary)
        AddArchiveContent(EFileType.EHFTDataReport)
        AddArchiveContent(EFileType.EHFTFileImp)
        lblArchiveContent.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmBatch, EfrmBatch.ElblArchiveContent)
        lblHistory.Text = MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmBatch, EfrmBatch.ElblHistory)
        lblComment.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMComment)

        ' Load cmbAtomicity
        For I As Integer = 1 To 3
            cmbAtomicity.Items.Add(MMsg.GetAtomicityLabel(I))
        Next
    End Sub
    ''' <summary>
    ''' Builds one checked-list entry that keeps the file type as Key and shows its translated name,
    ''' unchecked at first.
    ''' </summary>
    Private Sub AddArchiveContent(ByRef FT As EFileType)

        Dim item As New GHistoContent
        item.Key = FT
        item.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMessage.FindMessage(EGGIMPDomain.EGGIMPDHistoFileType, FT))
        TreeContent.Items.Add(item, False)
    End Sub
    ''' <summary>
    ''' Lets the user pick the archive folder, strips one trailing backslash, and saves the choice
    ''' as the default folder that Load offers new batches.
    ''' </summary>
    Private Sub cmdExploreArchive_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExploreArchive.Click

        Dim FilePath As String
        FilePath = GGUI.ShowFolders("")
        If FilePath <> "" Then
            ' Removing the trailing separator keeps later paths built as folder & "\" & ...
            ' single-separated; for example "D:\Arch\" becomes "D:\Arch".
            If VB.Right(FilePath, 1) = "\" Then
                FilePath = VB.Left(FilePath, Len(FilePath) - 1)
            End If
            ' Setting the text also raises txtArchivePath_TextChanged, which may reload the
            ' history.
            txtArchivePath.Text = FilePath
            Modify = True
            UpdateContext()
            ' Remember the chosen folder as the default archive path
            Config.WriteString("DefaultArchivePath", "Path", FilePath)
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        '** Act attached to pushing the Cancel button
        '* Function : Exit dialog
        '*------------------------------------------------------------
        Close()
    End Sub
    ''' <summary>
    ''' Saves only when Modify is set; otherwise result stays True and the dialog simply closes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        '* act attached to pushing the Validate button.
        '* Function : Save the modifications and exit dialog
        '*------------------------------------------------------------

        Dim I As Short
        Dim tmpImport As New GBasic.GBString
        Dim result As Boolean
        result = True
        If Modify Then
            ' Every write below is conditioned on result, so the first failure skips the rest, and
            ' EndTransaction receives the combined outcome.
            result = MDB.BeginTransaction
            If result Then
                ' FillBatch runs before AddNew/Update so the saved record carries the current
                ' control values.
                FillBatch()
                If GCreate Then
                    ' The code and company code are set only when creating; an existing batch
                    ' keeps its code.
                    Batch.Code.Value = mskCode.Text
                    Batch.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
                    result = Batch.AddNew(False)
                Else
                    result = Batch.Update(False)
                End If
            End If
            If result Then
                ' Links are replaced wholesale: all are removed, then each grid row is linked at
                ' position I + 1, so grid rows A, B, C are stored as positions 1, 2, 3.
                result = MBatch.UnlinkAllImportFromBatch(Batch, False)
            End If
            If result Then
                For I = 0 To nbList - 1
                    tmpImport.Value = XTab.Value(I, CCODE)
                    result = MBatch.LinkImportToBatch(Batch, tmpImport, I + 1, False)
                    If Not result Then
                        Exit For
                    End If
                Next
            End If
            MDB.EndTransaction(result)

        End If
        ' Modify is cleared before Close so frmBatch_Closing does not ask for confirmation; on
        ' failure the error is shown and the form stays open.
        If result Then
            Modify = False
            Close()
        Else
            GErrorMessage.Display(GGIMPI.Error)
        End If
    End Sub
    ''' <summary>
    ''' Copies the control values into Batch; used only by cmdOK_Click, inside its transaction.
    ''' </summary>
    Private Sub FillBatch()
        Batch.Label.Value = txtLabel.Text
        Batch.ArchivePath.Value = txtArchivePath.Text
        Batch.ArchiveContent = GetArchiveContentValue()
        ' Combo index 0..2 becomes atomicity 1..3, matching the order in which LoadMessage filled
        ' the combo.
        Batch.Atomicity = cmbAtomicity.SelectedIndex + 1
        Batch.Simulation.Value = (chkSimulation.CheckState = CheckState.Checked)
        Batch.AllowAutomatic.Value = (chkAllowAutomatic.CheckState = CheckState.Checked)
        Batch.Comment.Value = txtComment.Text
        ' The empty first entry added by LoadCmbCulture means no culture; otherwise the selected
        ' CultureInfo's Name is stored.
        If cmbCulture.Text <> "" Then
            Batch.CultureName.Value = cmbCulture.SelectedItem.name
        Else
            Batch.CultureName.Value = ""
        End If
    End Sub
    ''' <summary>
    ''' Adds together the Key values of the checked entries; with only Trace and Summary checked,
    ''' the result is EHFTTrace + EHFTSummary, and with none checked it is 0.
    ''' </summary>
    Private Function GetArchiveContentValue() As Integer
        Dim I As Integer
        Dim value As Integer

        For I = 0 To TreeContent.Items.Count - 1
            If TreeContent.GetItemChecked(I) Then
                value = value + CType(TreeContent.Items(I), GHistoContent).Key
            End If
        Next I
        Return value
    End Function
	''' <summary>
	''' The history is reloaded every time the History tab is selected, so the list reflects the
	''' folder contents at that moment.
	''' </summary>
	Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
		'** Act attached to the change of tab
		'* load Grid (or not ) according the tab active
		'* load the grid to list history of the batch
		'*------------------------------------------------------------
		Static LastTab As Short = SSTab.SelectedIndex
		Dim ActiveTab As Short
		'Save the active tab
		ActiveTab = SSTab.SelectedIndex
		If ActiveTab = TABHISTORY Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			LoadlstHistory()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
        LastTab = SSTab.SelectedIndex
	End Sub

	''' <summary>
	''' Tracks archive folder edits: marks the form modified after load for existing batches, clears
	''' the archived types when the folder is emptied, reloads the history when the folder is
	''' reachable, and refreshes the tooltip.
	''' </summary>
	Private Sub txtArchivePath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtArchivePath.TextChanged

        Dim Exist As Boolean
        Dim i As Integer
		'** Act attached to the Change of text
		'* Verify that the path exists
		'* Load in History tab the list of sub-directories of the
		'* path indicated
		'*------------------------------------------------------------

		If Not GCreate And formLoaded Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Modify = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
        ' An empty folder unchecks every archived file type, so saving then stores an archive
        ' content of 0 unless the user checks some again.
        If txtArchivePath.Text = "" Then
            For i = 0 To TreeContent.Items.Count - 1
                TreeContent.SetItemChecked(i, False)
            Next
        End If
        ' VB's And does not short-circuit, so DirIsAccessible is still called during load or in
        ' create mode; only its result is ignored then.
        Exist = Not GCreate And formLoaded And GBasicGBGlobal_definst.GB.DirIsAccessible(txtArchivePath.Text)
        If Exist Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			LoadlstHistory()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If

        ' Update tooltip
        ToolTip1.SetToolTip(txtArchivePath, VB.IIf(Len(txtArchivePath.Text) > 48, txtArchivePath.Text, ""))

        UpdateContext()

	End Sub
	''' <summary>
	''' Passes the folder text as typed to DisplayFile.
	''' </summary>
	Private Sub txtArchivePath_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtArchivePath.DoubleClick
		With txtArchivePath
			DisplayFile(.Text)
		End With
	End Sub
	''' <summary>
	''' Code and label changes re-run UpdateContext because OK requires both to be filled.
	''' </summary>
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		UpdateContext()
		Modify = True
	End Sub
	Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
		Modify = True
	End Sub

	Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
		UpdateContext()
		Modify = True
	End Sub

    Private Sub chkArchiveSummary_Click()
        Modify = True
    End Sub
    Private Sub chkArchiveTrace_Click()
        Modify = True
    End Sub

    Private Sub cmbAtomicity_Click()
        Modify = True
    End Sub

    Private Sub chkDataReport_Click()
        Modify = True
    End Sub


    Private Sub chkSimulation_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSimulation.CheckStateChanged
        Modify = True
    End Sub

    Private Sub chkAllowAutomatic_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllowAutomatic.CheckStateChanged
        Modify = True
    End Sub


    ''' <summary>
    ''' Order matters: captions and lists are filled first so that values can be selected in them,
    ''' and the edit-mode fields are then set, which raises change handlers.
    ''' </summary>
    Private Sub frmBatch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim path As String = ""

        ' formLoaded is False until the end, which keeps txtArchivePath_TextChanged from marking
        ' changes or loading history while the fields are filled.
        oldAtomicity = GGImport.GDeclaration.EAtomicity.EABatch
        formLoaded = False

        LoadMessage()
        LoadCmbCulture()
        InitGrid()

        ' An empty code means a new batch.
        GCreate = (Batch.Code.Value = "")
        AllowUpd = GGIMPI.Cashier.Allow("SIUpdate")
        If GCreate Then
            lblCodeValue.Visible = False
            'Default value :
            cmbAtomicity.SelectedIndex = oldAtomicity - 1
            ' Reads into path the folder that cmdExploreArchive_Click stores under the same
            ' section and key, with a default under GLocalPath\Log\Import as the other argument.
            Config.ReadString("DefaultArchivePath", "Path",
                GBasicGBGlobal_definst.GB.GLocalPath & "\" + "Log" & "\" & "Import", path)
            txtArchivePath.Text = path
        Else
            ' For an existing batch the grid, archived types and fields come from the stored
            ' batch, and the code is shown read-only in lblCodeValue.
            LoadGrid()
            mskCode.Visible = False
            LoadHistoContent()
            chkSimulation.CheckState = CType(VB.IIf(Batch.Simulation.Value, CheckState.Checked, CheckState.Unchecked), System.Windows.Forms.CheckState)
            chkAllowAutomatic.CheckState = CType(VB.IIf(Batch.AllowAutomatic.Value, CheckState.Checked, CheckState.Unchecked), System.Windows.Forms.CheckState)
            cmbAtomicity.SelectedIndex = Batch.Atomicity - 1
            lblCodeValue.Text = Batch.Code.Value
            txtLabel.Text = Batch.Label.Value
            txtArchivePath.Text = Batch.ArchivePath.Value
            txtComment.Text = Batch.Comment.Value
            If Batch.CultureName.Value <> "" Then

                ' The stored name is matched by creating a CultureInfo and searching the list for
                ' an equal entry; if none matches, IndexOf returns -1 and no culture is selected.
                cmbCulture.SelectedIndex = cmbCulture.Items.IndexOf(New System.Globalization.CultureInfo(Batch.CultureName.Value))
            End If
        End If
        ' Modify is reset only after every control is filled, because their change handlers set it
        ' along the way.
        UpdateContext()
		Modify = False
        formLoaded = True
        ' The size at load becomes the smallest size the user can shrink the dialog to.
        Me.MinimumSize = Me.Size
    End Sub

    ''' <summary>
    ''' Checks each archived file type entry that the batch reports as archived, the reverse of
    ''' GetArchiveContentValue.
    ''' </summary>
    Private Sub LoadHistoContent()

        Dim I As Integer
        For I = 0 To TreeContent.Items.Count - 1
            TreeContent.SetItemChecked(I, Batch.IsFileArchived(CType(TreeContent.Items(I), GHistoContent).Key))
        Next I
    End Sub

    ''' <summary>
    ''' OK needs a code (checked only when creating), a non-empty label and update permission;
    ''' Delete needs at least one row; Up/Down depend on the current row, so with 3 rows and row 2
    ''' current, Up is on and Down is off.
    ''' </summary>
    Private Sub UpdateContext()

        Dim ValidContext As Boolean

        ValidContext = True

        ValidContext = ValidContext And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
        ValidContext = ValidContext And GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)
        cmdOK.Enabled = ValidContext And AllowUpd
        cmdDelete.Enabled = (nbList > 0) And AllowUpd
        ' Bookmark is DBNull when the grid has no current row; Up/Down then keep their previous
        ' state.
        If Not IsDBNull(List.Bookmark) Then
            cmdUp.Enabled = (List.Bookmark > 0) And AllowUpd
            cmdDown.Enabled = (List.Bookmark < nbList - 1) And AllowUpd
        End If
        cmdAdd.Enabled = AllowUpd
        txtLabel.Enabled = AllowUpd
        cmdExploreArchive.Enabled = AllowUpd

    End Sub

    ''' <summary>
    ''' Grows XTab one row at a time: before each import, the table's last row index is set to
    ''' nbList, that row is filled, and nbList is increased, so the first import goes to row 0.
    ''' </summary>
    Private Sub LoadGrid()

        Dim Provided As Boolean
        Dim Import As New GGImport.GImport

        Provided = Batch.FindFirstImport(Import)
        While Provided
            XTab.Redim(0, nbList, CCODE, CLABEL)
            FillRow(nbList, Import)
            nbList = nbList + 1
            Provided = Batch.FindNextImport(Import)
        End While

    End Sub
    ''' <summary>
    ''' Writes an import's code and label into row i of XTab.
    ''' </summary>
    Private Sub FillRow(ByRef i As Short, ByRef Import As GGImport.GImport)
        XTab.Value(i, CCODE) = Import.Code.Value
        XTab.Value(i, CLABEL) = Import.Label.Value

    End Sub
    ''' <summary>
    ''' Resizing to last row index -1 leaves XTab empty before it is bound to the grid, matching
    ''' nbList = 0.
    ''' </summary>
    Private Sub InitGrid()

        nbList = 0
        XTab.Redim(0, nbList - 1, CCODE, CLABEL)
        XTab.BindToGrid(List)
        List.Splits(0).DisplayColumns(CLABEL).AllowSizing = False
    End Sub
    ''' <summary>
    ''' Adds the import chosen in frmImportList as a new last row, uses its label as the batch label
    ''' when none is set, and makes that row current.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        '** Act attached to clicking the Add button
        '* Select in a list the import to add
        '* Add a row in tab array
        '* Fill the row with default information
        '* Update the grid to show the new import
        '* Set the focus on the new import
        '*------------------------------------------------------------
        Dim Import As New GGImport.GImport
        Dim codeImport As New GBasic.GBString
        Dim Frm As New frmImportList
        ' The dialog writes the chosen code into this shared object; an empty Value after it
        ' closes means nothing was chosen.
        Frm.CodeSelected = codeImport
        Frm.GSelect = True
        Frm.ShowDialog()
        Frm.Dispose()
        If codeImport.Value <> "" Then

            If Import.Find(GGIMPI.Cashier.CompanyCode, codeImport) Then
                If txtLabel.Text = "" Then
                    txtLabel.Text = Import.Label.Value
                End If
                nbList = nbList + 1
                ' The first row is created by resizing the empty table; later rows are inserted at
                ' index nbList - 1, the new last position.
                If nbList <> 1 Then
                    List.Update()
                    XTab.Insert(1, nbList - 1)
                Else
                    XTab.Redim(0, nbList - 1, CCODE, CLABEL)
                End If

                FillRow(nbList - 1, Import)
                List.Bookmark = nbList - 1
                List.Refresh()
                UpdateContext()
                Modify = True
                ModifyImports = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any error jumps to L0 and skips the remaining steps without a message.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        On Error GoTo L0

        Dim CurrLine As Short

        '** Act attached to clicking the Delete button
        '* Remove the current line
        '* Update the grid
        '*------------------------------------------------------------

        CurrLine = List.Bookmark
        ' The current row is removed, and the cursor moves to the row above it, or to row 0:
        ' deleting row 2 of 3 selects row 1, and deleting row 0 selects row 0.
        nbList = nbList - 1
        If nbList <> 0 Then
            List.Update()
        End If
        XTab.Delete(1, CurrLine)
        If nbList > 0 Then
            If CurrLine > 0 Then
                List.Bookmark = CurrLine - 1
            Else
                List.Bookmark = 0
            End If
        End If

        List.Refresh()
        UpdateContext()
        Modify = True
        ModifyImports = True
L0:
    End Sub
	Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
		UpdateContext()
	End Sub

    ''' <summary>
    ''' Opens the import of the current row and then refreshes that row from the import, so a
    ''' changed label shows at once; a failed lookup shows the error.
    ''' </summary>
    Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        '** Act attached the double-click on a list's item
        '* Find the corresponding import
        '* Show the selected import
        '*------------------------------------------------------------
        Dim Import As New GGImport.GImport
        Dim codeImport As New GBasic.GBString
        Dim Provided As Boolean

        If nbList > 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            codeImport.Value = XTab.Value(List.Bookmark, CCODE)
            Provided = Import.Find(GGIMPI.Cashier.CompanyCode, codeImport)
            If Provided Then
                Import.Show(Me)
                FillRow(CShort(List.Bookmark), Import)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not Provided Then
                GErrorMessage.Display(GGIMPI.Error)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Moves the current import one place down by swapping it with the next row; the cursor follows
    ''' it. UpdateContext enables this button only when the current row is not the last.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
        '** Act attached to clicking the down button
        '* Swap values between current and next line
        '*------------------------------------------------------------
        Dim lineA As Short
        Dim lineB As Short

        lineA = List.Bookmark
        lineB = lineA + 1
        Permut(lineA, lineB)
        List.Bookmark = lineA + 1
        List.Refresh()
        Modify = True
    End Sub
	''' <summary>
	''' Moves the current import one place up by swapping it with the previous row; the cursor
	''' follows it.
	''' </summary>
	Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
		'** Act attached to clicking the up button
		'* Swap values between current and previous line
		'*------------------------------------------------------------
		Dim lineA As Short
        Dim lineB As Short
        lineB = List.Bookmark
        lineA = lineB - 1
		Permut(lineA, lineB)
        List.Bookmark = lineB - 1
        List.Refresh()
        Modify = True
	End Sub
    ''' <summary>
    ''' Swaps both the code and the label of two rows, so each row stays a matching pair.
    ''' </summary>
    Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)

        Dim Txt As String

        Txt = XTab.Value(lineA, CCODE)
        XTab.Value(lineA, CCODE) = XTab.Value(lineB, CCODE)
        XTab.Value(lineB, CCODE) = Txt
        Txt = XTab.Value(lineA, CLABEL)
        XTab.Value(lineA, CLABEL) = XTab.Value(lineB, CLABEL)
        XTab.Value(lineB, CLABEL) = Txt

    End Sub

	''' <summary>
	''' Lists the archive subfolders whose upper-cased prefix equals Batch.Code &amp; "-", keeps the
	''' part after that prefix (for code "B1", folder "B1-xyz" gives "xyz"), and adds one root node
	''' per folder, walking lstSorted from its last item to its first.
	''' </summary>
	Private Sub LoadlstHistory()
		'** Load treeView with the list of the import already done
		'* List the sub-directories of the archive path
		'*------------------------------------------------------------

		Dim ArchivePath As String = ""
        Dim DirSearch As New GDirectory
        Dim Provided As Boolean
        Dim k As Short
        Dim nodeDate As System.Windows.Forms.TreeNode

		' The existing sub folder contained information History
		lstSorted.Items.Clear()
		TreeHisto.Nodes.Clear()

        ' The folder is read from the text box, so history follows the path shown even before it
        ' is saved.
        DirSearch.Root = txtArchivePath.Text

        Provided = DirSearch.FindFirstSubDirectoryWithoutPath(ArchivePath)
        While Provided
            If UCase(Mid(ArchivePath, 1, Len(Batch.Code.Value) + 1)) = Batch.Code.Value & "-" Then
                lstSorted.Items.Add(Mid(ArchivePath, 2 + Len(Batch.Code.Value)))
            End If
            Provided = DirSearch.FindNextSubDirectoryWithoutPath(ArchivePath)
        End While

        For k = lstSorted.Items.Count - 1 To 0 Step -1
            nodeDate = New System.Windows.Forms.TreeNode
            nodeDate.Text = MBatch.DirToDate(VB6.GetItemString(lstSorted, k), Space(3))
            ' The tag keeps the raw folder suffix for building paths later, while the node text is
            ' the value formatted by DirToDate.
            nodeDate.Tag = VB6.GetItemString(lstSorted, k)
            nodeDate.ImageIndex = picHistory
            nodeDate.SelectedImageIndex = nodeDate.ImageIndex
            TreeHisto.Nodes.Add(nodeDate)
        Next k

	End Sub
	''' <summary>
	''' Fills the selected date node with its folder's files, once only: a node that already has
	''' children is skipped, so selecting it again adds no duplicates.
	''' </summary>
	Private Sub LoadHistoryFiles()
		'** Load the archived files of the selected history date
		'*------------------------------------------------------------

        Dim historyDate As System.Windows.Forms.TreeNode
        Dim nodeFile As System.Windows.Forms.TreeNode
        Dim fileSearch As New GBasic.GBasicFile
        Dim FileDir As New GBasic.GDirectory
        Dim FileName As String
        If TreeHisto.SelectedNode.GetNodeCount(False) = 0 Then
            historyDate = TreeHisto.SelectedNode
            ' The folder is rebuilt as archive path \ code-suffix, the same form LoadlstHistory
            ' matched.
            FileDir.Root = txtArchivePath.Text & "\" & Batch.Code.Value & "-" & historyDate.Tag
            fileSearch = FileDir.FindFirstFile("*.*")
            Do While Not (fileSearch Is Nothing)
                nodeFile = New System.Windows.Forms.TreeNode
                FileName = fileSearch.GetName
                ' The three known file names get their own type label and icon; any other file
                ' gets the message for type 0 and the picFileImp icon.
                Select Case FileName
                    Case "Trace.txt"
                        nodeFile.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMessage.FindMessage(EGGIMPDomain.EGGIMPDHistoFileType, EFileType.EHFTTrace))
                        ' File node tags hold suffix\filename, which TreeHisto_DoubleClick appends
                        ' to archive path \ code-.
                        nodeFile.Tag = TreeHisto.SelectedNode.Tag & "\Trace.txt"
                        nodeFile.ImageIndex = picTrace
                        historyDate.Nodes.Add(nodeFile)
                    Case "Summary.html"
                        nodeFile.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMessage.FindMessage(EGGIMPDomain.EGGIMPDHistoFileType, EFileType.EHFTSummary))
                        nodeFile.Tag = TreeHisto.SelectedNode.Tag & "\Summary.html"
                        nodeFile.ImageIndex = picSummary
                        historyDate.Nodes.Add(nodeFile)
                    Case "DataReport.xml"
                        nodeFile.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMessage.FindMessage(EGGIMPDomain.EGGIMPDHistoFileType, EFileType.EHFTDataReport))
                        nodeFile.Tag = TreeHisto.SelectedNode.Tag & "\DataReport.xml"
                        nodeFile.ImageIndex = picDataReport
                        historyDate.Nodes.Add(nodeFile)
                    Case Else
                        nodeFile.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMessage.FindMessage(EGGIMPDomain.EGGIMPDHistoFileType, 0))
                        nodeFile.Tag = TreeHisto.SelectedNode.Tag & "\" & fileSearch.GetName
                        nodeFile.ImageIndex = picFileImp
                        historyDate.Nodes.Add(nodeFile)
                End Select
                nodeFile.SelectedImageIndex = nodeFile.ImageIndex

                fileSearch = FileDir.FindNextFile()
            Loop
        End If
    End Sub


	''' <summary>
	''' After confirmation, clears the batch's archive history from the folder shown in the text
	''' box, then reloads the history list.
	''' </summary>
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		' Clear the history of batch
		Dim BatchArchivePath As String
		If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.QUESTION) = vbYes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			' Call clear archive module
			BatchArchivePath = Batch.ArchivePath.Value
			Batch.ArchivePath.Value = txtArchivePath.Text
            MBatch.ClearHistory(Batch)
            Batch.ArchivePath.Value = BatchArchivePath

            LoadlstHistory()
            UpdateContext()
            Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub

    ''' <summary>
    ''' Asks for confirmation only when there are changes and the user may update; answering no
    ''' cancels the close.
    ''' </summary>
    Private Sub frmBatch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Modify And AllowUpd Then
            If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.OKCancel) = VB.vbNo Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        cmbCulture.Dispose()
    End Sub

    ''' <summary>
    ''' Any change in the archived types list counts as a modification.
    ''' </summary>
    Private Sub TreeContent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeContent.SelectedIndexChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' Opens a file node (one with a parent) at archive path \ code-tag; date nodes are ignored,
    ''' and any exception, such as having no selected node, is swallowed.
    ''' </summary>
    Private Sub TreeHisto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeHisto.DoubleClick
        Try
            Dim treeItem As System.Windows.Forms.TreeNode
            treeItem = TreeHisto.SelectedNode
            If TreeHisto.SelectedNode.Parent IsNot Nothing Then
                DisplayFile(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & treeItem.Tag)
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Selecting a date node loads its files, collapses the other nodes, and expands this one.
    ''' </summary>
    Private Sub TreeHisto_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeHisto.AfterSelect
        If e.Node.Parent Is Nothing Then
            LoadHistoryFiles()
            TreeHisto.CollapseAll()
            e.Node.Expand()
        End If
    End Sub
    'Form initialisation part
    Private Sub LoadCmbCulture()
        Dim ic As System.Globalization.CultureInfo
        cmbCulture.Items.Clear()
        ' The empty first entry stands for no culture; FillBatch turns it into an empty culture
        ' name, and every culture known to .NET follows it.
        cmbCulture.Items.Add("")
        For Each ic In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)
            cmbCulture.Items.Add(ic)
        Next
    End Sub

    Private Sub cmbCulture_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCulture.SelectedIndexChanged
        Modify = True
    End Sub

    Private Sub cmbAtomicity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAtomicity.SelectedIndexChanged
        Modify = True
    End Sub

    Private Sub chkSimulation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSimulation.CheckedChanged

    End Sub
End Class

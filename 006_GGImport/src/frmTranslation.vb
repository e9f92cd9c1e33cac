' A Windows Forms dialog that creates or edits one translation record: a code, a label, a comment,
' a chosen reference info, and a grid of value-to-translated-value items. Init must hand in the
' GTranslation before the form loads, because Load reads its code to choose between create and
' edit mode. The grid shows the XTab array, and every change keeps three things in step:
' Translation.ItemList (1-based), XTab rows (0-based) and nbList. OK saves in one database
' transaction by writing the header, deleting every stored item and re-adding the current ones.
' The Modify flag tracks unsaved changes for the Closing prompt.
Option Strict Off
Option Explicit On

Imports GGCardSystem.GGSCGlobal
Imports GGCLient.GGCGlobal
Imports GSale.GSAGlobal
Imports GBASiccs.GBACSGlobal
Imports GSDControl.GSDCGlobal
Imports GGImportControl.GGIGlobal
Imports GUI.GUIGlobal
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Friend Class frmTranslation
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Record being edited, supplied by Init. Grid row r always corresponds to ItemList(r + 1).
	''' </summary>
	Private Translation As GTranslation
	''' <summary>
	''' Array bound to the grid, with rows 0 to nbList - 1 and the columns CVAL and CVALTRANS.
	''' </summary>
	Private XTab As New GUI.GXArray
	''' <summary>
	''' Row count shared by AddRow, cmdDelete and LoadGrid. It must match ItemList.Count, or FillRow
	''' reads the wrong item.
	''' </summary>
	Private nbList As Integer
	
	''' <summary>
	''' Column indexes used for both XTab and the grid. NBCOL is the column count, so Redim's upper
	''' column bound NBCOL - 1 is 1.
	''' </summary>
	Private Const CVAL As Short = 0
	Private Const CVALTRANS As Short = 1
	Private Const NBCOL As Short = 2
	
	''' <summary>
	''' True when the form opened with an empty code. cmdOK then calls AddNew instead of Update, and
	''' a reference info change resets the grid.
	''' </summary>
	Private GCreate As Boolean
	Private RefInfo As GRefInfo
    ''' <summary>
    ''' Set by every editing handler, cleared at the end of Load and after a successful save, and
    ''' read by Closing.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Taken from the cashier's "SIUpdate" permission. UpdateContext uses it to gate OK, Add, Edit,
    ''' Delete, the label and the grid.
    ''' </summary>
    Private AllowUpd As Boolean
    ''' <summary>
    ''' Set to True by LoadValueItems when the selected reference info has a lookup query.
    ''' </summary>
    Private ValTransLimited As Boolean

    Private Const TABPARAM As Short = 0
    Private Const TABCOMMENT As Short = 1

    ''' <summary>
    ''' Keeps UpdateContext idle while Load fills controls, because the TextChanged handlers fire
    ''' before the grid and RefInfo are ready.
    ''' </summary>
    Private frmLoaded As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the caller's object, so the saved changes are visible to the caller through it.
    ''' </summary>
    Public Sub Init(ByRef Translation As GTranslation)
        Me.Translation = Translation
    End Sub

    ''' <summary>
    ''' Fills captions and button texts from the message catalogs. The window title includes the
    ''' translation code.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = GGlobal.MMsg.GetObjectFormTitle(GDeclaration.EObjectName.EONTranslation, Translation.Code.Value)
        fraIdentification.Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMIdentification, False)
        lblCode.Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMCode, False)
        lblLabel.Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMLabel, False)
        lblRefInfo.Text = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONRefInfo, False)
        lblComment.Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment, False)

        List.Columns(CVAL).Caption = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMTransVal, True)
        List.Columns(CVALTRANS).Caption = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMTransValTrans, True)

        SSTab1.TabPages(TABCOMMENT).Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment, True)
        SSTab1.TabPages(TABPARAM).Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMParameters, True)

        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIcmdOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIcmdCancel)

        cmdAdd.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIcmdAdd)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIcmdDelete)
        cmdEdit.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIcmdEdit)
    End Sub

    ''' <summary>
    ''' Reopens the item editor in a loop: an item whose CompanyCode is non-empty after Show is
    ''' kept, appended to ItemList and mirrored at the end of the grid by AddRow. The loop repeats
    ''' only while the editor sets Edit to True and an item was kept. An empty CompanyCode ends the
    ''' loop without adding anything.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim TranslationItem As GTranslationItem
        Dim Edit As GBasic.GBBoolean

        Edit = New GBasic.GBBoolean

        Me.Cursor = Cursors.WaitCursor

        Do
            Edit.Value = False
            TranslationItem = New GTranslationItem
            TranslationItem.Show(RefInfo, Edit)

            If TranslationItem.CompanyCode.Value <> "" Then
                Translation.ItemList.Add(TranslationItem, Nothing, Nothing, Nothing)
                AddRow()
                Modify = True
            End If
        Loop Until Edit.Value = False Or TranslationItem.CompanyCode.Value = ""

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies ItemList item i + 1 into XTab row i, for example row 0 from item 1.
    ''' </summary>
    Private Sub FillRow(ByRef i As Short)
        Dim TranslationItem As GTranslationItem

        TranslationItem = New GTranslationItem

        TranslationItem = Translation.ItemList(i + 1)
        XTab.Value(i, CVAL) = TranslationItem.Val.Value
        XTab.Value(i, CVALTRANS) = TranslationItem.ValTrans.Value
    End Sub

    ''' <summary>
    ''' Grows nbList first, then the array. The first row needs Redim because the array can be
    ''' empty, and later rows are inserted at index nbList - 1, which appends them. Example: going
    ''' from 2 to 3 rows calls Insert(1, 2), then FillRow(2) reads ItemList(3). List.Update commits
    ''' any pending cell edit before the array changes shape.
    ''' </summary>
    Private Sub AddRow()
        nbList = nbList + 1
        If nbList <> 1 Then
            List.Update()
            XTab.Insert(1, nbList - 1)
        Else
            XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        End If

        FillRow(nbList - 1)
        List.Bookmark = nbList - 1

        List.Refresh()
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Removes the selected row i from ItemList (at i + 1) and from XTab. The selection then moves
    ''' to the row above, or stays on row 0 when the first row went. Example: with 3 rows, deleting
    ''' i = 2 removes item 3 and selects row 1. Any error jumps to L0 and skips the remaining steps,
    ''' including setting Modify.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim i As Short

        On Error GoTo L0

        i = List.Bookmark()

        nbList = nbList - 1

        If nbList <> 0 Then
            List.Update()
        End If

        Translation.ItemList.Remove(i + 1)

        XTab.Delete(1, i)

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

L0: 
    End Sub

    ''' <summary>
    ''' Opens the editor on the selected item without an Edit flag. The row is refreshed and Modify
    ''' set only when the item reports Modified.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        Dim i As Short
        Dim TranslationItem As GTranslationItem

        Me.Cursor = Cursors.WaitCursor

        i = List.Bookmark()

        TranslationItem = Translation.ItemList.Item(i + 1)

        TranslationItem.Show(RefInfo, Nothing)
        If TranslationItem.Modified Then
            FillRow(i)
            List.Refresh()
            Modify = True
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads the reference infos allowed for translation and preselects the first one (1-based)
    ''' when none is chosen yet. Setting txtRefInfo.Text then triggers txtRefInfo_TextChanged, which
    ''' resets the grid in create mode.
    ''' </summary>
    Private Sub cmdSelectRefInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectRefInfo.Click
        Dim ColRefInfo As GCollectionGRefInfo

        ColRefInfo = New GCollectionGRefInfo

        Me.Cursor = Cursors.WaitCursor

        GGlobal.MRefInfo.GetListForTranslation(ColRefInfo)

        If RefInfo.Code = GDeclaration.ERefInfoCode.ERICNone Then RefInfo.Code = ColRefInfo.Item(1).Code
        RefInfo.Choose(ColRefInfo)

        txtRefInfo.Text = RefInfo.Label

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' When nothing changed, closes without touching the database. Otherwise it saves the header,
    ''' then replaces all stored items with the current ItemList. Each item is stamped with the
    ''' company and the translation code, and the loop stops at the first failure. EndTransaction
    ''' receives the overall outcome even when BeginTransaction failed. Modify is cleared before
    ''' Close so Closing does not prompt; on failure the error is shown and the form stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim ok As Boolean
        Dim TranslationItem As GTranslationItem

        ok = True

        List.Update()

        If Modify = True Then
            ok = GGlobal.MDB.BeginTransaction
            If ok Then
                Me.Translation.Label.Value = txtLabel.Text
                Me.Translation.Comment.Value = txtComment.Text

                ' In create mode, company, reference info and code are set only now, just before
                ' AddNew.
                If Me.GCreate Then
                    Me.Translation.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
                    Me.Translation.RefInfo_Code = CType(RefInfo.Code, GDeclaration.ERefInfoCode)
                    Me.Translation.Code.Value = mskCode.Text
                    ok = Me.Translation.AddNew(False)
                Else
                    ok = Me.Translation.Update(False)
                End If
            End If

            If ok Then ok = GGlobal.MTranslationItem.DeleteAllItemFromTranslation(Me.Translation, False)

            If ok Then
                For Each TranslationItem In Me.Translation.ItemList
                    TranslationItem.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
                    TranslationItem.Translation_Code.Value = Me.Translation.Code.Value
                    ok = GGlobal.MTranslationItem.AddNew(TranslationItem, False)
                    If ok = False Then Exit For
                Next TranslationItem
            End If

            GGlobal.MDB.EndTransaction(ok)
        End If

        If ok Then
            Modify = False
            Me.Close()
        Else
            GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The order of steps matters. RefInfo is built before anything triggers UpdateContext, and
    ''' frmLoaded stays False until the grid and captions exist. When the stored reference info is
    ''' found, it is shown and locked. Create mode hides the code label and empties the item list.
    ''' Edit mode loads the items from storage into a fresh array. Modify is cleared at the end
    ''' because filling the text boxes set it.
    ''' </summary>
    Private Sub frmTranslation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        frmLoaded = False

        RefInfo = New GRefInfo
        ' An empty code means a new translation.
        GCreate = Translation.Code.Value = ""

        AllowUpd = GGlobal.GGIMPI.Cashier.Allow("SIUpdate")

        If RefInfo.Find(Translation.RefInfo_Code) Then
            txtRefInfo.Text = RefInfo.Label
            setRefInfoEnabled(False)
        End If

        If Me.GCreate Then
            lblCodeValue.Visible = False
            ResetGrid()
        Else
            mskCode.Visible = False
            lblCodeValue.Text = Translation.Code.Value

            txtLabel.Text = Translation.Label.Value
            txtComment.Text = Translation.Comment.Value

            Translation.FindAllItem()

            XTab = New GUI.GXArray
            nbList = 0
        End If

        InitGrid()
        LoadGrid()

        LoadMessage()

        frmLoaded = True

        UpdateContext()
        Modify = False
        ' The form cannot shrink below its loaded size.
        Me.MinimumSize = Me.Size
    End Sub

    Private Sub setRefInfoEnabled(ByRef enabled_Renamed As Boolean)
        txtRefInfo.Enabled = enabled_Renamed
        cmdSelectRefInfo.Enabled = enabled_Renamed
        GUIGUIGlobal_definst.GU.SetEnabled(txtRefInfo, enabled_Renamed)
    End Sub

    ''' <summary>
    ''' Checks the required fields: the code (only in create mode), the label and the reference
    ''' info. Because And evaluates every term, each IsFieldValid call runs even after an earlier
    ''' failure, so every label gets its state. Edit and Delete need at least one row, and Add needs
    ''' a chosen reference info (nonzero code).
    ''' </summary>
    Private Sub UpdateContext()
        Dim ok As Boolean

        If Me.frmLoaded = False Then Exit Sub

        ok = True
        ok = ok And GUIGUIGlobal_definst.GU.IsFieldValid(Not (Me.GCreate And mskCode.Text = ""), lblCode)
        ok = ok And GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)
        ok = ok And GUIGUIGlobal_definst.GU.IsFieldValid(txtRefInfo.Text <> "", lblRefInfo)

        cmdOK.Enabled = ok And AllowUpd
        cmdEdit.Enabled = (nbList > 0) And AllowUpd
        cmdDelete.Enabled = (nbList > 0) And AllowUpd
        cmdAdd.Enabled = AllowUpd And CInt(RefInfo.Code) <> 0

        txtLabel.Enabled = AllowUpd
        List.Enabled = AllowUpd
    End Sub

    ''' <summary>
    ''' Both columns are locked, so values change only through the item editor. FetchStyle makes
    ''' List_FetchCellStyle run for their cells.
    ''' </summary>
    Private Sub InitGrid()
        GUI.GTDBGrid.SetFlatStyle(List)

        LoadValueItems()

        List.Splits(0).DisplayColumns(CVALTRANS).AllowSizing = False

        List.Splits(0).DisplayColumns(CVAL).Locked = True
        List.Splits(0).DisplayColumns(CVALTRANS).Locked = True

        List.Splits(0).DisplayColumns(CVAL).FetchStyle = True
        List.Splits(0).DisplayColumns(CVALTRANS).FetchStyle = True
    End Sub

    ''' <summary>
    ''' Discards all items. A Redim with upper row bound -1 leaves an empty two-column array, which
    ''' is then bound to the grid.
    ''' </summary>
    Private Sub ResetGrid()
        Translation.ItemList = New GCollectionGTranslationItem
        nbList = 0

        XTab = New GUI.GXArray
        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)

        XTab.BindToGrid(List)
    End Sub

    ''' <summary>
    ''' Sizes the array to ItemList.Count, binds it, then fills each row. In create mode the list is
    ''' empty, so there are no rows.
    ''' </summary>
    Private Sub LoadGrid()
        Dim i As Short

        nbList = Translation.ItemList.Count
        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)

        XTab.BindToGrid(List)

        For i = 1 To Translation.ItemList.Count
            FillRow(i - 1)
        Next i
    End Sub

    ''' <summary>
    ''' Gives the "&lt;DEFAULT&gt;" catch-all value, added by LoadValueItems, a control-coloured
    ''' cell in the value column.
    ''' </summary>
    Private Sub List_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles List.FetchCellStyle
        If eventArgs.Col = 0 And XTab.Value(eventArgs.Row, 0) = "<DEFAULT>" Then
            eventArgs.CellStyle.Reset()
            eventArgs.CellStyle.ForeColor = Color.Black
            eventArgs.CellStyle.BackColor = SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Double-click edits the row only when editing is allowed.
    ''' </summary>
    Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        If cmdEdit.Enabled Then
            cmdEdit_Click(cmdEdit, New System.EventArgs())
        End If
    End Sub

    Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
        UpdateContext()
    End Sub

    Private Sub List_AfterUpdate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.AfterUpdate
        Modify = True
    End Sub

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

    Private Sub chkTranslateFromRef_Click()
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' On the parameters tab, Enter triggers Edit; on the comment tab, Enter triggers OK.
    ''' </summary>
    Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        Static lastTabNumber As Short = SSTab1.SelectedIndex
        Select Case SSTab1.SelectedIndex
            Case TABPARAM
                GUIGUIGlobal_definst.GU.SetFocus(cmdEdit)
                Microsoft.VisualBasic.Compatibility.VB6.SetDefault(cmdEdit, True)

            Case TABCOMMENT
                GUIGUIGlobal_definst.GU.SetFocus(txtComment)
                Microsoft.VisualBasic.Compatibility.VB6.SetDefault(cmdOK, True)
        End Select
        lastTabNumber = SSTab1.SelectedIndex
    End Sub

    Private Sub txtRefInfo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.DoubleClick
        If cmdSelectRefInfo.Enabled Then
            cmdSelectRefInfo_Click(cmdSelectRefInfo, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Copies the reference info text into an empty label. In create mode, a new reference info
    ''' makes the existing items meaningless, so the grid is emptied and its value lists are rebuilt
    ''' for the new type.
    ''' </summary>
    Private Sub txtRefInfo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.TextChanged
        If txtLabel.Text = "" Then txtLabel.Text = txtRefInfo.Text
        If GCreate Then
            ResetGrid()
            Me.Refresh()

            LoadValueItems()

            List.Refresh()
        End If
        UpdateContext()
        Modify = True
    End Sub

    ''' <summary>
    ''' Builds the translated-value column's lookup so stored codes display as labels (Translate =
    ''' True). The possible sources are query rows (SCode shown as SLabel), sale operation type
    ''' messages for the validity reason, 1 and 0 as Yes and No for booleans, and M and F for member
    ''' gender. These sources are independent, so more than one can apply. The value column gets
    ''' only the "&lt;DEFAULT&gt;" entry, shown as the "other value" message.
    ''' </summary>
    Private Sub LoadValueItems()
        Dim ValueItem As C1.Win.C1TrueDBGrid.ValueItem
        Dim Rq As String
        Dim RSRefInfo As GBasic.GMDBResultSet
        Dim Found As Boolean
        Dim Spy As Object
        Dim Message As GBasic.GMessage

        RSRefInfo = Nothing
        Spy = Nothing
        Message = New GBasic.GMessage()

        ' Returns the lookup query for the chosen reference info and sets Spy to the object that
        ' runs it. An empty query means there is no list.
        Rq = GGlobal.MRefInfo.GetListQuery(CType(RefInfo.Code, GDeclaration.ERefInfoCode), Spy)
        ValTransLimited = Rq <> ""

        With List.Columns(1).ValueItems
            .Values.Clear()
            .Translate = True

            If ValTransLimited Then
                Found = Spy.ExecuteQueryWithResultNoNbr(Rq, RSRefInfo)
                If Found Then
                    While Not RSRefInfo.EOF
                        ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                        ValueItem.Value = CStr(RSRefInfo.rdoColumns("SCode").Value)
                        ValueItem.DisplayValue = RSRefInfo.rdoColumns("SLabel").Value
                        .Values.Add(ValueItem)
                        RSRefInfo.MoveNext()
                    End While
                End If
                ' The result set is closed whether or not rows were found.
                If Not RSRefInfo Is Nothing Then RSRefInfo.Close()
            End If

            '-- Load Ref Table
            If RefInfo.Code = GDeclaration.ERefInfoCode.ERICSaleCodeValidityReason Then
                Found = GGlobal.MMessage.FindFirstMessage(EGGIMPDomain.EGGIMPDSaleOperationType, Message)
                While Found
                    ValueItem = New C1.Win.C1TrueDBGrid.ValueItem()
                    ValueItem.Value = CStr(Message.Code)
                    ValueItem.DisplayValue = Message.Message
                    .Values.Add(ValueItem)
                    Found = GGlobal.MMessage.FindNextMessage(Message)
                End While
            End If

            If RefInfo.DataType = EDataType.EDBoolean Then
                ValueItem = New C1.Win.C1TrueDBGrid.ValueItem()
                ValueItem.Value = CStr(1)
                ValueItem.DisplayValue = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIYes))
                .Values.Add(ValueItem)
                ValueItem = New C1.Win.C1TrueDBGrid.ValueItem()
                ValueItem.Value = CStr(0)
                ValueItem.DisplayValue = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUINo))
                .Values.Add(ValueItem)
            End If

            If RefInfo.Code = GDeclaration.ERefInfoCode.ERICMemberGender Then
                ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                ValueItem.Value = "M"
                ValueItem.DisplayValue = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMMan, False)
                .Values.Add(ValueItem)

                ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                ValueItem.Value = "F"
                ValueItem.DisplayValue = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMWoman, False)
                .Values.Add(ValueItem)
            End If
        End With

        With List.Columns(0).ValueItems
            .Values.Clear()
            .Translate = True

            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = "<DEFAULT>"
            ValueItem.DisplayValue = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMOtherValue, False))
            .Values.Add(ValueItem)
        End With
    End Sub

    ''' <summary>
    ''' With unsaved changes, answering No keeps the form open and any other answer lets it close.
    ''' This also runs after cmdCancel.
    ''' </summary>
    Private Sub frmTranslation_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.Modify Then

            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.YesNoCancel) = vbNo Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class

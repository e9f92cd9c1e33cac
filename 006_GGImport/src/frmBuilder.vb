' Edits one builder: its code, label and comment, plus an ordered list of builder items shown in a
' grid bound to the XTab string array. Init must hand over the builder before the form loads; an
' empty code means create mode, otherwise the existing items are read first. Adding, editing,
' deleting and reordering change both Builder.ItemList, which is 1-based, and XTab, which is
' 0-based, so row i always shows item i+1 and NumOrder follows the position. Every change sets
' Modify; OK writes header and items inside one database transaction, and closing with unsaved
' changes asks for confirmation.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmBuilder
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by Init; its ItemList is mirrored row for row in XTab, so grid row i shows item i+1.
    ''' </summary>
    Private Builder As GBuilder
    ''' <summary>
    ''' True when the builder had no code at load; the code is then typed in mskCode and the builder
    ''' is saved with AddNew instead of Update.
    ''' </summary>
    Private GCreate As Boolean
    ''' <summary>
    ''' Set by any edit; OK saves only when it is set, and closing prompts only when it is set.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Cashier permission "SIUpdate"; it gates every editing button, the OK button and the close
    ''' prompt.
    ''' </summary>
    Private AllowUpd As Boolean
    ''' <summary>
    ''' Number of grid rows; it is kept equal to ItemList.Count after each add and delete.
    ''' </summary>
    Private nbList As Short
    ''' <summary>
    ''' Two-dimensional string array bound to the grid, with one row per item and the three columns
    ''' indexed by the constants below.
    ''' </summary>
    Private XTab As New GUI.GXArray
    Private Const CNUMORDER As Short = 0
    Private Const CITEMTYPE As Short = 1
    Private Const CVALUE As Short = 2
    Private Const NBCOL As Short = 3
    Private Const TABPARAM As Short = 0
    Private Const TABCOMMENT As Short = 1
    ''' <summary>
    ''' The title includes the builder code, which is still empty in create mode.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = MMsg.GetObjectFormTitle(GDeclaration.EObjectName.EONBuilder, Builder.Code.Value)
        List.Columns(1).Caption = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPType, True)
        List.Columns(2).Caption = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPConstValue, True)
        fraIdentification.Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMIdentification)
        lblCode.Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMCode)
        lblLabel.Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMLabel)
        lblComment.Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment)
        SSTab1.TabPages(TABCOMMENT).Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment, True)
        SSTab1.TabPages(TABPARAM).Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMParameters, True)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIMCmdOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIMCmdCancel)
        cmdEdit.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIMCmdModify)
        cmdAdd.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIMCmdAdd)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIMCmdDelete)
        lblMove.Text = MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMMoveItem)
    End Sub
    ''' <summary>
    ''' Only the reference is stored, so all edits made on the form change the caller's builder
    ''' object.
    ''' </summary>
    Public Sub Init(ByRef pBuilder As GBuilder)
        Builder = pBuilder
    End Sub
    ''' <summary>
    ''' The new item takes the next order number (3 rows give NumOrder 4) and starts as a constant
    ''' value. It is kept only if its CompanyCode is non-empty after Show returns; otherwise nothing
    ''' changes.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim tmpBuilderItem As New GBuilderItem

        tmpBuilderItem.NumOrder = nbList + 1
        tmpBuilderItem.ItemType = GDeclaration.EBuilderItemType.EBITConstValue
        tmpBuilderItem.Builder_Code.Value = Builder.Code.Value
        tmpBuilderItem.Show()
        If tmpBuilderItem.CompanyCode.Value <> "" Then
            Builder.ItemList.Add(tmpBuilderItem)
            AddRow()
            Modify = True
        End If
    End Sub
	''' <summary>
	''' Appends the grid row for the last item of ItemList, so the item must already be added. The
	''' first row creates the array with Redim; later rows insert one row at index nbList-1.
	''' </summary>
	Private Sub AddRow()
		nbList = nbList + 1
		If nbList <> 1 Then
            List.Update()
			XTab.Insert(1, nbList - 1)
		Else
			XTab.Redim(0, nbList - 1, 0, 2)
		End If
		FillRow(nbList - 1)
		List.Bookmark = nbList - 1
		List.Refresh()
		UpdateContext()
	End Sub
    ''' <summary>
    ''' Row i is read from item i+1 because ItemList is 1-based; NumOrder is shown with two digits,
    ''' so 7 becomes "07".
    ''' </summary>
    Private Sub FillRow(ByRef i As Short)
        Dim listItem As New GBuilderItem

        listItem = Builder.ItemList.Item(i + 1)
        XTab.Value(i, CNUMORDER) = VB6.Format(listItem.NumOrder, "00")
        XTab.Value(i, CITEMTYPE) = MMessage.FindMessage(EGGIMPDomain.EGGIMPDBuilderItemType, listItem.ItemType)
        XTab.Value(i, CVALUE) = GetParamList(listItem)
    End Sub
    ''' <summary>
    ''' Builds the grid summary as space-separated "name=value" pairs chosen by item type. For
    ''' example, a counter with value 1, step 2 and no format gives "&lt;value&gt;=1
    ''' &lt;step&gt;=2". FieldX reuses CounterValue as the field number, and unknown types give an
    ''' empty string.
    ''' </summary>
    Private Function GetParamList(ByRef builderItem As GBuilderItem) As String
        Dim output As String

        output = ""
        Select Case builderItem.ItemType
            Case GDeclaration.EBuilderItemType.EBITConstValue
                output = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPConstValue, True) & "=" & builderItem.ConstValue.Value
            Case GDeclaration.EBuilderItemType.EBITCounter
                output = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPConstValue, True) & "=" & builderItem.CounterValue
                output = output & " " & MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPVCounterStep, True) & "=" & builderItem.CounterStep
                If builderItem.CounterFormat.Value <> "" Then
                    output = output & " " & MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPCounterFormat, True) & "=" & builderItem.CounterFormat.Value
                End If
            Case GDeclaration.EBuilderItemType.EBITFieldX
                output = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPFieldNumber, True) & "=" & builderItem.CounterValue
                output = output & " " & GetParamPartialList(builderItem)
            Case GDeclaration.EBuilderItemType.EBITFieldLinked, GDeclaration.EBuilderItemType.EBITFilePrefix
                output = GetParamPartialList(builderItem)
            Case GDeclaration.EBuilderItemType.EBITNow
                If builderItem.CounterFormat.Value <> "" Then
                    output = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPCounterFormat, True) & "=" & builderItem.CounterFormat.Value
                End If
                ' In the Now case each of format and offset is optional; the IIf adds a separating
                ' space only when something is already written.
                If builderItem.CounterStep <> 0 Then
                    output = output & IIf(output = "", "", " ") & MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPOffset, True) & "=" & builderItem.CounterStep
                End If
            Case GDeclaration.EBuilderItemType.EBITClientCode, GDeclaration.EBuilderItemType.EBITOrderCode, GDeclaration.EBuilderItemType.EBITFamilyCode, GDeclaration.EBuilderItemType.EBITPaymentOrderCode
                output = MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPCashDesk, True) & "=" & builderItem.ConstValue.Value
            Case Else
                output = ""
        End Select
        GetParamList = output
    End Function
    ''' <summary>
    ''' Each of first, last and count is added only when non-zero, and Trim removes the leading
    ''' space; all three zero give an empty string.
    ''' </summary>
    Private Function GetParamPartialList(ByRef builderItem As GBuilderItem) As String
        Dim output As String

        output = ""
        If builderItem.FirstPartial <> 0 Then
            output = output & " " & MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPFirstPartial, True) & "=" & builderItem.FirstPartial
        End If
        If builderItem.LastPartial <> 0 Then
            output = output & " " & MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPLastPartial, True) & "=" & builderItem.LastPartial
        End If
        If builderItem.NbPartial <> 0 Then
            output = output & " " & MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPNbPartial, True) & "=" & builderItem.NbPartial
        End If
        GetParamPartialList = Trim(output)
    End Function
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
    ''' <summary>
    ''' Nothing is written when Modify is false, and the form then just closes. In create mode the
    ''' code and the current cashier's company are set before AddNew. The items are saved
    ''' afterwards, and EndTransaction receives the final status.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim OK As Boolean

        OK = True

        If Modify Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            OK = MDB.BeginTransaction
            If OK Then
                Builder.Label.Value = txtLabel.Text
                Builder.Comment.Value = txtComment.Text
                If GCreate Then
                    Builder.Code.Value = mskCode.Text
                    Builder.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
                    OK = Builder.AddNew(False)
                Else
                    OK = Builder.Update(False)
                End If
                OK = Builder.SaveAllItem(False)

                MDB.EndTransaction(OK)
                Cursor = System.Windows.Forms.Cursors.Default
            End If
        End If
        If OK Then
            ' Cleared before Close so the Closing handler does not ask about unsaved changes.
            Modify = False
            Me.Close()
        Else
            ' On failure the form stays open and shows the stored error.
            GUI.GErrorMessage.Display(GGIMPI.Error, True)
        End If
    End Sub
    ''' <summary>
    ''' The mode is decided by the empty code. In edit mode the items are loaded before LoadGrid
    ''' fills the array, and InitGrid binds the grid only after the array is filled.
    ''' </summary>
    Private Sub frmBuilder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim OK As Boolean

        nbList = 0
        OK = True
        GCreate = (Builder.Code.Value = "")

        AllowUpd = GGIMPI.Cashier.Allow("SIUpdate")
        If GCreate Then
            lblCodeValue.Visible = False
        Else
            mskCode.Visible = False
            OK = Builder.GetAllItem
            lblCodeValue.Text = Builder.Code.Value
            txtLabel.Text = Builder.Label.Value
            txtComment.Text = Builder.Comment.Value
        End If
        LoadGrid()
        LoadMessage()
        InitGrid()
        Me.UpdateContext()
        ' The size after loading becomes the smallest size the user can shrink the form to.
        Me.MinimumSize = Me.Size
        ' Filling txtLabel and txtComment above raised TextChanged and set Modify, so it is reset
        ' here.
        Modify = False
        If Not OK Then
            GUI.GErrorMessage.Display(GGIMPI.Error, True)
        End If
    End Sub
    ''' <summary>
    ''' OK is enabled only when a code has been typed in create mode, the label is non-empty and
    ''' updates are permitted. Up is disabled on row 0 and Down on row nbList-1; with 3 rows and
    ''' bookmark 2, Up is enabled and Down is not.
    ''' </summary>
    Private Sub UpdateContext()
        Dim OK As Boolean

        OK = True
        OK = OK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
        OK = OK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)
        cmdOK.Enabled = OK And AllowUpd

        ' With no current row the bookmark is DBNull, and Up and Down keep their previous state.
        If Not IsDBNull(List.Bookmark) Then
            cmdUp.Enabled = List.Bookmark > 0 And AllowUpd
            cmdDown.Enabled = List.Bookmark < nbList - 1 And AllowUpd
        End If

        cmdEdit.Enabled = List.VisibleRows > 0 And AllowUpd
        cmdDelete.Enabled = List.VisibleRows > 0 And AllowUpd
        cmdAdd.Enabled = AllowUpd
    End Sub
	''' <summary>
	''' Makes Edit the default button while the grid has focus, so Enter edits the current row; any
	''' error is ignored.
	''' </summary>
	Private Sub List_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.Enter
		On Error Resume Next
		VB6.SetDefault(cmdEdit, True)
	End Sub
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
		' The comment is not a required field, so the button state is not rechecked here.
		Modify = True
	End Sub
	Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
		Modify = True
		UpdateContext()
    End Sub
    ''' <summary>
    ''' Moves focus to the main control of the newly selected tab.
    ''' </summary>
    Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        Static Previous As Short = SSTab1.SelectedIndex

        Select Case SSTab1.SelectedIndex
            Case TABPARAM
                UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(cmdEdit)
            Case TABCOMMENT
                UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(txtComment)
        End Select
        Previous = SSTab1.SelectedIndex
    End Sub
    ''' <summary>
    ''' FetchStyle on column 0 makes FetchCellStyle fire for the order-number column, which is then
    ''' painted black on the control colour.
    ''' </summary>
    Private Sub InitGrid()
        GUI.GTDBGrid.SetFlatStyle(List)
        XTab.BindToGrid(List)
        List.Splits.Item(0).DisplayColumns.Item(2).AllowSizing = False
        List.Splits.Item(0).DisplayColumns.Item(0).FetchStyle = True
        List.Splits.Item(0).DisplayColumns.Item(0).Width = 20
        List.Splits.Item(0).DisplayColumns.Item(1).Width = 167
        List.Splits.Item(0).DisplayColumns.Item(2).Width = 120
    End Sub
    ''' <summary>
    ''' Sizes the array to the item count and fills row i-1 from item i.
    ''' </summary>
    Private Sub LoadGrid()
        nbList = Builder.ItemList.Count
        XTab.Redim(0, nbList - 1, 0, 2)
        For i As Short = 1 To nbList
            FillRow(i - 1)
        Next
    End Sub
    ''' <summary>
    ''' Double-click edits only when Edit is enabled, which needs rows and permission.
    ''' </summary>
    Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        If cmdEdit.Enabled Then
            Me.cmdEdit_Click(cmdEdit, New System.EventArgs())
        End If
    End Sub
    Private Sub List_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles List.FetchCellStyle
        eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
        eventArgs.CellStyle.BackColor = System.Drawing.SystemColors.Control
    End Sub
	''' <summary>
	''' Swaps the current row with the next one, and the bookmark follows the moved item; this
	''' relies on Down being disabled on the last row.
	''' </summary>
	Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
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
	''' Permut is always given the lower index first, so here the previous row comes first.
	''' </summary>
	Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
		Dim lineA As Short
		Dim lineB As Short

        lineA = List.Bookmark
        lineB = lineA - 1
		Permut(lineB, lineA)
		List.Bookmark = lineA - 1
		List.Refresh()
		Modify = True
    End Sub
    ''' <summary>
    ''' lineA must be the row just above lineB. Only the type and value columns are swapped, because
    ''' order numbers stay with the position. Example: lineA=0, lineB=1 sets item 1 to NumOrder 2
    ''' and item 2 to NumOrder 1, then removes item 2 and re-adds it ahead of position 1, giving the
    ''' order [old 2, old 1].
    ''' </summary>
    Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)
        Dim j As Short
        Dim buffer As String

        For j = CNUMORDER To NBCOL - 1
            If j <> CNUMORDER Then
                buffer = XTab.Value(lineA, j)
                XTab.Value(lineA, j) = XTab.Value(lineB, j)
                XTab.Value(lineB, j) = buffer
            End If
        Next
        Builder.ItemList(lineA + 1).NumOrder = lineB + 1
        Builder.ItemList(lineB + 1).NumOrder = lineA + 1
        Dim tmp As GBuilderItem = Builder.ItemList(lineB + 1)
        Builder.ItemList.Remove(lineB + 1)
        Builder.ItemList.Add(tmp, , lineA + 1)
    End Sub
    ''' <summary>
    ''' The selected item is edited in place through its own dialog; the grid row is rebuilt only
    ''' when the item reports a change.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        Dim i As Short
        Dim TBuilderItem As GBuilderItem

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        i = List.Bookmark
        TBuilderItem = Builder.ItemList.Item(i + 1)
        TBuilderItem.Show()
        If TBuilderItem.Modified Then
            FillRow(i)
            List.Refresh()
            Modify = True
        End If
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
		UpdateContext()
    End Sub
    ''' <summary>
    ''' Removes the item and the row at bookmark i, renumbers the later items and moves the bookmark
    ''' to the previous row, or to row 0. Any error jumps to the end label and skips the remaining
    ''' steps.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim i As Short

        On Error GoTo Error_Renamed
        i = List.Bookmark

        nbList = nbList - 1
        ' A non-zero count counts as True here, so the grid is updated only while rows remain.
        If nbList Then
            List.Update()
        End If

        Builder.ItemList.Remove(i + 1)
        XTab.Delete(1, i)

        ' After the removal, the item formerly at i+2 is at position j=i+1. With 4 items and i=1,
        ' positions 2 and 3 get NumOrder 2 and 3 and their rows are refilled.
        For j As Short = i + 1 To nbList
            Builder.ItemList.Item(j).NumOrder = j
            FillRow(j - 1)
        Next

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
Error_Renamed:
    End Sub
    ''' <summary>
    ''' Cancel also closes through here; answering No to the prompt keeps the form open with its
    ''' edits.
    ''' </summary>
    Private Sub frmBuilder_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Modify And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETBModifyCancel) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class

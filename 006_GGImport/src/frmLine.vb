' Lets the user create or edit an import line: its code, label, import type and the ordered
' columns (GColImp) that make it up, shown in a TrueDBGrid. Init must hand over the GLine before
' the form loads. frmLine_Load then picks one of three modes: creation from scratch, creation from
' a line that already carries a type and columns, or editing of an existing line. Every edit
' changes the 1-based LineImp.ColImpList and mirrors it into the 0-based XTab array bound to the
' grid; nbList counts the rows and Modify tracks unsaved changes. OK writes the line and rewrites
' all its columns in one transaction, and closing with unsaved changes asks for confirmation.
Option Strict Off
Option Explicit On

Imports GUI
Imports GData
Imports GBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmLine
	Inherits System.Windows.Forms.Form
	'--------------------------------------------------------------------------------------------------------------
	'--- Permet de cr?er ou Modifier les lignes d'Import ---
	'--------------------------------------------------------------------------------------------------------------
	
	
	Private LineImp As GLine
	''' <summary>
	''' Number of grid rows. AddRow, cmdDelete_Click and LoadGrid keep it equal to
	''' LineImp.ColImpList.Count, and its digit count sets the zero padding and width of the order
	''' column.
	''' </summary>
	Private nbList As Short
	''' <summary>
	''' In-memory table bound to List in InitGrid; row i shows ColImpList item i + 1, with one
	''' column per constant below.
	''' </summary>
	Private XTab As New GUI.GXArray
	'========================
	'===   Constantes      ==
	'========================
	Const CNUMORDER As Short = 0 'Ordre de la zone participant ? la line d'import
	Const CREFINFO As Short = CNUMORDER + 1 'Code de la table RefInfo
	Const CVALUE As Short = CREFINFO + 1 'Valeur de la zone participant ? la ligne d'importauto
	Const CLENGTH As Short = CVALUE + 1 'Longueur affich? ? l'?cran
	Const CTRANSLATION As Short = CLENGTH + 1 'Code du mod?le de traduction associ?
	Const CBUILDER As Short = CTRANSLATION + 1 ' Code du mod?le de construction associ?
	Const CCOMMENT As Short = CBUILDER + 1
	''' <summary>
	''' Column count (7); XTab is always sized 0 to NBCOL - 1 in its second dimension.
	''' </summary>
	Const NBCOL As Short = CCOMMENT + 1
	
	''' <summary>
	''' True when the line arrived without a code, that is a new line; set in frmLine_Load.
	''' </summary>
	Private GCreate As Boolean
	''' <summary>
	''' When True, the line's existing columns are loaded into the grid and the type combo stays
	''' locked.
	''' </summary>
	Private GCreateFrom As Boolean 'Cr?ation ? partir d'une ligne d'import
	
	''' <summary>
	''' Set by every edit. cmdOK_Click saves only when it is True and clears it on success, so
	''' closing does not ask again.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Cashier right SIUpdate. Without it every editing button is disabled and closing never asks
	''' for confirmation.
	''' </summary>
	Private AllowUpd As Boolean
	
	''' <summary>
	''' Message codes looked up with FindMessage under EMT_Form for this form's own captions and
	''' tooltip.
	''' </summary>
	Private Enum EfrmLine
		ECValue = 1
		ECLength
		EcmdAddSep
		EcmdAddSepttt
		EcmdCopyFrom
	End Enum
	
	''' <summary>
	''' Needs LineImp already set by Init, because the window title includes its code.
	''' </summary>
	Private Sub LoadMessage()
		
		Me.Text = GGlobal.MMsg.GetObjectFormTitle(EObjectName.EONLine, LineImp.Code.Value)
		fraIdentification.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMIdentification, False)
		lblCode.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMCode, False)
		lblLabel.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMLabel, False)
		lblMove.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMMoveItem, False)
		lblTypeImp.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMTypeImp, False)
		
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMGPrint)
		cmdEdit.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMGModify)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMGOK)
		cmdAdd.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMGAdd)
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMGDelete)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGMGCancel)
		cmdAddSep.Text = GGlobal.MMessage.FindMessage(EMessageType.EMT_Form, EfrmLine.EcmdAddSep)
		ToolTip1.SetToolTip(cmdAddSep, GGlobal.MMessage.FindMessage(EMessageType.EMT_Form, EfrmLine.EcmdAddSepttt))
		cmdCopyFrom.Text = GGlobal.MMessage.FindMessage(EMessageType.EMT_Form, EfrmLine.EcmdCopyFrom)
		
		List.Columns(CNUMORDER).Caption = ""
		List.Columns(CREFINFO).Caption = GGlobal.MMsg.GetSingleObjectName(EObjectName.EONRefInfo, True)
		List.Columns(CVALUE).Caption = GGlobal.MMessage.FindMessage(EMessageType.EMT_Form, EfrmLine.ECValue)
		List.Columns(CLENGTH).Caption = GGlobal.MMessage.FindMessage(EMessageType.EMT_Form, EfrmLine.ECLength)
		List.Columns(CCOMMENT).Caption = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMComment, True)
		List.Columns(CTRANSLATION).Caption = GGlobal.MMsg.GetSingleObjectName(EObjectName.EONTranslation, True)
		List.Columns(CBUILDER).Caption = GGlobal.MMsg.GetSingleObjectName(EObjectName.EONBuilder, True)
	End Sub
	
	''' <summary>
	''' Must be called before the form is shown, since frmLine_Load reads LineImp's code and type to
	''' choose the mode.
	''' </summary>
	Public Sub Init(ByRef pLineImp As GLine)
		
		LineImp = pLineImp
	End Sub
	
	''' <summary>
	''' Lets frmCopyLine fill LineImp.ColImpList from another line, then rebuilds the grid. With
	''' nbList reset to 0, each pass numbers the column nbList + 1 before AddRow increments it, so
	''' three copied columns get orders 1, 2, 3. The first AddRow also takes its Redim branch,
	''' restarting the grid at one row.
	''' </summary>
	Private Sub cmdCopyFrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopyFrom.Click
		Dim LModify As New GBBoolean
		Dim LColImp As GColImp
		Dim LfrmCopyLine As New frmCopyLine
		
		LineImp.TypeImp = CShort(GcmbTypeImp.BoundText)
		LfrmCopyLine.Init(LineImp, LModify)
		LfrmCopyLine.ShowDialog()
		LfrmCopyLine.Dispose()
		' Only when LModify comes back True is the grid rebuilt and the form marked as changed.
		If LModify.Value Then
			nbList = 0
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			For	Each LColImp In LineImp.ColImpList
				LColImp.NumOrder = nbList + 1
				AddRow()
			Next LColImp
			Modify = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	
	''' <summary>
	''' Opens the column editor on a new column numbered after the last row, with the given RefInfo
	''' code preselected and the current import type. The column is appended to the line and the
	''' grid only if its CompanyCode is non-empty after Show returns. Otherwise it is dropped and
	''' Modify is left untouched.
	''' </summary>
	Private Sub AddField(ByRef DefaultRefInfoCode As ERefInfoCode)
		Dim LColImp As GColImp
		
		LColImp = New GColImp
		
		LColImp.NumOrder = nbList + 1
		LColImp.RefInfo_Code = DefaultRefInfoCode
		
		LColImp.Show(CShort(GcmbTypeImp.BoundText))
		
		If LColImp.CompanyCode.Value <> "" Then
			LineImp.ColImpList.Add(LColImp)
			AddRow()
			Modify = True
		End If
	End Sub
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		AddField(ERefInfoCode.ERINeutralField)
	End Sub
	
	''' <summary>
	''' Adds a separator column. If the line already has a separator with a default value, a copy
	''' with that value is appended directly, without the editor. Otherwise the editor opens with
	''' Separator preselected, but only when adding is enabled.
	''' </summary>
	Private Sub cmdAddSep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddSep.Click
		
		Dim LColImp As GColImp
		Dim Line As Short
		Dim wColImp As GColImp
		Dim wRefInfo As GRefInfo
		Dim Trouve As Boolean
		
		LColImp = New GColImp
		wRefInfo = New GRefInfo
		
		' Stops at the first separator with a non-empty value; later separators are not
		' considered.
		For Line = 1 To LineImp.ColImpList.Count
			wColImp = LineImp.ColImpList.Item(Line)
			
			If wColImp.RefInfo_Code = ERefInfoCode.ERISeparator And wColImp.DefaultValue.Value <> "" Then
				LColImp.DefaultValue.Value = wColImp.DefaultValue.Value
				Trouve = True
				Exit For
			End If
		Next Line
		If Trouve Then
			LColImp.RefInfo = wRefInfo
			wRefInfo.Find(ERefInfoCode.ERISeparator)
			
			' The copy gets the cashier's company code, the same field AddField checks after the
			' editor.
			LColImp.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
			LColImp.RefInfo_Code = ERefInfoCode.ERISeparator
			LColImp.NumOrder = nbList + 1
			
			LineImp.ColImpList.Add(LColImp)
			AddRow()
			Modify = True
		Else
			If cmdAdd.Enabled Then
				AddField(ERefInfoCode.ERISeparator)
			End If
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Close()
	End Sub
	
	''' <summary>
	''' Edits the selected column: the 0-based bookmark maps to item Bookmark + 1 of the 1-based
	''' list. The row is redrawn only when the editor reports a change.
	''' </summary>
	Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
		
		Dim Line As Short
		Dim LColImp As GColImp
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Line = List.Bookmark
		LColImp = LineImp.ColImpList.Item(Line + 1)
		
		LColImp.Show(CShort(GcmbTypeImp.BoundText))
		
		If LColImp.Modified Then
			FillRow(Line)
			List.Refresh()
			Modify = True
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Saves only when Modify is set; otherwise result stays True and the form just closes. All
	''' writes share one transaction. A new line is inserted with its code, label and type; an
	''' existing line has only its label updated. Every stored column of the line is then deleted
	''' and the in-memory list is re-inserted in its current order, stopping at the first failure.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Dim result As Boolean
		Dim Line As Short
		
		result = True
		
		If Modify Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			result = GGlobal.MDB.BeginTransaction()
			
			If result Then
				
				If GCreate Then
					LineImp.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
					LineImp.Code.Value = mskCode.Text
					LineImp.Label.Value = txtLabel.Text
					LineImp.TypeImp = CShort(GcmbTypeImp.BoundText)
					
					result = LineImp.AddNew(False)
				Else
					LineImp.Label.Value = txtLabel.Text
					result = LineImp.Update(False)
				End If
				
			End If
			
			If result Then
				result = GGlobal.MColImp.DeleteAllColImpFromLine(LineImp, False)
			End If
			
			If result Then
				For Line = 1 To LineImp.ColImpList.Count()
					' Each column is stamped with the line code, which for a new line was only
					' just taken from mskCode.
					LineImp.ColImpList.Item(Line).Line_Code.Value = LineImp.Code.Value
					result = GGlobal.MColImp.AddNew(LineImp.ColImpList.Item(Line), False)
					If Not result Then
						Exit For
					End If
				Next Line
			End If
			
			GGlobal.MDB.EndTransaction(result)
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
		' On failure the form stays open with Modify still True, so the user can retry or cancel.
		If result Then
			Modify = False
			Me.Close()
		Else
			GUI.GErrorMessage.Display(GGIMPI.Error, True, "", "", Nothing)
		End If
	End Sub
	
	''' <summary>
	''' Going through cmdEdit's enabled state applies the same row and permission checks as the
	''' button.
	''' </summary>
	Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
		
		If cmdEdit.Enabled Then
			cmdEdit_Click(cmdEdit, New System.EventArgs())
		End If
	End Sub
	
	Private Sub frmLine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		loadGcmbTypeImp()
		
		LoadMessage()
		
		InitGrid()
		
		' An empty code means a new line. A new line that already has a type comes with columns,
		' so its grid is loaded from ColImpList instead of starting empty.
		GCreate = LineImp.Code.Value = ""
		GCreateFrom = GCreate And LineImp.TypeImp <> 0
		
		AllowUpd = GGlobal.GGIMPI.Cashier.Allow("SIUpdate")
		
		GcmbTypeImp.BoundText = LineImp.TypeImp
		
		If GCreateFrom Then
			lblCodeValue.Visible = False
			LoadGrid()
		Else
			If GCreate Then
				nbList = 0
				lblCodeValue.Visible = False
			Else
				mskCode.Visible = False
				' Existing lines fetch their stored columns before the grid is filled.
				LineImp.GetAllColImp()
				LoadGrid()
				lblCodeValue.Text = LineImp.Code.Value
				txtLabel.Text = LineImp.Label.Value
			End If
		End If
		
		MyBase.MinimumSize = Me.Size
		' Setting txtLabel.Text above fires txtLabel_TextChanged, which sets Modify; clearing it
		' last starts the form with no pending changes.
		Modify = False
	End Sub
	
	''' <summary>
	''' Binds the empty XTab to the grid, sets fixed column widths and turns the RefInfo column into
	''' a lookup. Each RefInfo message becomes a ValueItem whose Value is the code as text and whose
	''' DisplayValue is the message, so stored codes show as labels.
	''' </summary>
	Private Sub InitGrid()
		
		'Best practice TrueDbGrid
		
		GTDBGrid.SetFlatStyle(Me.List)
		
		Dim LMessage As GMessage
		Dim LValueItem As C1.Win.C1TrueDBGrid.ValueItem
		
		LMessage = New GMessage
		
		nbList = 0
		' With nbList at 0 the upper row bound is -1, giving an array with no rows.
		XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
		XTab.BindToGrid(List)
		
		List.Splits.Item(0).DisplayColumns.Item(CCOMMENT).AllowSizing = False
		
		' FetchStyle on the order column is what makes List_FetchCellStyle run for its cells.
		List.Splits.Item(0).DisplayColumns.Item(CNUMORDER).FetchStyle = True
		List.Splits.Item(0).DisplayColumns.Item(CNUMORDER).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
		List.Splits.Item(0).DisplayColumns.Item(CREFINFO).Width = 187
		List.Splits.Item(0).DisplayColumns.Item(CVALUE).Width = 60
		List.Splits.Item(0).DisplayColumns.Item(CLENGTH).Width = 40
		List.Splits.Item(0).DisplayColumns.Item(CTRANSLATION).Width = 40
		List.Splits.Item(0).DisplayColumns.Item(CBUILDER).Width = 43
		'-- Recherche de tous les codes messages correspondants a des types d'Import --
		With List.Columns(CREFINFO).ValueItems
			.Translate = True
			If GGlobal.MMessage.FindFirstMessage(EGGIMPDomain.EGGIMPDRefInfo, LMessage) Then
				LValueItem = New C1.Win.C1TrueDBGrid.ValueItem
				LValueItem.Value = CStr(LMessage.Code)
				LValueItem.DisplayValue = LMessage.Message
				.Values.Add(LValueItem)
				
				Do While GGlobal.MMessage.FindNextMessage(LMessage)
					LValueItem = New C1.Win.C1TrueDBGrid.ValueItem
					LValueItem.Value = CStr(LMessage.Code)
					LValueItem.DisplayValue = LMessage.Message
					.Values.Add(LValueItem)
				Loop 
			End If
		End With
	End Sub
	
	''' <summary>
	''' Sizes XTab to the column count and fills it row by row. nbList must be set first, because
	''' FillRow pads order numbers to its digit count.
	''' </summary>
	Private Sub LoadGrid()
		
		Dim Line As Short
		
		nbList = LineImp.ColImpList.Count
		XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
		For Line = 1 To LineImp.ColImpList.Count()
			FillRow(Line - 1)
		Next Line
		ResizeNumOrderCol()
	End Sub
	
	''' <summary>
	''' Copies ColImpList item i + 1 into XTab row i. The order number is zero-padded to the digits
	''' of nbList, so with 12 rows order 3 shows as 03. The RefInfo code is stored as a number to
	''' match the lookup column, and a zero length shows blank.
	''' </summary>
	Private Sub FillRow(ByRef i As Short)
		
		Dim LColImp As GColImp
		
		LColImp = LineImp.ColImpList.Item(i + 1)
		
		With LColImp
			XTab.Value(i, CNUMORDER) = VB6.Format(.NumOrder, New String("0", Len(CStr(nbList))))
			XTab.Value(i, CREFINFO) = CLng(.RefInfo_Code)
			XTab.Value(i, CVALUE) = .DefaultValue.Value
			XTab.Value(i, CLENGTH) = FilterZero(.Length)
			XTab.Value(i, CTRANSLATION) = .Translation_Code.Value
			XTab.Value(i, CBUILDER) = .Builder_Code.Value
			XTab.Value(i, CCOMMENT) = .Comment.Value
		End With
	End Sub

	''' <summary>
	''' Returns an empty string for 0 so the length column stays blank, and any other value as text;
	''' for example, 8 gives "8".
	''' </summary>
	Private Function FilterZero(ByRef Val_Renamed As Integer) As String
		Return IIf(Val_Renamed = 0, "", CStr(Val_Renamed))
	End Function
	
	''' <summary>
	''' Swaps two adjacent rows, with lineB equal to lineA + 1, in both XTab and ColImpList. The
	''' order column stays in place because it numbers positions, and the two columns exchange
	''' NumOrder values. For lineA = 2, item 3 gets order 4 and item 4 gets order 3. Item 4 is then
	''' re-inserted at position 3, so list order again matches NumOrder.
	''' </summary>
	Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)
		
		Dim j As Short
		Dim TempString As String
		
		For j = 0 To NBCOL - 1
			If j <> CNUMORDER Then
				TempString = XTab.Value(lineA, j)
				XTab.Value(lineA, j) = XTab.Value(lineB, j)
				XTab.Value(lineB, j) = TempString
			End If
		Next j
		
		LineImp.ColImpList.Item(lineA + 1).NumOrder = lineB + 1
		LineImp.ColImpList.Item(lineB + 1).NumOrder = lineA + 1
		
		Dim wColImp As GColImp
		
		wColImp = LineImp.ColImpList.Item(lineB + 1)
		LineImp.ColImpList.Remove(lineB + 1)
		LineImp.ColImpList.Add(wColImp, , lineA + 1)
	End Sub
	
	''' <summary>
	''' Relies on UpdateContext disabling this button on the last row, so that row i + 1 exists; the
	''' selection follows the moved column.
	''' </summary>
	Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
		
		Dim i As Short
		Dim Inext As Short
		
		i = List.Bookmark
		Inext = i + 1
		Permut(i, Inext)
		List.Bookmark = i + 1
		List.Refresh()
		Modify = True
	End Sub
	
	''' <summary>
	''' Mirror of cmdDown_Click; relies on the button being disabled on row 0.
	''' </summary>
	Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
		
		Dim i As Short
		Dim Iprevious As Short
		
		i = List.Bookmark
		Iprevious = i - 1
		Permut(Iprevious, i)
		List.Bookmark = i - 1
		
		List.Refresh()
		Modify = True
	End Sub
	
	''' <summary>
	''' Removes the selected column and renumbers those after it; any error jumps to L0 and the rest
	''' is skipped silently. With 5 rows and row 1 selected, nbList becomes 4 and item 2 is removed.
	''' The loop then gives positions 2 to 4 orders 2 to 4 and redraws rows 1 to 3.
	''' </summary>
	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		
		On Error GoTo L0
		
		Dim Line As Short
		Dim NextLine As Short
		
		Line = List.Bookmark
		nbList -= 1

		' List.Update commits any pending grid edit before the array shrinks; it is skipped when
		' the last remaining row is deleted.
		If nbList Then
			List.Update()
		End If
		
		LineImp.ColImpList.Remove(Line + 1)
		XTab.Delete(1, Line)
		
		For NextLine = Line + 1 To nbList
			LineImp.ColImpList.Item(NextLine).NumOrder = NextLine
			FillRow(NextLine - 1)
		Next NextLine
		
		' Selection moves to the row above the deleted one, or to the first row; with no rows left
		' it is not set.
		If nbList > 0 Then
			If Line > 0 Then
				List.Bookmark = Line - 1
			Else
				List.Bookmark = 0
			End If
		End If
		
		' Padding may shrink, for example from 10 rows to 9, so all order cells are reformatted.
		ResizeNumOrderCol()
		List.Refresh()
		UpdateContext()
		
		Modify = True
		
L0: 
	End Sub
	
	''' <summary>
	''' Shows the column that sits at position nbList + 1 of ColImpList, so callers add it to the
	''' list first. The first row is created with Redim; later rows are inserted after committing
	''' pending grid edits. The new row is then selected, and padding and button states are
	''' refreshed.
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
		ResizeNumOrderCol()
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Points the type combo at the message source, ordered by label in the user's language and
	''' limited to the codes getTypeImpList returns. When that list is empty, no limit is applied.
	''' </summary>
	Private Sub loadGcmbTypeImp()
		GcmbTypeImp.DatabaseName = GGIMPI.MMessage.Source
		GcmbTypeImp.OrderBy = "Label ASC"
		GcmbTypeImp.Language = GBasicGBGlobal_definst.GB.Language
		
		Dim TypeImpList As String
		TypeImpList = getTypeImpList()
		
		If TypeImpList <> "" Then
			GcmbTypeImp.CodeLimit = "Code IN (" & TypeImpList & ")"
		End If
		
		GcmbTypeImp.Domain = EMessageType.EMT_ImportType
	End Sub
	
	''' <summary>
	''' Walks every import-type message and keeps the codes whose worker exists and reports
	''' IsAllowed, joined with commas for the IN clause. Allowed codes 1 and 3 give "1,3"; with
	''' none, the result is an empty string.
	''' </summary>
	Private Function getTypeImpList() As String
		Dim LMessage As GMessage
		Dim LWorker As GWTInterface = Nothing
		Dim LTypeImp As EImportType
		Dim TypeImpList As String
		
		LMessage = New GMessage
		TypeImpList = ""
		
		If MMessage.FindFirstMessage(EMessageType.EMT_ImportType, LMessage) Then
			LTypeImp = LMessage.Code
			If GWGlobal.GetWorker(LTypeImp, LWorker) Then
				If LWorker.IsAllowed Then
					TypeImpList = TypeImpList & (IIf(TypeImpList = "", "", ",")) & LMessage.Code
				End If
			End If
			Do While GGlobal.MMessage.FindNextMessage(LMessage)
				LTypeImp = LMessage.Code
				If GWGlobal.GetWorker(LTypeImp, LWorker) Then
					If LWorker.IsAllowed Then
						TypeImpList = TypeImpList & (IIf(TypeImpList = "", "", ",")) & LMessage.Code
					End If
				End If
			Loop 
		End If
		
		getTypeImpList = TypeImpList
	End Function

	Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Recomputes every button state from the form fields and the grid selection. Code and import
	''' type are required only when creating; the label is always required. All three checks go
	''' through IsFieldValid with their label, and all must pass, together with AllowUpd, for OK to
	''' be enabled.
	''' </summary>
	Private Sub UpdateContext()
		Dim result As Boolean
		
		result = True
		
		result = result And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
		result = result And GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)
		result = result And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And GcmbTypeImp.BoundText = ""), lblTypeImp)
		
		cmdOK.Enabled = (result) And AllowUpd
		
		' Bookmark is DBNull when the grid has no current row; Up and Down then keep their
		' previous state.
		If Not IsDBNull(List.Bookmark) Then
			cmdUp.Enabled = (List.Bookmark > 0) And AllowUpd
			cmdDown.Enabled = (List.Bookmark < nbList - 1) And AllowUpd
		End If

		cmdEdit.Enabled = (List.VisibleRows > 0) And AllowUpd
		cmdDelete.Enabled = (List.VisibleRows > 0) And AllowUpd
		
		' A new line needs an import type before adding, because the column editor receives
		' CShort(GcmbTypeImp.BoundText); for an existing line no check is made.
		cmdAdd.Enabled = (Not GCreate Or GcmbTypeImp.BoundText <> "") And AllowUpd
		cmdAddSep.Enabled = cmdAdd.Enabled
		cmdCopyFrom.Enabled = cmdAdd.Enabled
		
		' The type can change only while building a new line from scratch and before any column
		' exists.
		GcmbTypeImp.GEnabled = GCreate And Not GCreateFrom And (List.VisibleRows = 0)
	End Sub
	
	''' <summary>
	''' Colors each row from its column: hidden columns (Visible False) are gray, visible separators
	''' light blue and the rest white.
	''' </summary>
	Private Sub List_FetchRowStyleEvent(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles List.FetchRowStyle
		
		Dim i As Short
		
		i = eventArgs.Row
		
		
		If LineImp.ColImpList.Item(i + 1).Visible.Value Then
			If XTab.Value(i, CREFINFO) = ERefInfoCode.ERISeparator Then
				eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
				eventArgs.CellStyle.BackColor = Color.FromArgb(208, 239, 255)
			Else
				eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
				eventArgs.CellStyle.BackColor = System.Drawing.Color.White
			End If
		Else
			eventArgs.CellStyle.ForeColor = Color.FromArgb(128, 128, 128)
			eventArgs.CellStyle.BackColor = Color.FromArgb(212, 208, 200)
		End If
		
	End Sub

	''' <summary>
	''' Runs only for columns with FetchStyle set, which InitGrid does for the order column alone,
	''' so that column keeps the control color.
	''' </summary>
	Private Sub List_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles List.FetchCellStyle
		eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
		eventArgs.CellStyle.BackColor = SystemColors.Control
	End Sub
	
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		
		UpdateContext()
		Modify = True
	End Sub
	
	Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
		
		UpdateContext()
		Modify = True
	End Sub
	
	''' <summary>
	''' Clearing the combo neither revalidates nor marks the form changed.
	''' </summary>
	Private Sub GcmbTypeImp_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbTypeImp.Change
		
		If GcmbTypeImp.BoundText <> "" Then
			UpdateContext()
			Modify = True
		End If
	End Sub
	
	''' <summary>
	''' Prints the report for LineImp through MLine.PrintReport and shows the GGIMPI error when it
	''' fails.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim LReportDoc As New GReportDoc
		Dim Res As Boolean
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Res = GGlobal.MLine.PrintReport(LineImp, LReportDoc)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		If Not Res Then
			GUI.GErrorMessage.Display(GGIMPI.Error, True, "", "", Nothing)
		End If

	End Sub

	''' <summary>
	''' Widens the order column by 7 per digit of nbList plus 5, so 9 rows give 12 and 10 rows give
	''' 19. Every order cell is then reformatted to the new padding, so adding a tenth row turns 1
	''' into 01.
	''' </summary>
	Private Sub ResizeNumOrderCol()
		Dim Line As Short
		Dim LColImp As GColImp 'def objet GColImp
		
		List.Splits.Item(0).DisplayColumns.Item(CNUMORDER).Width = 5 + 7 * Len(CStr(nbList))
		For Line = 0 To nbList - 1
			LColImp = LineImp.ColImpList.Item(Line + 1)
			XTab.Value(Line, CNUMORDER) = VB6.Format(LColImp.NumOrder, New String("0", Len(CStr(nbList))))
		Next Line
	End Sub


	
	''' <summary>
	''' Asks for confirmation when there are unsaved changes and the user may update; answering No
	''' cancels the close. cmdOK_Click clears Modify first, so a saved form closes without asking.
	''' Errors while closing the combo connection are ignored.
	''' </summary>
	Private Sub frmLine_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		
		If Modify And AllowUpd Then
			If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EMBYesNo) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If

		End If
		
		GC.Collect()
		
		On Error Resume Next
		
		GcmbTypeImp.GConnectClose()
		
	End Sub
End Class

' Edits one GBuilderItem in a dialog whose visible frames depend on the chosen item type. Init
' must hand over the item before the form is shown. Load copies its properties into the controls.
' ChangeItemType hides every frame, shows and stacks the ones the type uses, and clears the rest.
' OK writes the controls back into the same object. Change handlers set the Modify flag, frmLoaded
' stops them from acting while Load fills the controls, Closing asks for confirmation while Modify
' is still set, and partial-extract fields are checked on each change and completed on save from
' whichever two of first, last and count are given.
Imports GGImport
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Namespace Global.BrabeRo
Friend Class frmBuilderItem
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Item edited in place; OK writes into this same reference, and Closing sets it to Nothing.
	''' </summary>
	Private builderItem As GBuilderItem
	''' <summary>
	''' Set by the change handlers and cleared at the end of Load and after OK, so Closing prompts
	''' only for edits left unsaved.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' True when the item has no company code yet, treated as a new item: OK then saves even if
	''' nothing was edited.
	''' </summary>
	Private GCreate As Boolean
	''' <summary>
	''' Captions cached by LoadMessage so ChangeItemType can relabel the shared step field as a
	''' counter step or as an offset.
	''' </summary>
	Private msgCounterStep As String
	Private msgOffset As String
	''' <summary>
	''' False while Load fills the controls, so the type combo's change handler and the cash-desk
	''' check do nothing until the first layout is done.
	''' </summary>
	Private frmLoaded As Boolean
	
	''' <summary>
	''' Must be called before the form loads, since Load reads every property from this item.
	''' </summary>
	Public Sub Init(ByRef pBuilderItem As GBuilderItem)
		builderItem = pBuilderItem
	End Sub
	
	''' <summary>
	''' Fills the title and captions from the message and translator services; the title includes
	''' the item's builder code.
	''' </summary>
	Private Sub LoadMessage()
		Me.Text = GGlobal.MMsg.GetObjectFormTitle(GDeclaration.EObjectName.EONBuilder, builderItem.Builder_Code.Value)
		cmdOK.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGBTNOk)
		cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGBTNCancel)
		lblBuilderItemType.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPType, False)
		lblConstValue.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPConstValue, False)
		lblCounterValue.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPConstValue, False)
		msgCounterStep = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPVCounterStep, False)
		msgOffset = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPOffset, False)
		lblCounterFormat.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPCounterFormat, False)
		lblFieldNumber.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPFieldNumber, False)
		lblFirstPartial.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPFirstPartial, False)
		lblLastPartial.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPLastPartial, False)
		lblNbPartial.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPNbPartial, False)
		lblCashDesk.Text = GGlobal.MMsg.GetBuilderItemProperty(GDeclaration.EBuilderItemProperty.EBIPCashDesk, False)
	End Sub
	
	Private Sub frmBuilderItem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		frmLoaded = False
		fraPartial.BackColor = System.Drawing.SystemColors.Control
		fraCounterValue.BackColor = System.Drawing.SystemColors.Control
		fraFieldNumber.BackColor = System.Drawing.SystemColors.Control
		fraConstValue.BackColor = System.Drawing.SystemColors.Control
		fraCounterFormat.BackColor = System.Drawing.SystemColors.Control
		fraCounterStep.BackColor = System.Drawing.SystemColors.Control
		fraCashDeskModel.BackColor = System.Drawing.SystemColors.Control
		LoadMessage()
		'chargement du combo 'Type de composant'
		loadGcmbBuilderItemType()
		'charge le combo GcmbCashDesk
		LoadGcmbCaskDesk()
		' The type combo is bound by type code and the cash-desk combo by desk code; cash-desk
		' types keep the selected code in ConstValue, so both the text box and the combo start
		' from it.
		GcmbBuilderItemType.BoundText = builderItem.ItemType
		txtConstValue.Text = builderItem.ConstValue.Value
		GcmbCaskDesk.BoundText = builderItem.ConstValue.Value
		
		'initialisation du pas du compteur
		GNumCounterStep.Text = builderItem.CounterStep
		
		'initialisation de la valeur du compteur
		GNumCounterValue.Text = builderItem.CounterValue
		
		'initialisation du numero de champ
		GNumFieldNumber.Text = builderItem.CounterValue
		
		'initialisation du format du compteur
		txtCounterFormat.Text = builderItem.CounterFormat.Value
		'initialisation des champs Partial
		GNumFirstPartial.Text = VB.IIf(builderItem.FirstPartial <> 0, builderItem.FirstPartial, "")
		' Partial values of zero are shown blank, matching IsExtractFieldKnown, which treats zero
		' as not given.
		GNumLastPartial.Text = VB.IIf(builderItem.LastPartial <> 0, builderItem.LastPartial, "")
		GNumNbPartial.Text = VB.IIf(builderItem.NbPartial <> 0, builderItem.NbPartial, "")
		GCreate = builderItem.CompanyCode.Value = ""
		' Lays out the frames for the loaded type while frmLoaded is still False, so the cash-desk
		' check is skipped here.
		ChangeItemType()
		frmLoaded = True
		'regle sur la fiche
		UpdateContext()
		' Filling the controls above raised change handlers that set Modify; clearing it here lets
		' a freshly opened form close without a prompt.
		Modify = False
	End Sub
	
	''' <summary>
	''' Shows only the frames the selected type uses and stacks them under the type label using
	''' GetNextTop plus a fixed gap. It then moves the buttons below the last frame and resizes the
	''' form. Fields of hidden frames are reset so OK saves no leftover values from another type.
	''' </summary>
	Private Sub ChangeItemType()
		
		'desactive tous les composants du TypeComposant
		fraCounterValue.Visible = False
		fraConstValue.Visible = False
		fraPartial.Visible = False
		fraFieldNumber.Visible = False
		fraCounterFormat.Visible = False
		fraCounterStep.Visible = False
		fraCashDeskModel.Visible = False
		
		Select Case GcmbBuilderItemType.BoundText
			
			' Counter: the step label reads as a step and the format box is read-only, so it is
			' lengthened or shortened through the up-down control that pads it with zeros.
			Case CStr(GDeclaration.EBuilderItemType.EBITCounter)
				lblCounterStep.Text = msgCounterStep
				fraCounterFormat.Visible = True
				txtCounterFormat.Visible = True
				UpdCounterFormat.Visible = True
				txtCounterFormat.Width = 228
				txtCounterFormat.ReadOnly = True
				fraCounterValue.Visible = True
				fraCounterStep.Visible = True
				fraCounterValue.Top = GetNextTop(lblBuilderItemType) + 14
				fraCounterStep.Top = GetNextTop(fraCounterValue) + 7
				fraCounterFormat.Top = GetNextTop(fraCounterStep) + 7
				cmdOK.Top = GetNextTop(fraCounterFormat) + 28
				ResetPartial()
				ResetFieldNumber()
				ResetConstValue()
				ResetCashDesk()
				cmdOK.Enabled = True
				
			Case CStr(GDeclaration.EBuilderItemType.EBITConst)
				fraConstValue.Visible = True
				fraConstValue.Top = GetNextTop(lblBuilderItemType) + 14
				cmdOK.Top = GetNextTop(fraConstValue) + 28
				ResetFieldNumber()
				ResetPartial()
				ResetCounterValue()
				ResetCounterStep()
				ResetCounterFormat()
				' Clearing the cash-desk combo can raise its change handler, which copies the
				' empty bound text into txtConstValue; the typed constant is saved and restored
				' around it.
				Dim keepConstValue As String = txtConstValue.Text
				ResetCashDesk()
				txtConstValue.Text = keepConstValue
				cmdOK.Enabled = True
				
			Case CStr(GDeclaration.EBuilderItemType.EBITField)
				fraPartial.Visible = True
				fraFieldNumber.Visible = True
				fraFieldNumber.Top = GetNextTop(lblBuilderItemType) + 7
				fraPartial.Top = GetNextTop(fraFieldNumber) + 7
				cmdOK.Top = GetNextTop(fraPartial) + 28
				ResetConstValue()
				ResetCounterValue()
				ResetCounterStep()
				ResetCounterFormat()
				ResetCashDesk()
				cmdOK.Enabled = True
				
			Case CStr(GDeclaration.EBuilderItemType.EBITFirstLetter), CStr(GDeclaration.EBuilderItemType.EBITBKVariable)
				fraPartial.Visible = True
				fraPartial.Top = GetNextTop(lblBuilderItemType) + 7
				cmdOK.Top = GetNextTop(fraPartial) + 28
				ResetConstValue()
				ResetFieldNumber()
				ResetCounterValue()
				ResetCounterStep()
				ResetCounterFormat()
				ResetCashDesk()
				cmdOK.Enabled = True
				
			' Pages reuses the step field as an offset and turns the format into a free-text box
			' as wide as the type combo, with the up-down hidden.
			Case CStr(GDeclaration.EBuilderItemType.EBITPages)
				lblCounterStep.Text = msgOffset
				fraCounterStep.Visible = True
				fraCounterFormat.Visible = True
				UpdCounterFormat.Visible = False
				txtCounterFormat.Width = GcmbBuilderItemType.Width
				txtCounterFormat.ReadOnly = False
				fraCounterStep.Top = GetNextTop(lblBuilderItemType) + 7
				fraCounterFormat.Top = GetNextTop(fraCounterStep) + 7
				cmdOK.Top = GetNextTop(fraCounterFormat) + 28
				ResetFieldNumber()
				ResetPartial()
				ResetCounterValue()
				ResetCashDesk()
				cmdOK.Enabled = True
				
			' Cash-desk and printer types keep ConstValue, since the chosen desk code is copied
			' there; OK is enabled only through UpdateContextCashDesk, which leaves it as it is
			' during Load.
			Case CStr(GDeclaration.EBuilderItemType.EBITSCACode), CStr(GDeclaration.EBuilderItemType.EBITSCCCode), CStr(GDeclaration.EBuilderItemType.EBITPrinterCode), CStr(GDeclaration.EBuilderItemType.EBITPrinterSerialNumber)
				fraCashDeskModel.Visible = True
				fraCashDeskModel.Top = GetNextTop(lblBuilderItemType) + 28
				cmdOK.Top = GetNextTop(fraCashDeskModel) + 28
				ResetFieldNumber()
				ResetPartial()
				ResetCounterValue()
				ResetCounterStep()
				ResetCounterFormat()
				UpdateContextCashDesk()
		End Select
		'positionne le bouton annuler
		cmdCancel.Top = cmdOK.Top
		
		'ajuste la taille de la fiche sous les boutons
		Me.Height = GetNextTop(cmdOK) + 23 + 14
	End Sub
	
	Private Sub ResetCashDesk()
		GcmbCaskDesk.BoundText = ""
	End Sub
	
	Private Sub ResetPartial()
		GNumFirstPartial.Text = ""
		GNumLastPartial.Text = ""
		GNumNbPartial.Text = ""
	End Sub
	
	Private Sub ResetConstValue()
		txtConstValue.Text = ""
	End Sub
	
	Private Sub ResetCounterValue()
		GNumCounterValue.Text = "0"
	End Sub
	
	Private Sub ResetCounterStep()
		GNumCounterStep.Text = "0"
	End Sub
	
	Private Sub ResetCounterFormat()
		txtCounterFormat.Text = ""
	End Sub
	
	Private Sub ResetFieldNumber()
		GNumFieldNumber.Text = "0"
	End Sub
	
	'fournit la position top du prochain composant
	'         component : composant
	Private Function GetNextTop(ByRef component As Control) As Single
		' Bottom edge of the control, used as the top for the next one; e.g. Top 40 and Height 20
		' give 60.
		GetNextTop = component.Top + component.Height
	End Function
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Writes back only when something changed or the item is new; clearing Modify before Close
	''' keeps Closing from asking for confirmation.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If Modify Or GCreate Then
			builderItem.Modified = True
			' The company code comes from the current cashier, so once saved the item no longer
			' counts as new on a later open.
			builderItem.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
			builderItem.ItemType = CShort(GcmbBuilderItemType.BoundText)
			builderItem.ConstValue.Value = txtConstValue.Text
			builderItem.CounterValue = CInt(GNumCounterValue.Text)
			' An empty step is stored as 0; the counter value has no such default.
			builderItem.CounterStep = CInt(VB.IIf(GNumCounterStep.Text <> "", GNumCounterStep.Text, 0))
			builderItem.CounterFormat.Value = txtCounterFormat.Text
			SavePartialFields()
		End If
		Modify = False
		Me.Close()
	End Sub
	
	Private Sub UpdateContext()
	End Sub
	
	Private Sub UpdateContextCashDesk()
		' Skipped during Load; afterwards a cash-desk type can be confirmed only once a desk is
		' selected.
		If frmLoaded = False Then Exit Sub
		cmdOK.Enabled = GU.IsFieldValid(GcmbCaskDesk.BoundText <> "", lblCashDesk)
	End Sub
	
	''' <summary>
	''' The type list comes from the message database for the user's language and the
	''' builder-item-type domain; ChangeItemType compares its BoundText with the enum values as
	''' strings.
	''' </summary>
	Private Sub loadGcmbBuilderItemType()
		'Description  : Charge le combo du type de builderItem.
		GcmbBuilderItemType.DatabaseName = GGlobal.GGIMPI.MMessage.Source
		GcmbBuilderItemType.Language = GB.Language
		GcmbBuilderItemType.Domain = GDeclaration.EDomain.EDOBuilderItemType
	End Sub
	
	Private Sub GcmbBuilderItemType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbBuilderItemType.Change
		If frmLoaded Then
			Modify = True
			' Switching type makes the counter value non-negative, e.g. -5 becomes 5, before the
			' layout resets the fields the new type does not use.
			GNumCounterValue.Text = Math.Abs(CDbl(GNumCounterValue.Text))
			ChangeItemType()
			UpdateContext()
		End If
	End Sub
	
	Private Sub txtConstValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtConstValue.TextChanged
		Modify = True
	End Sub
	
	Private Sub txtCounterFormat_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCounterFormat.TextChanged
		Modify = True
	End Sub
	
	Private Sub txtCounterFormat_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtCounterFormat.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Delete empties the whole format at once rather than removing one character.
		If KeyCode = System.Windows.Forms.Keys.Delete Then
			'Ajouté le 17/07/2003 Pour gerer la suprression de counterstep
			txtCounterFormat.Text = ""
		End If
	End Sub
	
	''' <summary>
	''' The format is kept as a run of zeros; stepping down rebuilds it one zero shorter, and a
	''' length below 2 becomes empty, e.g. "000" gives "00" and "0" gives "".
	''' </summary>
	Private Sub UpdCounterFormat_DownClick()
		If Len(txtCounterFormat.Text) < 2 Then
			txtCounterFormat.Text = ""
		Else
			txtCounterFormat.Text = New String("0"c, Len(txtCounterFormat.Text) - 1)
		End If
	End Sub
	
	Private Sub UpdCounterFormat_UpClick()
		' Grows by one zero up to 33 characters; any other characters in the box are replaced by
		' zeros.
		If Len(txtCounterFormat.Text) < 33 Then
			txtCounterFormat.Text = New String("0"c, Len(txtCounterFormat.Text) + 1)
		End If
	End Sub
	
	''' <summary>
	''' Rechecks the three partial fields on each change and enables OK only when they agree.
	''' </summary>
	Private Sub UpdateContextPartial()
		Dim Result As Boolean = True
		
		Dim ExtractFirstKnown As Boolean
		Dim ExtractLastKnown As Boolean
		Dim ExtractNbKnown As Boolean
		
		ExtractFirstKnown = IsExtractFieldKnown(GNumFirstPartial.Text)
		ExtractLastKnown = IsExtractFieldKnown(GNumLastPartial.Text)
		ExtractNbKnown = IsExtractFieldKnown(GNumNbPartial.Text)
		
		' In VB True is -1, so negating and summing counts the known fields; with all three given,
		' the count is recomputed from first and last, e.g. first 3 and last 7 give 5.
		If CInt(-ExtractFirstKnown - ExtractLastKnown - ExtractNbKnown) = 3 Then
			'If NbPartial, SearchFirst and SearchLast are known => set default value of NbPartial
			GNumNbPartial.Text = CStr(CInt(GNumLastPartial.Text) - CInt(GNumFirstPartial.Text) + 1)
		End If
		
		GU.IsFieldValid(True, lblLastPartial)
		' Last must not come before first when both are given.
		If CInt(-ExtractFirstKnown - ExtractLastKnown) = 2 Then
			Result = Result And GU.IsFieldValid(CInt(GNumLastPartial.Text) >= CInt(GNumFirstPartial.Text), lblLastPartial)
		End If
		
		GU.IsFieldValid(True, lblNbPartial)
		' A negative count is accepted only when neither first nor last is given.
		If ExtractNbKnown Then
			If CInt(GNumNbPartial.Text) < 0 Then
				Result = Result And GU.IsFieldValid(Not ExtractFirstKnown And Not ExtractLastKnown, lblNbPartial)
			End If
		End If
		cmdOK.Enabled = Result
	End Sub
	
	''' <summary>
	''' Completes the partial extract before saving. A lone positive count or a lone last gets first
	''' = 1, and when exactly two are known the third is derived. E.g. count 4 alone gives first 1
	''' and last 4; last 6 alone gives first 1 and count 6; first 5 and count 3 give last 7.
	''' </summary>
	Private Sub SavePartialFields()
		'Description  : Compute partial fields
		Dim ExtractFirstKnown As Boolean
		Dim ExtractLastKnown As Boolean
		Dim ExtractNbKnown As Boolean
		
		ExtractFirstKnown = IsExtractFieldKnown(GNumFirstPartial.Text)
		ExtractLastKnown = IsExtractFieldKnown(GNumLastPartial.Text)
		ExtractNbKnown = IsExtractFieldKnown(GNumNbPartial.Text)
		
		If ExtractNbKnown And Not ExtractFirstKnown And Not ExtractLastKnown Then
			If CInt(GNumNbPartial.Text) > 0 Then
				GNumFirstPartial.Text = CStr(1)
				ExtractFirstKnown = True
			End If
		End If
		
		If ExtractLastKnown And Not ExtractFirstKnown And Not ExtractNbKnown Then
			GNumFirstPartial.Text = CStr(1)
			ExtractFirstKnown = True
		End If
		
		' Exactly two known: the missing one is derived, e.g. last 10 and count 4 give first 7.
		If CInt(-ExtractFirstKnown - ExtractLastKnown - ExtractNbKnown) = 2 Then
			If ExtractFirstKnown Then
				If ExtractLastKnown Then
					GNumNbPartial.Text = CStr(CInt(GNumLastPartial.Text) - CInt(GNumFirstPartial.Text) + 1)
				Else
					GNumLastPartial.Text = CStr(CInt(GNumFirstPartial.Text) + CInt(GNumNbPartial.Text) - 1)
				End If
			Else
				GNumFirstPartial.Text = CStr(CInt(GNumLastPartial.Text) - CInt(GNumNbPartial.Text) + 1)
			End If
		End If
		' Blank fields are saved as 0, which Load shows as blank again.
		builderItem.FirstPartial = CInt(VB.IIf(GNumFirstPartial.Text <> "", GNumFirstPartial.Text, 0))
		builderItem.LastPartial = CInt(VB.IIf(GNumLastPartial.Text <> "", GNumLastPartial.Text, 0))
		builderItem.NbPartial = CInt(VB.IIf(GNumNbPartial.Text <> "", GNumNbPartial.Text, 0))
	End Sub
	
	''' <summary>
	''' Known means numeric and non-zero: the integer value is converted to Boolean, so "0" or
	''' non-numeric text count as not given.
	''' </summary>
	Private Function IsExtractFieldKnown(ByRef Value As String) As Boolean
		'Description  : Check a partial field unknow or known
		IsExtractFieldKnown = IsNumeric(Value)
		If IsExtractFieldKnown Then IsExtractFieldKnown = CInt(Value)
	End Function
	
	Private Sub frmBuilderItem_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
		' With unsaved edits, answering No to the yes/no message cancels the close and keeps the
		' form open.
		If Modify Then
			Dim MsgBoxRes As GUI.GDeclaration.ETypeMessageBox = GUI.GDeclaration.ETypeMessageBox.EGGBDRMYesNo
			If GUI.GMessageBox.Display(MsgBoxRes) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		' Releases the item and closes the type combo's connection; On Error Resume Next ignores
		' any failure from that close.
		builderItem = Nothing
		On Error Resume Next
		GcmbBuilderItemType.GConnectClose()
	End Sub
	
	Private Sub GNumLastPartial_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumLastPartial.Change
		Modify = True
		UpdateContextPartial()
	End Sub
	
	Private Sub GNumFirstPartial_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumFirstPartial.Change
		Modify = True
		UpdateContextPartial()
	End Sub
	
	''' <summary>
	''' Field number and counter value share CounterValue: Load fills this box from it and OK saves
	''' the counter box, so each change is copied there, with blank becoming "0".
	''' </summary>
	Private Sub GNumFieldNumber_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumFieldNumber.Change
		Modify = True
		'copy fieldNumber
		GNumCounterValue.Text = VB.IIf(e.Text <> "", e.Text, "0")
	End Sub
	
	Private Sub GNumNbPartial_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumNbPartial.Change
		Modify = True
		UpdateContextPartial()
	End Sub
	
	Private Sub GNumCounterStep_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumCounterStep.Change
		Modify = True
	End Sub
	
	Private Sub GNumCounterValue_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumCounterValue.Change
		Modify = True
	End Sub
	
	''' <summary>
	''' A lower scroll value means the up arrow, so the step goes up by one, e.g. 2 becomes 3; the
	''' other direction lowers it by one.
	''' </summary>
	Private Sub UpdCounterStep_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles UpdCounterStep.Scroll
		If e.NewValue < UpdCounterStep.Value Then
			GNumCounterStep.Text = CStr(CDbl(GNumCounterStep.Text) + 1)
		ElseIf e.NewValue > UpdCounterStep.Value Then 
			GNumCounterStep.Text = CStr(CDbl(GNumCounterStep.Text) - 1)
		End If
	End Sub
	
	''' <summary>
	''' Same direction rule as the step up-down, applied through the zero-padding helpers.
	''' </summary>
	Private Sub UpdCounterFormat_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles UpdCounterFormat.Scroll
		If e.NewValue < UpdCounterFormat.Value Then
			Call UpdCounterFormat_UpClick()
			
		ElseIf e.NewValue > UpdCounterFormat.Value Then 
			Call UpdCounterFormat_DownClick()
		End If
	End Sub
	
	''' <summary>
	''' Lists the cash desks of the cashier's company ordered by code; the trimmed code is the bound
	''' value, and code plus label is what is shown.
	''' </summary>
	Private Sub LoadGcmbCaskDesk()
		Dim strSQL As String
		
		strSQL = " SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel"
		strSQL = strSQL & " FROM CashDesk"
		strSQL = strSQL & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal()
		strSQL = strSQL & " ORDER BY Code"
		
		GcmbCaskDesk.DSN = GD.DSN
		GcmbCaskDesk.SQL = strSQL
		GcmbCaskDesk.BoundColumn = "CCode"
		GcmbCaskDesk.ListField = "CodeLabel"
	End Sub
	
	''' <summary>
	''' Rechecks OK and copies the chosen code into txtConstValue, which OK saves as ConstValue.
	''' </summary>
	Private Sub GcmbCaskDesk_Change(ByVal Sender As Object, ByVal e As EventArgs) Handles GcmbCaskDesk.Change
		UpdateContextCashDesk()
		txtConstValue.Text = GcmbCaskDesk.BoundText
		Modify = True
	End Sub
End Class
End Namespace

' Dialog that edits one import column object: its reference info, default value, translation,
' builder, length, comment and the visible, asked and reported flags. Init must run before the
' form loads, because the Load handler reads the column to fill the controls. Each edit handler
' sets Modify, and UpdateContext re-derives which controls are shown, enabled and valid from the
' current RefInfo and check boxes. OK writes the controls back into the column only when something
' changed or the column is new. Closing asks for confirmation while Modify is still set.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports GBasic
Imports GXSelector
Imports System.Drawing

Friend Class frmColImp
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Column being edited, shared with the caller through Init; OK writes into it directly, so
	''' Cancel leaves it untouched.
	''' </summary>
	Private ColImp As GColImp
	''' <summary>
	''' Import type used to restrict which reference infos may be chosen for this column.
	''' </summary>
	Private TypeImp As GDeclaration.EImportType
	''' <summary>
	''' Set by every edit handler and by the RefInfo reload; cleared at the end of Load and by OK,
	''' so Closing only prompts for unsaved edits.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' True when the column has no company code yet, which makes OK save even if nothing was
	''' edited.
	''' </summary>
	Private GCreate As Boolean
	''' <summary>
	''' Reference info currently chosen; it drives the default value list, the translation filter
	''' and the control states in UpdateContext.
	''' </summary>
	Private RefInfo As New GRefInfo
	Private IsLateFunctionSign As Boolean
	''' <summary>
	''' Keys of the default value combo, in the same order as its items, so combo index i matches
	''' collection item i + 1.
	''' </summary>
	Private EnumList As Collection

	Private Sub LoadMessage()
		' Title is the object name plus the column order on two digits, e.g. NumOrder 3 gives "...
		' 03".
		Me.Text = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONColImp, True) & " " & VB6.Format(ColImp.NumOrder, "00")
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGIDOK)
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGIDCancel)
		lblRefInfo.Text = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONRefInfo, False)
		lblDefaultValue.Text = GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPValue, False)
		lblLength.Text = GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPLength, False)
		lblComment.Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment, False)
		lblTranslation.Text = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONTranslation, False)
		lblBuilder.Text = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONBuilder, False)
		chkVisible.Text = GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPVisible, False)
		chkAsked.Text = GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPAsked, False)
        chkReported.Text = GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPReported, False)
	End Sub
	
	' Initialisation de la fonction
	' Entr?e : L'objet importation, le type d'import
	Public Sub Init(ByRef pColImp As GColImp, ByRef pTypeImp As GDeclaration.EImportType)
		' Both arguments are only stored here; the controls are filled later by the Load handler.
		ColImp = pColImp
		TypeImp = pTypeImp
	End Sub
	
	' Cancel
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Le changement de ces valeurs n'a pas ?t? enregistr?
		Me.Close()
	End Sub
	
	' OK
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Si il y a eu une modification on sauvegarde les changements
        If Modify Or GCreate Then
            ' Company code is taken from the current cashier, so a new column is attached to the
            ' active company.
            ColImp.Modified = True
            ColImp.CompanyCode.Value = GGIMPI.Cashier.CompanyCode.Value
            ColImp.DefaultValue.Value = mskDefaultValue.Text
            ColImp.RefInfo_Code = RefInfo.Code
            ColImp.Translation_Code.Value = GSelTranslation.Code
            ColImp.Builder_Code.Value = GSelBuilder.Code
            ' The default value always comes from the mask box; the combo only copies its selected
            ' key into it.
            ColImp.Visible.Value = chkVisible.CheckState = System.Windows.Forms.CheckState.Checked
            ' Asked is forced to False whenever the column is visible, matching UpdateContext,
            ' which hides chkAsked in that case.
            ColImp.Asked.Value = IIf(chkVisible.CheckState = System.Windows.Forms.CheckState.Checked, False, chkAsked.CheckState = System.Windows.Forms.CheckState.Checked)
            ColImp.Reported.Value = chkReported.CheckState = System.Windows.Forms.CheckState.Checked
            ColImp.Comment.Value = txtComment.Text
            ' An empty length is saved as 0; CByte raises an error for text outside 0 to 255.
            ColImp.Length = CByte(IIf(GnumLength.Text = "", 0, GnumLength.Text))
            ColImp.RefInfo = RefInfo
        End If
		' Cleared so the Closing handler triggered by Close does not ask about unsaved changes.
		Modify = False
		' Fermeture de la boite de dialogue
		Me.Close()
	End Sub
	
	' Chargement de la liste des valeurs par d?faut
	Private Sub LoadDefaultValue()
        Dim Message As New GMessage
		Dim MFound As Boolean
		
		' Initialisation
		cmbDefaultValue.Items.Clear()
		
		' Both editors start hidden; exactly one of them is made visible below, depending on the
		' reference info.
		cmbDefaultValue.Visible = False
		mskDefaultValue.Visible = False
		mskDefaultValue.Text = ""
		
		' Chargement de la liste de s?lection
		EnumList = New Collection
		' Boolean references get a blank entry, then key "1" for true and key "0" for false.
		If RefInfo.DataType = GDeclaration.EFieldValueType.EFVTBoolean Then
			Dim Key, Value As String
			Key = ""
			Value = ""
			Call cmbdefaultValue_AddItem(Key, Value)
			
			Key = CStr(1)
			Value = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGIDBOOLEANTRUE))
			Call cmbdefaultValue_AddItem(Key, Value)
			
			Key = CStr(0)
			Value = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGIDBOOLEANFALSE))
			Call cmbdefaultValue_AddItem(Key, Value)
			
			cmbDefaultValue.Visible = True
			
		Else
			' Rap all?
			If RefInfo.Code = GDeclaration.ERefInfoCode.ERIDayType Then
                Dim Key, Value As String
				Key = ""
				Value = ""
				
				Call cmbdefaultValue_AddItem(Key, Value)
                ' One combo entry per day type message, walked with FindFirst and FindNext until
                ' no message is left.
                MFound = MMessage.FindFirstMessage(GMessage.EMessageType.EMTDayType, Message)
				Do While MFound
					Key = Message.Code
					Value = Message.Message
					Call cmbdefaultValue_AddItem(Key, Value)
                    MFound = MMessage.FindNextMessage(Message)
				Loop 

				cmbDefaultValue.Visible = True
				
			ElseIf RefInfo.Code = GDeclaration.ERefInfoCode.ERISex Then 
                Dim Key, Value As String
				Key = ""
				Value = ""
				
				Call cmbdefaultValue_AddItem(Key, Value)
				
				Key = "M"
				Value = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMMan, False)
				Call cmbdefaultValue_AddItem(Key, Value)
				
				Key = "F"
				Value = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMWoman, False)
				Call cmbdefaultValue_AddItem(Key, Value)
				
				cmbDefaultValue.Visible = True
				
			Else
				
				' Any other reference info is typed freely in the mask box.
				mskDefaultValue.Visible = True
				
				
			End If
		End If
	End Sub
	
	' Ajout d'un ?l?ment dans la liste de s?lection
	Private Sub cmbdefaultValue_AddItem(ByRef Key As String, ByRef Value As String)
        ' Wraps the display text and its key in an item so the key can be found again from the
        ' combo index.
        Dim EnumStr As New GBString
		Dim mColItem As New GColItem
		EnumStr.Value = Value
        mColItem.Init(EnumStr, Key)
		' Collection keys must be unique, so a duplicate key raises an error here before the combo
		' is changed.
		EnumList.Add(mColItem, Key)
		cmbDefaultValue.Items.Add((Value))
	End Sub
	
	' Selection d'un r?f?rentiel
	Private Sub cmdSelectRefInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectRefInfo.Click
        Dim RefInfoColl As New GCollectionGRefInfo
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Chargement de la collection des R?f?rentiels
		Call GGlobal.MRefInfo.GetListFromTypeImp(TypeImp, RefInfoColl)
		Call RefInfo.Choose(RefInfoColl)
		' Affichage du r?f?rentiel choisi
		txtRefInfo.Text = RefInfo.Label
        UpdateContext()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ' Initialisation de la boite
    Private Sub frmColImp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Setting txtRefInfo.Text raises TextChanged, which clears the translation, reloads the
        ' lists and empties the default value; the steps below therefore restore those values
        ' afterwards.
        Call RefInfo.Find((ColImp.RefInfo_Code))
        txtRefInfo.Text = GGlobal.MMsg.GetRefInfoLabel(ColImp.RefInfo_Code, False)
        RefInfo.Label = txtRefInfo.Text
        Call LoadDefaultValue()
        ' Changing these check boxes raises their handlers and sets Modify, which is reset at the
        ' end of Load.
        chkVisible.CheckState = IIf(ColImp.Visible.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkAsked.CheckState = IIf(ColImp.Asked.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkReported.CheckState = IIf(ColImp.Reported.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        ' Restored after LoadDefaultValue, which empties the mask box.
        mskDefaultValue.Text = ColImp.DefaultValue.Value
        ' Must run after LoadDefaultValue has rebuilt EnumList; the combo selection it makes
        ' copies the key back into the mask box.
        Call LoadcmbDefaultValue()
        ' Set after TextChanged has cleared it.
        GSelTranslation.Code = ColImp.Translation_Code.Value
        GSelBuilder.Code = ColImp.Builder_Code.Value
        GnumLength.Text = ColImp.Length
        txtComment.Text = ColImp.Comment.Value
        Call LoadMessage()
        ColImp.Modified = False
        GCreate = ColImp.CompanyCode.Value = ""
        ' The designer size becomes the smallest size the user can shrink the dialog to.
        MinimumSize = Size
        Call UpdateContext()
        Modify = False
    End Sub

    ''' <summary>
    ''' Linear search for the stored default value among the combo keys; e.g. "F" in the sex list is
    ''' item 3, so SelectedIndex becomes 2. With no match the combo keeps no selection.
    ''' </summary>
    Private Sub LoadcmbDefaultValue()
        Dim EnumStr As GColItem
        Dim i As Short
        For i = 1 To EnumList.Count()
            EnumStr = EnumList.Item(i)
            If ColImp.DefaultValue.Value = EnumStr.Key Then
                cmbDefaultValue.SelectedIndex = i - 1
                Exit Sub

            End If
        Next i
    End Sub

    ' Chargement de la liste des traductions associ?es au referentiel courant

    Private Sub loadGSelTranslation()
        Dim SQL As String
        ' Code is the selector value; the label shows the code followed by the label.
        SQL = "SELECT trim(Code) as SCode, trim(Code) + ' ' + trim(Label) as SLabel"
        SQL = SQL & " FROM Translation"
        ' Filtre de l'entreprise
        SQL = SQL & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
        ' Filtre d?limit?
        SQL = SQL & " AND RefInfo_Code=" & RefInfo.Code
        GSelTranslation.DSN = GGIMPI.DSN
        GSelTranslation.SQL = SQL
        GSelTranslation.CodeField = "SCode"
        GSelTranslation.LabelField = "SLabel"
    End Sub
	
	' Chargement de la liste des builders
	Private Sub loadGSelBuilder()
		Dim SQL As String
		
		' Builders are filtered by company only, not by reference info.
		SQL = "SELECT trim(Code) as SCode, trim(Code) + ' ' + trim(Label) as SLabel"
		SQL = SQL & " FROM Builder"
		' Filtre de l'entreprise
		SQL = SQL & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal
		GSelBuilder.DSN = GGIMPI.DSN
		GSelBuilder.SQL = SQL
		GSelBuilder.CodeField = "SCode"
		GSelBuilder.LabelField = "SLabel"
	End Sub
	
	' Selection d'une traduction
    Private Sub GSelTranslation_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelTranslation.ButtonClick
        Dim Translation As New GTranslation
		Dim CodeSelected As New GBasic.GBString
		Dim WnList As New frmTranslationList
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Traductions existantes
		WnList.CodeSelected = CodeSelected
		WnList.FilterRefInfo = RefInfo.Code
		WnList.GSelect = True
		Call WnList.ShowDialog()
		Call WnList.Dispose()
		' Chargement de la liste des translations
		Call loadGSelTranslation()
		' La traduction a ?t? s?lectionn?
		If CodeSelected.Value <> "" Then
			GSelTranslation.Code = Trim(CodeSelected.Value)
		End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ' Une traduction a ?t? s?lectionn?e
    Private Sub GSelTranslation_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelTranslation.Change
        Modify = True
    End Sub

    ' Affichage des d?tails d'une traduction
    Private Sub GSelTranslation_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelTranslation.DblClick
        Dim Translation As New GTranslation
        Dim CodeSelected As New GBasic.GBString
        Dim Found As Boolean
        If GSelTranslation.Code <> "" Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            CodeSelected.Value = GSelTranslation.Code
            ' Looked up by company and code; on failure the error stored in GGIMPI.Error is shown
            ' after the cursor is restored.
            Found = Translation.Find(GGIMPI.Cashier.CompanyCode, CodeSelected)
            If Found Then
                Translation.Show(Me)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not Found Then
                GUI.GErrorMessage.Display(GGIMPI.Error, True, "", "", Nothing)
            End If
        End If
    End Sub

    ' Selection d'un builder
    Private Sub GSelBuilder_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelBuilder.ButtonClick
        Dim CodeSelected As New GBasic.GBString
        Dim WnList As New frmBuilderList
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Builders existants
        WnList.CodeSelected = CodeSelected
        WnList.GSelect = True
        Call WnList.ShowDialog()
        Call WnList.Dispose()
        ' Chargement de la liste des Builders
        Call loadGSelBuilder()
        If CodeSelected.Value <> "" Then
            GSelBuilder.Code = Trim(CodeSelected.Value)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ' Un builder a ?t? s?lectionn?
    Private Sub GSelBuilder_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelBuilder.Change
        Modify = True
    End Sub

    ' Affichage des d?tails d'un builder
    Private Sub GSelBuilder_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelBuilder.DblClick
        Dim Builder As New GBuilder
        Dim CodeSelected As New GBasic.GBString
        Dim Found As Boolean
        If GSelBuilder.Code <> "" Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            CodeSelected.Value = GSelBuilder.Code
            ' Looked up by company and code; the details window is shown only when the builder
            ' exists.
            Found = Builder.Find(GGIMPI.Cashier.CompanyCode, CodeSelected)
            If Found Then
                Builder.Show(Me)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not Found Then
                GUI.GErrorMessage.Display(GGIMPI.Error, True, "", "", Nothing)
            End If
        End If
    End Sub

    ' Un ?l?ment du combo a ?t? modifi?
    Private Sub GcmbData_Change()
        Modify = True
    End Sub

    ' Changement du r?f?rentiel
    Private Sub txtRefInfo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.TextChanged
        Modify = True
        ' Mise ? blanc des ?l?ments qui d?pendent du RefInfo
        GSelTranslation.Code = ""
        Call loadGSelTranslation()
        Call loadGSelBuilder()
        Call LoadDefaultValue()
        ' Logique sp?cifique
        If RefInfo.Code = GDeclaration.ERefInfoCode.ERILineNumber Then
            mskDefaultValue.Text = ""
        End If
        ' Il n'est plus buildable on efface le builder
        If Not RefInfo.IsBuildable Then
            GSelBuilder.Code = ""
        End If
    End Sub

    Private Sub txtRefInfo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.DoubleClick
        ' Double-click is a shortcut for the select button and follows its enabled state.
        If cmdSelectRefInfo.Enabled Then
            Call cmdSelectRefInfo_Click(cmdSelectRefInfo, New System.EventArgs())
        End If
    End Sub

    ' Modification de l'indicateur de visibilit? d'une cl?
    Private Sub chkVisible_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkVisible.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub

    ' Modification de l'indicateur de saisie
    Private Sub chkAsked_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAsked.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub chkReported_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReported.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub


    Private Sub GnumLength_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GnumLength.Change
        Modify = True
    End Sub

    Private Sub mskDefaultValue_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDefaultValue.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
        Modify = True
    End Sub

    Private Sub cmbDefaultValue_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDefaultValue.SelectedIndexChanged
        Dim ColItem As GColItem
        ' Collection items start at 1 and combo indexes at 0, hence the + 1; index 0 is the blank
        ' entry.
        ColItem = EnumList.Item(cmbDefaultValue.SelectedIndex + 1) ' Le premier fait le blanc
        mskDefaultValue.Text = ColItem.Key
        Modify = True
        UpdateContext()
    End Sub

    Private Sub UpdateContext()
        ' Non-database reference infos hide the visible box and force it checked; that change
        ' raises chkVisible_CheckStateChanged, which calls this method once more with the state
        ' already settled.
        chkVisible.Visible = RefInfo.IsDBRefInfo()
        If Not RefInfo.IsDBRefInfo() Then
            chkVisible.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        ' The label reads as a default value only for a database reference that is visible or
        ' asked; otherwise it is a fixed value.
        lblDefaultValue.Text = IIf((chkVisible.CheckState = System.Windows.Forms.CheckState.Checked Or chkAsked.CheckState = System.Windows.Forms.CheckState.Checked) And RefInfo.IsDBRefInfo(), _
        GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMDefaultValue, False), _
        GGlobal.MMsg.GetColImpProperty(GDeclaration.EColImpProperty.ECIPValue, False))

        ' Asking is offered only for hidden columns whose reference info is askable.
        chkAsked.Visible = chkVisible.CheckState = System.Windows.Forms.CheckState.Unchecked And RefInfo.IsAskable()
        'Champs REPORT
        chkReported.Visible = RefInfo.IsDBRefInfo()
        GSelTranslation.Enabled = RefInfo.Translatable
        GSelBuilder.Enabled = RefInfo.IsBuildable()
        ' The default value cannot be edited when the reference code is 2.
        mskDefaultValue.GEnabled = RefInfo.Code <> 2

        Dim OK As Boolean = True
        ' When the reference code is 1, a default value is required: an empty mask box makes OK
        ' disabled, any other code passes.
        OK = OK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(mskDefaultValue.Text <> "" Or Not RefInfo.Code = 1, lblDefaultValue)

        cmdOK.Enabled = OK
    End Sub

    Private Sub frmColImp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Only unsaved edits prompt; answering No cancels the close and keeps the dialog open.
        If Modify Then
            If MsgBox(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGIDQuestionNotSaved), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True

                Exit Sub
            End If
        End If

        On Error Resume Next  'uniquement pour la fermeture
        ' Errors while closing the selector connections are ignored so the dialog can still close.
        GSelBuilder.GConnectClose()
        GSelTranslation.GConnectClose()
    End Sub
End Class

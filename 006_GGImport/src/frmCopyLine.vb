' Rebuilds the column list of an import line, either from another line stored for the current
' company or from the header row of a delimited file. Init must be called before the form is
' shown: it stores the target line and a shared flag, which is set True when a copy succeeds and
' False on cancel. On load the labels and the line selector's query are set up and UpdateContext
' runs. UpdateContext runs again on every option, text or selector change to enable the controls
' and the OK button. OK dispatches to CopyFromFile or CopyFromLine, and each of these replaces
' LineImp.ColImpList outright.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmCopyLine
	Inherits System.Windows.Forms.Form
	Private Enum EfrmCopyLine
		ETitle = 0
		EoptFile = 1
		EchkWithHeadComment = 2
	End Enum
	
	Private LineImp As GLine
	''' <summary>
	''' Shared with the caller, which reads its value after the form closes to learn whether LineImp
	''' was changed.
	''' </summary>
	Private Modified As GBasic.GBBoolean
	
	'----------------------------------------------------------------------------------------------------
	'Parametrage de la forme
	'----------------------------------------------------------------------------------------------------
	Public Sub Init(ByRef LineImp As GLine, ByRef pModified As GBasic.GBBoolean)
		
		Me.LineImp = LineImp
		Me.Modified = pModified
		
	End Sub
	
	'----------------------------------------------------------------------------------------------------
	'Chargement de tous les libellés en français ou anglais
	'----------------------------------------------------------------------------------------------------
	Private Sub LoadMessage()
		
		'Titre
		Me.Text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmCopyLine, EfrmCopyLine.ETitle) & "..."
		'Boutons de commandes
		Me.cmdOK.text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMsgOK) 'Valider
		Me.cmdCancel.text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EMsgCancel) 'Abandonner
		'Radio bouton et case à cocher
		Me.lblSeparator.text = GGlobal.MMsg.GetRefInfoLabel(ERefInfoCode.ERISeparator, True) & " :"
		Me.optLine.text = GGlobal.MMsg.GetSingleObjectName(EObjectName.EONLine, False)
		Me.optFile.text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmCopyLine, EfrmCopyLine.EoptFile)
		Me.chkWithHeadComment.text = GGlobal.MMessage.FindMessage(EGGIMPDomain.EGGIMPDfrmCopyLine, EfrmCopyLine.EchkWithHeadComment)
		
	End Sub
	
	'----------------------------------------------------------------------------------------------------
	'Chargement de la forme
	'----------------------------------------------------------------------------------------------------
	Private Sub frmCopyLine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		LoadMessage()
		loadGSelLine()
		UpdateContext()
		
		' Set after the first layout, so the user can enlarge the form but never shrink it below
		' its designed size.
		Me.MinimumSize = Me.Size
		
	End Sub
	
	Private Sub frmCopyLine_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		' Focus errors are ignored, for instance when the path box is disabled in line mode.
		On Error Resume Next
		
		txtFilePath.Focus()
		
	End Sub
	
	'------------------------------------------------------------------------------------------------------------------------------
	'Action sur boutton
	'------------------------------------------------------------------------------------------------------------------------------
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		' False tells the caller that LineImp was left untouched.
		Me.Modified.value = False
		Me.Close()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Dim Sucess As Boolean
		Dim FilePath As String
		Dim LineCode As String
		Dim Separator As String
		Dim WithHeadComment As Boolean
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		'Copie provenant d'un fichier
		If Me.optFile.Checked = True Then
			
			FilePath = Me.txtFilePath.Text
			' TabToSQL converts the typed separator; CopyFromFile stores it back through SQLToTab
			' as the separator column's default value.
			Separator = GGlobal.TabToSQL(Me.txtSeparator.Text)
			WithHeadComment = Me.chkWithHeadComment.CheckState = System.Windows.Forms.CheckState.Checked
			Sucess = CopyFromFile(FilePath, Separator, WithHeadComment)
			
		ElseIf Me.optLine.Checked = True Then 
			
			LineCode = Me.GSelLine.Code
			Sucess = CopyFromLine(LineCode)
			
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' Sucess stays False when neither option is checked, so the global error is shown instead
		' of closing.
		If Sucess = True Then
			Me.Modified.value = True
			Me.Close()
		Else
			' Relies on the failing Find, GetAllColImp, Init or ReadLine call having filled
			' GB.Error.
			GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True)
		End If
		
	End Sub
	
	'------------------------------------------------------------------------------------------------------------------------------
	'Recopie à partir de la table de l'objet ligne souhaité
	'------------------------------------------------------------------------------------------------------------------------------
	Private Function CopyFromLine(ByRef LineCode As String) As Boolean
		
		Dim LaLine As GLine
		Dim ColImp As GColImp
		Dim LaColImp As GColImp
		
		
		LaLine = New GLine
		LaLine.Code.Value = LineCode
		' The line is searched by company and code; its columns are loaded only when it is found.
		CopyFromLine = LaLine.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LaLine.Code)
		If CopyFromLine = True Then CopyFromLine = LaLine.GetAllColImp
		
		If CopyFromLine = True Then
			
			' The target's previous columns are discarded here, so a source line with no columns
			' leaves an empty list.
			LineImp.ColImpList = New GCollectionGColImp
			
			For	Each ColImp In LaLine.ColImpList
				
				' Bitmask test: a column is kept only if its flag holds every bit of the target's
				' TypeImp. For example, TypeImp 4 and Flag 6 give 6 And 4 = 4, so it is kept; Flag
				' 3 gives 0, so a neutral field with the same visibility takes its place, keeping
				' column count and order.
				If (ColImp.RefInfo.Flag And LineImp.TypeImp) <> LineImp.TypeImp Then
					LaColImp = New GColImp
					LaColImp.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
					LaColImp.RefInfo_Code = ERefInfoCode.ERINeutralField
					LaColImp.Visible.value = ColImp.Visible.value
					LineImp.ColImpList.Add(LaColImp)
				Else
					LineImp.ColImpList.Add(ColImp)
				End If
				
			Next ColImp
			
		End If
		
	End Function
	
	'------------------------------------------------------------------------------------------------------------------------------
	'Copie à partir du fichier
	'------------------------------------------------------------------------------------------------------------------------------
	Private Function CopyFromFile(ByRef FilePath As String, ByRef Separator As String, ByRef WithHeadComment As Boolean) As Boolean
		
		Dim FileImp As GFileImp
		Dim Line As GBasic.GBString
		Dim Field As String
		Dim Pos As String
		Dim FieldImp As GColImp
		
		'Créer et ouvrir le fichier à importer
		FileImp = New GFileImp
		' The Try begins only after Init, so the Finally close runs once Init has returned,
		' whether reading succeeds or throws.
		CopyFromFile = FileImp.Init(FilePath)
		
		'Lire la première ligne et créer le premier champ correspondant aux titres de colonnes
		Field = ""
		Try
			' Only the first line of the file is read; it is taken as the column header row.
			If CopyFromFile = True Then CopyFromFile = FileImp.ReadLine(Field)
		
			If CopyFromFile = True Then
			
				Line = New GBasic.GBString
				LineImp.ColImpList = New GCollectionGColImp
				Pos = Field
				Line.Value = Field
			
				' Pos holds the text still to split; the loop ends when it is empty, so an empty
				' header row yields an empty column list with a True result.
				While Pos <> "" 
				
					If CopyFromFile = True Then
					
						' If Separate puts the text before the separator in Field and the rest in
						' Pos, the header "A;B;C" with ";" produces neutral A, separator, neutral
						' B, separator, neutral C.
						Line.Separate(Separator, Field, Pos, CompareMethod.Text)
						FieldImp = New GColImp
						FieldImp.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
						FieldImp.RefInfo_Code = ERefInfoCode.ERINeutralField
						' Header text is kept as a comment only on request; otherwise the neutral
						' field's comment is left as created.
						If WithHeadComment = True Then FieldImp.Comment.Value = Field
						LineImp.ColImpList.Add(FieldImp)
					
						'Création de la zone séparatrice à partir du deuxième champ
						If Field <> Line.Value Then
							FieldImp = New GColImp
							FieldImp.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
							FieldImp.RefInfo_Code = ERefInfoCode.ERISeparator
							FieldImp.DefaultValue.value = GGlobal.SQLToTab(Separator)
							LineImp.ColImpList.Add(FieldImp)
							' The remainder becomes the next text to split.
							Line.Value = Pos
						End If
					
					End If
				
				End While 
			
			End If
		
		Finally
			' Closes the file even when reading raises an exception.
			FileImp.CloseFic()
		End Try
		
	End Function
	
	Private Sub frmCopyLine_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		
		' Releases this form's references; the caller keeps its own Modified object and still
		' reads its value.
		LineImp = Nothing
		Modified = Nothing
		
		On Error Resume Next
		' Errors while closing the selector's connection are ignored.
		Me.GSelLine.GConnectClose()
		
	End Sub
	
	Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
		Dim FilePath As New GBasic.GBString
		
		On Error Resume Next
		' The dialog opens on the current path; cancelling leaves the text box unchanged.
		Me.dialog.FileName = Me.txtFilePath.Text
		If Me.dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Me.txtFilePath.Text = Me.dialog.FileName
		
	End Sub
	
	Private Sub loadGSelLine()
		
		Dim SQL As String
		
		' The code is returned trimmed, and the display label is "code label" for the selector's
		' list.
		SQL = "SELECT trim(Code) as SCode, trim(Code) + ' ' + trim(Label) as SLabel"
		SQL = SQL & " FROM Line"
		' VBtoSQLEgal supplies the equality comparison, restricting the list to the current
		' company's lines.
		SQL = SQL & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal()
		
		Me.GSelLine.DSN = GGlobal.GGIMPI.DSN
		Me.GSelLine.SQL = SQL
		Me.GSelLine.CodeField = "SCode"
		Me.GSelLine.LabelField = "SLabel"
		
	End Sub
	
	Private Sub GSelLine_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.ButtonClick
		Dim LineCode As New GBasic.GBString
		Dim LaLine As New GLine
		
		Dim FrmListLine As New frmLineList
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' The list form writes the chosen code into this shared object; if it is still empty
		' afterwards, nothing was picked and the selector keeps its value.
		FrmListLine.CodeSelected = LineCode
		FrmListLine.GSelect = True
		FrmListLine.GAllowCreate = False
		FrmListLine.ShowDialog()
		FrmListLine.Dispose()
		If LineCode.Value <> "" Then GSelLine.Code = Trim(LineCode.Value)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub UpdateContext()
		' Guards against re-entry: clearing GSelLine.Code or the text boxes raises change events
		' that call UpdateContext again, and those nested calls return at once.
		Static EnCours As Boolean = False
		Dim Valid As Boolean
		
		If EnCours = False Then
			
			EnCours = True
			Valid = True
			
			If Me.optFile.Checked = True Then
				GSelLine.Code = ""
				' The indicator of the inactive option is reset to valid; the return value is
				' ignored.
				GUIGUIGlobal_definst.GU.IsFieldValid(True, Me.optLine)
				' In file mode, OK is enabled only when both the path and the separator are
				' non-empty.
				Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Me.txtFilePath.Text <> "", Me.optFile)
				Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Me.txtSeparator.Text <> "", Me.lblSeparator)
			ElseIf Me.optLine.Checked = True Then 
				' Switching to line mode clears the file inputs, so stale values cannot reach the
				' file copy.
				Me.txtFilePath.Text = ""
				Me.txtSeparator.Text = ""
				Me.chkWithHeadComment.CheckState = System.Windows.Forms.CheckState.Unchecked
				GUIGUIGlobal_definst.GU.IsFieldValid(True, Me.optFile)
				GUIGUIGlobal_definst.GU.IsFieldValid(True, Me.lblSeparator)
				' In line mode, OK requires a selected line code.
				Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Me.GSelLine.Code <> "", Me.optLine)
			End If
			
			'Titre de contexte et champs
			Me.GSelLine.Enabled = Me.optLine.Checked
			GUIGUIGlobal_definst.GU.SetEnabled(Me.txtFilePath, Me.optFile.Checked)
			GUIGUIGlobal_definst.GU.SetEnabled(Me.txtSeparator, Me.optFile.Checked)
			
			'Boutons de commande
			Me.cmdSelect.Enabled = Me.optFile.Checked
			Me.chkWithHeadComment.Enabled = Me.optFile.Checked
			Me.cmdOK.enabled = Valid
			
			EnCours = False
			
		End If
		
	End Sub
	
	Private Sub optFile_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFile.CheckedChanged
		
		' CheckedChanged fires on both the unchecked and the checked button; acting only on the
		' checked one runs UpdateContext once per switch. The late-bound Checked call depends on
		' Option Strict Off.
		If eventSender.Checked Then
			UpdateContext()
			On Error Resume Next
			txtFilePath.Focus()
		End If
		
	End Sub
	
	Private Sub optLine_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLine.CheckedChanged
		
		If eventSender.Checked Then
			UpdateContext()
			On Error Resume Next
			Me.GSelLine.Focus()
		End If
		
	End Sub
	
	Private Sub txtFilePath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilePath.TextChanged
		UpdateContext()
	End Sub
	
	Private Sub txtSeparator_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSeparator.TextChanged
		UpdateContext()
	End Sub
	
	Private Sub GSelLine_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.Change
		UpdateContext()
	End Sub
End Class

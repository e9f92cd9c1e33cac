' Edits one import task in a dialog. Init hands in the task object. Load binds two combo boxes to
' their domains, fills them and the text box from the task, and sets the layout. Edits in either
' combo or the text box set Modify. OK writes the values back only when Modify or GCreate is True.
' Changing the task type re-runs UpdateContext, which shows or hides the task value frame and
' resizes the form. Closing drops the task reference and closes both combos' connections.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmTaskImp
	Inherits System.Windows.Forms.Form
	
	Private TaskImp As GTaskImp
	Private Modify As Boolean
	Private GCreate As Boolean
	
	
	''' <summary>
	''' Must be called before the form loads, because Load and LoadMessage read the task's fields
	''' through this reference.
	''' </summary>
	Public Sub Init(ByRef pTaskImp As GTaskImp)
		TaskImp = pTaskImp
		
	End Sub
	
	Private Sub LoadMessage()
		
		Me.Text = GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONImport, True) & " " & TaskImp.Import_Code.Value & " - " & GGlobal.MMsg.GetSingleObjectName(GDeclaration.EObjectName.EONTaskImp, True) & " " & TaskImp.NumOrder
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGMGM_Accept)
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGMGM_Cancel)
		lblStartType.Text = GGlobal.MMsg.GetTaskImpProperty(GDeclaration.ETaskImpProperty.ETIPStartType, False)
		
		lblTaskType.Text = GGlobal.MMsg.GetTaskImpProperty(GDeclaration.ETaskImpProperty.ETIPTaskType, False)
		lblTaskValue.Text = GGlobal.MMsg.GetTaskImpProperty(GDeclaration.ETaskImpProperty.ETIPTaskValue, False)
		
	End Sub
	
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		If Modify Or GCreate Then
			TaskImp.Modified = True
			
			TaskImp.CompanyCode.Value = GGlobal.GGIMPI.Cashier.CompanyCode.Value
			TaskImp.StartType = CShort(GcmbStartType.BoundText)
			TaskImp.TaskType = CShort(GcmbTaskType.BoundText)
			' The task value is kept only when its frame is visible, which is the program task
			' type; for any other type it is saved as an empty string.
			TaskImp.TaskValue.Value = IIf(fraTaskValue.Visible, txtTaskValue.Text, "")
			
			
		End If
		Modify = False
		Me.Close()
	End Sub
	
	
	Private Sub frmTaskImp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		fraTaskValue.BackColor = System.Drawing.SystemColors.Control
		loadGcmbTaskType()
		loadGcmbStartType()
		' The two load calls above set each combo's source, language and domain before the stored
		' codes are bound to them.
		GcmbTaskType.BoundText = CStr(TaskImp.TaskType)
		GcmbStartType.BoundText = CStr(TaskImp.StartType)
		txtTaskValue.Text = TaskImp.TaskValue.Value
		LoadMessage()
		
		' Sets the first layout from the loaded task type, before the user makes any change.
		UpdateContext()
	End Sub
	
	Private Sub frmTaskImp_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		TaskImp = Nothing
		' Any error from closing the combo connections is ignored, so the Closed handler does not
		' raise.
		On Error Resume Next
		
		GcmbTaskType.GConnectClose()
		GcmbStartType.GConnectClose()
		
	End Sub
	
	Private Sub loadGcmbTaskType()
		
		GcmbTaskType.DatabaseName = GGlobal.GGIMPI.MMessage.Source
		GcmbTaskType.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
		GcmbTaskType.Domain = CStr(GSaleDeclaration.EDDDomain.EDDD_TaskImpType)
		
	End Sub
	
	Private Sub loadGcmbStartType()
		
		GcmbStartType.DatabaseName = GGlobal.GGIMPI.MMessage.Source
		GcmbStartType.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
		GcmbStartType.Domain = CStr(GSaleDeclaration.EDDDomain.EDDD_TaskStartType)
		
	End Sub
	
	Private Sub GcmbStartType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbStartType.Change
		Modify = True
	End Sub
	
	Private Sub GcmbTaskType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbTaskType.Change
		
		' Choosing the call task type also sets the start type to the same code. UpdateContext
		' then disables the start type combo, because the type is not program.
		If GcmbTaskType.BoundText = CStr(GSaleDeclaration.ETaskImpType.ETIPTaskType_Call) Then
			GcmbStartType.BoundText = CStr(GSaleDeclaration.ETaskImpType.ETIPTaskType_Call)
		End If
		
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub txtComment_Change()
		Modify = True
	End Sub
	
	Private Sub txtTaskValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTaskValue.TextChanged
		' Only user edits count; the value loaded into the box in Load does not.
		If txtTaskValue.Modified Then Modify = True
	End Sub
	
	Private Sub UpdateContext()
		Dim ProgramCase As Boolean
		
		ProgramCase = (GcmbTaskType.BoundText = CStr(ETaskImpType.ETIPTaskType_Program))
		fraTaskValue.Visible = ProgramCase
		' The start type can be chosen only for program tasks.
		GcmbStartType.GEnabled = (GcmbTaskType.BoundText = CStr(ETaskImpType.ETIPTaskType_Program))
		' Twip values: with the frame shown, the form is 2985 high and the buttons sit at 1920.
		' Without it, the form is 2490 and the buttons are at 1425. Both shift by the same 495
		' twips.
		Me.Height = VB6.TwipsToPixelsY(IIf(ProgramCase, 2985, 2490))
		cmdOK.Top = VB6.TwipsToPixelsY(IIf(ProgramCase, 1920, 1425))
		cmdCancel.Top = VB6.TwipsToPixelsY(IIf(ProgramCase, 1920, 1425))
		
	End Sub
End Class

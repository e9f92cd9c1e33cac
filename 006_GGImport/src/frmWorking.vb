' Shows a progress window that runs one import batch, reports its progress while it runs, and then
' shows whether it succeeded or failed. Batch must be assigned before the form loads, because Load
' and LoadMessage read it. Load sets up the tabs and captions and arms a single run. The next
' activation calls Batch.Run synchronously on the UI thread. WriteLine, DisplayStatus and the
' PrbBar methods are public so progress can be shown during that run, and each does nothing when
' Automatic is set. IsRunning blocks closing during the run, and Closed releases the batch and the
' global trace, summary and data report files.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports GUI.GUtilDatetime
Imports GGCardSystem
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports GBasic.GDeclaration
Friend Class frmWorking

#Region "Structure"

#End Region

#Region "Private Declarations"
	Private Enum EfrmWorking
		ETitle = 0
		EWorking = 1
		ESuccess = 2
		EFail = 3
		EWorkingSimul = 4
		ESuccessSimul = 5
		EFailSimul = 6
		EAskFilePathTitle = 7
	End Enum
    Public Batch As GBatch
    Const TABTRACE As Short = 0
    Const TABSUMMUARY As Short = 1
    Const PMESSAGE As Short = 1
    Const PPROGRESS As Short = 2
    Const NBPANEL As Short = 2
    Const PICCRITICAL As Short = 0 ' icone Critique
    Const PICINFORMATION As Short = 1 ' icone Information
    Private RunBatch As Boolean
    Private SummuaryLoaded As Boolean
    Private IsRunning As Boolean = False ' is the form is running?

    Const STEP_REFRESH As Short = 1 'pas d'avancement = 1 secondes
    Private LastRefresh As Date
    Private frmloaded As Boolean


#End Region

#Region "private Functions "




	''' <summary>
	''' Opens the dialog in DefaultDir. On OK it writes the chosen path to FilePath and returns
	''' True. If an error is raised, the handler exits with the default False and FilePath is left
	''' unchanged.
	''' </summary>
	Function AskFilePath(ByRef DefaultDir As String, ByRef FilePath As String) As Boolean
        On Error GoTo ErrorHandler
        dialog.Title = MMessage.FindMessage(EMessageId.EMsgImportFunction, EfrmWorking.EAskFilePathTitle)
        dialog.InitialDirectory = DefaultDir
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FilePath = dialog.FileName
            AskFilePath = True
        Else
            AskFilePath = False
            ' A cancel is also recorded as a canceled-by-user error on the global error object, so
            ' callers can report why no file was chosen.
            GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(EErrGlobal.EGEErrCanceledByUser, True), , "frmWorking", "AskFilePath", "", "", 0, "")
        End If

        Exit Function
ErrorHandler:

    End Function

	Private Sub LoadMessage()
		Me.Text = MMessage.FindMessage(EMessageId.EMsgImportFunction, EfrmWorking.ETitle) & " " & Batch.Code.Value
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIGMOK)
        ' When the batch is a simulation, IIf picks message 4 (EWorkingSimul) instead of 1
        ' (EWorking); the same pattern chooses the success and failure messages after the run.
        lblTitle.Text = MMessage.FindMessage(EMessageId.EMsgImportFunction, IIf(Batch.Simulation.Value, EfrmWorking.EWorkingSimul, EfrmWorking.EWorking)) & "..."

        _SSTab_TabPage0.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(GGlobal.EMessageId.EMsgCommon, GGlobal.ECommonMessageId.ECommonTrace))
        _SSTab_TabPage1.Text = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(GGlobal.EMessageId.EMsgCommon, GGlobal.ECommonMessageId.ECommonSummuary))
    End Sub

#End Region

#Region "Events  Management"

    Private Sub frmWorking_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        Batch = Nothing
        GGlobal.TraceFile = Nothing
        GGlobal.SummaryFile = Nothing
        GGlobal.DataReportFile = Nothing
    End Sub
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
	End Sub
	Private Sub frmWorking_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Activated fires each time the form regains focus. Only Load sets RunBatch, and it is
		' cleared before Run, so the batch runs at most once per load.
		If RunBatch And Not Automatic Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			txtTrace.Text = ""
            LastRefresh = Now
            RunBatch = False
            ' IsRunning is set before the run so that FormClosing cancels any close attempt while
            ' Run is blocking.
            IsRunning = True
			' Repaints the cleared trace and the wait cursor before the synchronous run holds the
			' UI thread.
			Me.Refresh()
			If Batch.Run() Then
                lblTitle.Text = MMessage.FindMessage(EMessageId.EMsgImportFunction, IIf(Batch.Simulation.Value, EfrmWorking.ESuccessSimul, EfrmWorking.ESuccess))
				picWorking.Image = My.Resources.ImageInfo
			Else
                lblTitle.Text = MMessage.FindMessage(EMessageId.EMsgImportFunction, IIf(Batch.Simulation.Value, EfrmWorking.EFailSimul, EfrmWorking.EFail))

                picWorking.image = My.Resources.ImageError

            End If
			DisplayStatus("") 'Reset Status
            PrbBar_Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            IsRunning = False
		End If
        ' Reached on every activation, including Automatic mode where nothing runs here, so OK
        ' ends up enabled once no batch is running.
        If Not IsRunning Then
            cmdOK.Enabled = True
        End If

	End Sub
    Sub DisplayStatus(ByVal s As String)
        If (Not Automatic) Then

                'show message in status bar
                MyToolStripStatusLabel.Text = s
                Me.Refresh()

        End If
    End Sub
    Sub WriteLine(ByVal s As String)
        If (Not Automatic) Then

                'append the line to the trace
                Me.txtTrace.Text = txtTrace.Text & s
                Me.txtTrace.Text = txtTrace.Text & vbCrLf
                ' Each line rebuilds the whole Text string twice, then moves the caret to offset
                ' 50000 and refreshes so the new line is painted during the blocking run.
                Me.txtTrace.SelectionStart = 50000
                Me.Refresh()
        End If
    End Sub

    Private Sub frmWorking_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (IsRunning) Then
            e.Cancel = True
        End If

    End Sub

    Private Sub frmWorking_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Clearing and adding tab pages can raise SelectedIndexChanged; with frmloaded False that
        ' handler returns at once until Load finishes.
        frmloaded = False
        ' hide progress massage in the status bar
        ToolStripStatusLabelProgress.Text = ""
        ' Initialize the icon
        Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.EImport)

        ' Initialize the tabs
        Me.SSTab.Controls.Clear()
        Me.SSTab.Controls.Add(Me._SSTab_TabPage0)

        ' The summary tab is added only when the batch archives the summary file type; otherwise
        ' only the trace tab exists.
        If Batch.IsFileArchived(EFileType.EHFTSummary) Then
            Me.SSTab.Controls.Add(Me._SSTab_TabPage1)
        End If
        SummuaryLoaded = False
        RunBatch = True

		LoadMessage()
        frmloaded = True
    End Sub

    ''' <summary>
    ''' Initialize Prb bar
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <remarks></remarks>
    Sub PrbBar_Init(ByRef Max As Integer)

        ' Minimum is fixed at 0 and Maximum at Max, so later values are shown as a share of Max.
        ' On Error Resume Next skips any failing assignment.
        If (Not Automatic) Then
            On Error Resume Next
            ' Position
            ' Minimum
            MyToolStripProgressBar.Minimum = 0
            ' Maximum
            MyToolStripProgressBar.Maximum = Max

            ' Value
            PrbBar_SetValue(0)
            ToolStripStatusLabelProgress.Visible = True
            MyToolStripProgressBar.Visible = True
        End If
    End Sub
    ''' <summary>
    '''  Set a value fr PrbBar
    ''' </summary>
    ''' <param name="Val"></param>
    ''' <remarks></remarks>
    Sub PrbBar_SetValue(ByRef Val As Integer)
        If (Not Automatic) Then

            On Error Resume Next

                ' Value
                MyToolStripProgressBar.Value = Val
                ' label for progression
                ToolStripStatusLabelProgress.Text = CStr(CShort(100 * Val / MyToolStripProgressBar.Maximum)) & "%"
                ' DateDiff counts whole seconds, so messages are pumped only once at least two
                ' seconds have passed since LastRefresh. This keeps the window responsive without
                ' calling DoEvents on every value.
                If (VB.DateDiff(VB.DateInterval.Second, Me.LastRefresh, Now) > 1) Then
                    LastRefresh = Now
                    System.Windows.Forms.Application.DoEvents()
                End If

        End If
    End Sub
    ''' <summary>
    ''' Hide prb bar
    ''' </summary>
    ''' <remarks></remarks>
    Sub PrbBar_Hide()

        If (Not Automatic) Then
            On Error Resume Next

            ' Value
                MyToolStripProgressBar.Visible = False
                ToolStripStatusLabelProgress.Visible = False
        End If
    End Sub



#End Region

	Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
		Static lastIndex As Short = SSTab.SelectedIndex
        If Not frmloaded Then Exit Sub

        'go to summuary tab : if not already done, load summuary web page
        If (Not SummuaryLoaded And SummaryFile.Path <> "") And GBasicGBGlobal_definst.GB.FileIsAccessible(SummaryFile.Path, False) Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Navigation errors are skipped, and SummuaryLoaded is still set afterwards, so a
            ' failed load is not retried.
            On Error Resume Next
            WebBrowser1.Navigate(SummaryFile.Path)
            SummuaryLoaded = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        lastIndex = SSTab.SelectedIndex

    End Sub

End Class

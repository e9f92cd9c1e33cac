Option Strict Off
Option Explicit On
Partial Class frmWorking
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWorking))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SSTab = New System.Windows.Forms.TabControl
		Me._SSTab_TabPage0 = New System.Windows.Forms.TabPage
		Me.txtTrace = New System.Windows.Forms.TextBox
		Me._SSTab_TabPage1 = New System.Windows.Forms.TabPage
		Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
		Me.picWorking = New System.Windows.Forms.PictureBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.lblTitle = New System.Windows.Forms.Label
		Me.dialog = New System.Windows.Forms.OpenFileDialog
		Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
		Me.MyToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
		Me.ToolStripStatusLabelProgress = New System.Windows.Forms.ToolStripStatusLabel
		Me.MyToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar
		Me.SSTab.SuspendLayout()
		Me._SSTab_TabPage0.SuspendLayout()
		Me._SSTab_TabPage1.SuspendLayout()
		CType(Me.picWorking, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StatusStrip1.SuspendLayout()
		Me.SuspendLayout()
		'
		'SSTab
		'
		Me.SSTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage0)
		Me.SSTab.Controls.Add(Me._SSTab_TabPage1)
		Me.SSTab.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab.Location = New System.Drawing.Point(4, 49)
		Me.SSTab.Name = "SSTab"
		Me.SSTab.SelectedIndex = 0
		Me.SSTab.Size = New System.Drawing.Size(741, 325)
		Me.SSTab.TabIndex = 4
		'
		'_SSTab_TabPage0
		'
		Me._SSTab_TabPage0.Controls.Add(Me.txtTrace)
		Me._SSTab_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage0.Name = "_SSTab_TabPage0"
		Me._SSTab_TabPage0.Size = New System.Drawing.Size(733, 299)
		Me._SSTab_TabPage0.TabIndex = 0
		Me._SSTab_TabPage0.Text = "Trace"
		'
		'txtTrace
		'
		Me.txtTrace.AcceptsReturn = True
		Me.txtTrace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtTrace.BackColor = System.Drawing.SystemColors.Window
		Me.txtTrace.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTrace.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtTrace.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTrace.Location = New System.Drawing.Point(9, 13)
		Me.txtTrace.MaxLength = 0
		Me.txtTrace.Multiline = True
		Me.txtTrace.Name = "txtTrace"
		Me.txtTrace.ReadOnly = True
		Me.txtTrace.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTrace.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtTrace.Size = New System.Drawing.Size(717, 281)
		Me.txtTrace.TabIndex = 5
		Me.txtTrace.WordWrap = False
		'
		'_SSTab_TabPage1
		'
		Me._SSTab_TabPage1.Controls.Add(Me.WebBrowser1)
		Me._SSTab_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab_TabPage1.Name = "_SSTab_TabPage1"
		Me._SSTab_TabPage1.Size = New System.Drawing.Size(733, 299)
		Me._SSTab_TabPage1.TabIndex = 1
		Me._SSTab_TabPage1.Text = "Summuary"
		'
		'WebBrowser1
		'
		Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
		Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
		Me.WebBrowser1.Name = "WebBrowser1"
		Me.WebBrowser1.Size = New System.Drawing.Size(733, 299)
		Me.WebBrowser1.TabIndex = 0
		'
		'picWorking
		'
		Me.picWorking.BackColor = System.Drawing.SystemColors.Control
		Me.picWorking.Cursor = System.Windows.Forms.Cursors.Default
		Me.picWorking.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picWorking.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picWorking.Image = My.Resources.Resources.ImageClock
		Me.picWorking.Location = New System.Drawing.Point(10, 10)
		Me.picWorking.Name = "picWorking"
		Me.picWorking.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picWorking.Size = New System.Drawing.Size(33, 34)
		Me.picWorking.TabIndex = 2
		Me.picWorking.TabStop = False
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdOK.Enabled = False
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(644, 380)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(101, 27)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'lblTitle
		'
		Me.lblTitle.BackColor = System.Drawing.SystemColors.Control
		Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTitle.Location = New System.Drawing.Point(53, 17)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTitle.Size = New System.Drawing.Size(188, 18)
		Me.lblTitle.TabIndex = 3
		Me.lblTitle.Text = "lblTitle"
		'
		'StatusStrip1
		'
		Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyToolStripStatusLabel, Me.ToolStripStatusLabelProgress, Me.MyToolStripProgressBar})
		Me.StatusStrip1.Location = New System.Drawing.Point(0, 417)
		Me.StatusStrip1.Name = "StatusStrip1"
		Me.StatusStrip1.Size = New System.Drawing.Size(748, 22)
		Me.StatusStrip1.TabIndex = 7
		Me.StatusStrip1.Text = "StatusStrip1"
		'
		'MyToolStripStatusLabel
		'
		Me.MyToolStripStatusLabel.Name = "MyToolStripStatusLabel"
		Me.MyToolStripStatusLabel.Size = New System.Drawing.Size(484, 17)
		Me.MyToolStripStatusLabel.Spring = True
		Me.MyToolStripStatusLabel.Text = "ToolStripStatusLabel1"
		Me.MyToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'ToolStripStatusLabelProgress
		'
		Me.ToolStripStatusLabelProgress.Name = "ToolStripStatusLabelProgress"
		Me.ToolStripStatusLabelProgress.Size = New System.Drawing.Size(147, 17)
		Me.ToolStripStatusLabelProgress.Text = "ToolStripStatusLabelProgress"
		'
		'MyToolStripProgressBar
		'
		Me.MyToolStripProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.MyToolStripProgressBar.Name = "MyToolStripProgressBar"
		Me.MyToolStripProgressBar.Size = New System.Drawing.Size(100, 16)
		'
		'frmWorking
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(748, 439)
		Me.Controls.Add(Me.StatusStrip1)
		Me.Controls.Add(Me.SSTab)
		Me.Controls.Add(Me.picWorking)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.lblTitle)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(754, 464)
		Me.Name = "frmWorking"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmWorking"
		Me.SSTab.ResumeLayout(False)
		Me._SSTab_TabPage0.ResumeLayout(False)
		Me._SSTab_TabPage0.PerformLayout()
		Me._SSTab_TabPage1.ResumeLayout(False)
		CType(Me.picWorking, System.ComponentModel.ISupportInitialize).EndInit()
		Me.StatusStrip1.ResumeLayout(False)
		Me.StatusStrip1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtTrace As System.Windows.Forms.TextBox
    Public WithEvents _SSTab_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _SSTab_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab As System.Windows.Forms.TabControl
	Public WithEvents picWorking As System.Windows.Forms.PictureBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblTitle As System.Windows.Forms.Label
	Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents dialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MyToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MyToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabelProgress As System.Windows.Forms.ToolStripStatusLabel
#End Region
End Class

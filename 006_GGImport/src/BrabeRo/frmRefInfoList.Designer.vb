Imports GGImport
Namespace Global.BrabeRo
Partial Class frmRefInfoList
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtSearch As System.Windows.Forms.TextBox
	Public WithEvents cmdSearch As System.Windows.Forms.Button
	Public WithEvents lblRefInfoCommentDomains As System.Windows.Forms.Label
	Public WithEvents lstDomains As System.Windows.Forms.ListBox
	Public WithEvents lstRefInfoDomains As System.Windows.Forms.ListBox
	Public WithEvents _SSTab_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents lblRefInfoCommentTypes As System.Windows.Forms.Label
	Public WithEvents lstTypes As System.Windows.Forms.ListBox
	Public WithEvents lstRefInfoTypes As System.Windows.Forms.ListBox
	Public WithEvents _SSTab_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents lblRefInfoCommentAlpha As System.Windows.Forms.Label
	Public WithEvents lstAlpha As System.Windows.Forms.ListBox
	Public WithEvents _SSTab_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents SSTab As System.Windows.Forms.TabControl
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lblSearch As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRefInfoList))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.SSTab = New System.Windows.Forms.TabControl()
        Me._SSTab_TabPage0 = New System.Windows.Forms.TabPage()
        Me.lblRefInfoCommentDomains = New System.Windows.Forms.Label()
        Me.lstDomains = New System.Windows.Forms.ListBox()
        Me.lstRefInfoDomains = New System.Windows.Forms.ListBox()
        Me._SSTab_TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblRefInfoCommentTypes = New System.Windows.Forms.Label()
        Me.lstTypes = New System.Windows.Forms.ListBox()
        Me.lstRefInfoTypes = New System.Windows.Forms.ListBox()
        Me._SSTab_TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblRefInfoCommentAlpha = New System.Windows.Forms.Label()
        Me.lstAlpha = New System.Windows.Forms.ListBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.SSTab.SuspendLayout()
        Me._SSTab_TabPage0.SuspendLayout()
        Me._SSTab_TabPage1.SuspendLayout()
        Me._SSTab_TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSearch
        '
        Me.txtSearch.AcceptsReturn = True
        Me.txtSearch.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearch.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearch.Location = New System.Drawing.Point(115, 6)
        Me.txtSearch.MaxLength = 0
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearch.Size = New System.Drawing.Size(260, 22)
        Me.txtSearch.TabIndex = 5
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(386, 6)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(99, 27)
        Me.cmdSearch.TabIndex = 6
        Me.cmdSearch.Text = "cmdSearch"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'SSTab
        '
        Me.SSTab.Controls.Add(Me._SSTab_TabPage0)
        Me.SSTab.Controls.Add(Me._SSTab_TabPage1)
        Me.SSTab.Controls.Add(Me._SSTab_TabPage2)
        Me.SSTab.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab.Location = New System.Drawing.Point(11, 44)
        Me.SSTab.Name = "SSTab"
        Me.SSTab.SelectedIndex = 0
        Me.SSTab.Size = New System.Drawing.Size(475, 287)
        Me.SSTab.TabIndex = 0
        '
        '_SSTab_TabPage0
        '
        Me._SSTab_TabPage0.Controls.Add(Me.lblRefInfoCommentDomains)
        Me._SSTab_TabPage0.Controls.Add(Me.lstDomains)
        Me._SSTab_TabPage0.Controls.Add(Me.lstRefInfoDomains)
        Me._SSTab_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab_TabPage0.Name = "_SSTab_TabPage0"
        Me._SSTab_TabPage0.Size = New System.Drawing.Size(467, 261)
        Me._SSTab_TabPage0.TabIndex = 0
        Me._SSTab_TabPage0.Text = "Domain"
        '
        'lblRefInfoCommentDomains
        '
        Me.lblRefInfoCommentDomains.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefInfoCommentDomains.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefInfoCommentDomains.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefInfoCommentDomains.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefInfoCommentDomains.Location = New System.Drawing.Point(18, 268)
        Me.lblRefInfoCommentDomains.Name = "lblRefInfoCommentDomains"
        Me.lblRefInfoCommentDomains.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefInfoCommentDomains.Size = New System.Drawing.Size(439, 16)
        Me.lblRefInfoCommentDomains.TabIndex = 9
        Me.lblRefInfoCommentDomains.Text = "lblRefInfoCommentTypes"
        '
        'lstDomains
        '
        Me.lstDomains.BackColor = System.Drawing.SystemColors.Window
        Me.lstDomains.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDomains.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDomains.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDomains.ItemHeight = 16
        Me.lstDomains.Location = New System.Drawing.Point(15, 16)
        Me.lstDomains.Name = "lstDomains"
        Me.lstDomains.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDomains.Size = New System.Drawing.Size(136, 228)
        Me.lstDomains.TabIndex = 10
        '
        'lstRefInfoDomains
        '
        Me.lstRefInfoDomains.BackColor = System.Drawing.SystemColors.Window
        Me.lstRefInfoDomains.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstRefInfoDomains.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRefInfoDomains.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstRefInfoDomains.ItemHeight = 16
        Me.lstRefInfoDomains.Location = New System.Drawing.Point(159, 16)
        Me.lstRefInfoDomains.Name = "lstRefInfoDomains"
        Me.lstRefInfoDomains.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstRefInfoDomains.Size = New System.Drawing.Size(294, 228)
        Me.lstRefInfoDomains.TabIndex = 11
        '
        '_SSTab_TabPage1
        '
        Me._SSTab_TabPage1.Controls.Add(Me.lblRefInfoCommentTypes)
        Me._SSTab_TabPage1.Controls.Add(Me.lstTypes)
        Me._SSTab_TabPage1.Controls.Add(Me.lstRefInfoTypes)
        Me._SSTab_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab_TabPage1.Name = "_SSTab_TabPage1"
        Me._SSTab_TabPage1.Size = New System.Drawing.Size(467, 261)
        Me._SSTab_TabPage1.TabIndex = 1
        Me._SSTab_TabPage1.Text = "Types"
        '
        'lblRefInfoCommentTypes
        '
        Me.lblRefInfoCommentTypes.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefInfoCommentTypes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefInfoCommentTypes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefInfoCommentTypes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefInfoCommentTypes.Location = New System.Drawing.Point(18, 268)
        Me.lblRefInfoCommentTypes.Name = "lblRefInfoCommentTypes"
        Me.lblRefInfoCommentTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefInfoCommentTypes.Size = New System.Drawing.Size(439, 16)
        Me.lblRefInfoCommentTypes.TabIndex = 8
        Me.lblRefInfoCommentTypes.Text = "lblRefInfoCommentTypes"
        '
        'lstTypes
        '
        Me.lstTypes.BackColor = System.Drawing.SystemColors.Window
        Me.lstTypes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstTypes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTypes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstTypes.ItemHeight = 16
        Me.lstTypes.Location = New System.Drawing.Point(15, 16)
        Me.lstTypes.Name = "lstTypes"
        Me.lstTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstTypes.Size = New System.Drawing.Size(136, 228)
        Me.lstTypes.TabIndex = 1
        '
        'lstRefInfoTypes
        '
        Me.lstRefInfoTypes.BackColor = System.Drawing.SystemColors.Window
        Me.lstRefInfoTypes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstRefInfoTypes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRefInfoTypes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstRefInfoTypes.ItemHeight = 16
        Me.lstRefInfoTypes.Location = New System.Drawing.Point(159, 16)
        Me.lstRefInfoTypes.Name = "lstRefInfoTypes"
        Me.lstRefInfoTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstRefInfoTypes.Size = New System.Drawing.Size(294, 228)
        Me.lstRefInfoTypes.TabIndex = 2
        '
        '_SSTab_TabPage2
        '
        Me._SSTab_TabPage2.Controls.Add(Me.lblRefInfoCommentAlpha)
        Me._SSTab_TabPage2.Controls.Add(Me.lstAlpha)
        Me._SSTab_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab_TabPage2.Name = "_SSTab_TabPage2"
        Me._SSTab_TabPage2.Size = New System.Drawing.Size(467, 261)
        Me._SSTab_TabPage2.TabIndex = 2
        Me._SSTab_TabPage2.Text = "Alpha"
        '
        'lblRefInfoCommentAlpha
        '
        Me.lblRefInfoCommentAlpha.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefInfoCommentAlpha.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefInfoCommentAlpha.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefInfoCommentAlpha.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefInfoCommentAlpha.Location = New System.Drawing.Point(18, 268)
        Me.lblRefInfoCommentAlpha.Name = "lblRefInfoCommentAlpha"
        Me.lblRefInfoCommentAlpha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefInfoCommentAlpha.Size = New System.Drawing.Size(439, 16)
        Me.lblRefInfoCommentAlpha.TabIndex = 13
        Me.lblRefInfoCommentAlpha.Text = "lblRefInfoCommentAlpha"
        '
        'lstAlpha
        '
        Me.lstAlpha.BackColor = System.Drawing.SystemColors.Window
        Me.lstAlpha.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAlpha.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAlpha.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAlpha.ItemHeight = 16
        Me.lstAlpha.Location = New System.Drawing.Point(15, 16)
        Me.lstAlpha.Name = "lstAlpha"
        Me.lstAlpha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAlpha.Size = New System.Drawing.Size(438, 228)
        Me.lstAlpha.TabIndex = 12
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(274, 343)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(383, 343)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblSearch
        '
        Me.lblSearch.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSearch.Location = New System.Drawing.Point(13, 8)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSearch.Size = New System.Drawing.Size(102, 18)
        Me.lblSearch.TabIndex = 7
        Me.lblSearch.Text = "lblSearch :"
        '
        'frmRefInfoList
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(496, 386)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.SSTab)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblSearch)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRefInfoList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRefInfoList"
        Me.SSTab.ResumeLayout(False)
        Me._SSTab_TabPage0.ResumeLayout(False)
        Me._SSTab_TabPage1.ResumeLayout(False)
        Me._SSTab_TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace

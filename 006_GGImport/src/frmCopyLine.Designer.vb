Partial Class frmCopyLine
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
    Public WithEvents optFile As System.Windows.Forms.RadioButton
    Public WithEvents optLine As System.Windows.Forms.RadioButton
	Public WithEvents chkWithHeadComment As System.Windows.Forms.CheckBox
    Public WithEvents txtSeparator As System.Windows.Forms.TextBox
    Public WithEvents txtFilePath As System.Windows.Forms.TextBox
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents GSelLine As GXSelector.GSelector
    Friend WithEvents dialog As System.Windows.Forms.OpenFileDialog
	Public WithEvents lblSeparator As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCopyLine))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optFile = New System.Windows.Forms.RadioButton()
        Me.optLine = New System.Windows.Forms.RadioButton()
        Me.chkWithHeadComment = New System.Windows.Forms.CheckBox()
        Me.txtSeparator = New System.Windows.Forms.TextBox()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GSelLine = New GXSelector.GSelector()
        Me.lblSeparator = New System.Windows.Forms.Label()
        Me.dialog = New System.Windows.Forms.OpenFileDialog()
        CType(Me.GSelLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optFile
        '
        Me.optFile.BackColor = System.Drawing.SystemColors.Control
        Me.optFile.Checked = True
        Me.optFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.optFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFile.Location = New System.Drawing.Point(15, 58)
        Me.optFile.Name = "optFile"
        Me.optFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optFile.Size = New System.Drawing.Size(73, 18)
        Me.optFile.TabIndex = 0
        Me.optFile.TabStop = True
        Me.optFile.Text = "optFile"
        Me.optFile.UseVisualStyleBackColor = False
        '
        'optLine
        '
        Me.optLine.BackColor = System.Drawing.SystemColors.Control
        Me.optLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLine.Location = New System.Drawing.Point(15, 18)
        Me.optLine.Name = "optLine"
        Me.optLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLine.Size = New System.Drawing.Size(73, 21)
        Me.optLine.TabIndex = 8
        Me.optLine.TabStop = True
        Me.optLine.Text = "optLine"
        Me.optLine.UseVisualStyleBackColor = False
        '
        'chkWithHeadComment
        '
        Me.chkWithHeadComment.BackColor = System.Drawing.SystemColors.Control
        Me.chkWithHeadComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkWithHeadComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWithHeadComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWithHeadComment.Location = New System.Drawing.Point(113, 111)
        Me.chkWithHeadComment.Name = "chkWithHeadComment"
        Me.chkWithHeadComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkWithHeadComment.Size = New System.Drawing.Size(376, 22)
        Me.chkWithHeadComment.TabIndex = 5
        Me.chkWithHeadComment.Text = "chkWithHeadComment"
        Me.chkWithHeadComment.UseVisualStyleBackColor = False
        '
        'txtSeparator
        '
        Me.txtSeparator.AcceptsReturn = True
        Me.txtSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSeparator.BackColor = System.Drawing.SystemColors.Window
        Me.txtSeparator.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSeparator.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSeparator.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSeparator.Location = New System.Drawing.Point(113, 83)
        Me.txtSeparator.MaxLength = 0
        Me.txtSeparator.Name = "txtSeparator"
        Me.txtSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSeparator.Size = New System.Drawing.Size(381, 22)
        Me.txtSeparator.TabIndex = 4
        '
        'txtFilePath
        '
        Me.txtFilePath.AcceptsReturn = True
        Me.txtFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilePath.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilePath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFilePath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilePath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilePath.Location = New System.Drawing.Point(113, 54)
        Me.txtFilePath.MaxLength = 0
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFilePath.Size = New System.Drawing.Size(381, 22)
        Me.txtFilePath.TabIndex = 1
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(498, 54)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(34, 22)
        Me.cmdSelect.TabIndex = 2
        Me.cmdSelect.Text = "..."
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(431, 152)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(324, 152)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 27)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GSelLine
        '
        Me.GSelLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelLine.BackColor = System.Drawing.SystemColors.Window
        Me.GSelLine.ButtonCaption = "..."
        Me.GSelLine.ButtonEnabled = True
        Me.GSelLine.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelLine.ButtonPicture = Nothing
        Me.GSelLine.ButtonProportion = 8.0R
        Me.GSelLine.ButtonVisible = True
        Me.GSelLine.Code = ""
        Me.GSelLine.CodeField = Nothing
        Me.GSelLine.CodeProportion = 14.0R
        Me.GSelLine.CodeUpperLower = False
        Me.GSelLine.CodeVisible = True
        Me.GSelLine.DSN = Nothing
        Me.GSelLine.LabelField = Nothing
        Me.GSelLine.Location = New System.Drawing.Point(113, 17)
        Me.GSelLine.Mask = Nothing
        Me.GSelLine.MaxLength = CType(5, Short)
        Me.GSelLine.Name = "GSelLine"
        Me.GSelLine.Size = New System.Drawing.Size(419, 22)
        Me.GSelLine.SQL = Nothing
        Me.GSelLine.TabIndex = 9
        Me.GSelLine.Tabul = False
        '
        'lblSeparator
        '
        Me.lblSeparator.BackColor = System.Drawing.SystemColors.Control
        Me.lblSeparator.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSeparator.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeparator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSeparator.Location = New System.Drawing.Point(27, 86)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSeparator.Size = New System.Drawing.Size(81, 24)
        Me.lblSeparator.TabIndex = 3
        Me.lblSeparator.Text = "lblSeparator :"
        '
        'frmCopyLine
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(548, 195)
        Me.Controls.Add(Me.optFile)
        Me.Controls.Add(Me.optLine)
        Me.Controls.Add(Me.chkWithHeadComment)
        Me.Controls.Add(Me.txtSeparator)
        Me.Controls.Add(Me.txtFilePath)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GSelLine)
        Me.Controls.Add(Me.lblSeparator)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopyLine"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCopyLine"
        CType(Me.GSelLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class

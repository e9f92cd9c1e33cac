<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaskImp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
	Public WithEvents txtTaskValue As System.Windows.Forms.TextBox
	Public WithEvents lblTaskValue As System.Windows.Forms.Label
	Public WithEvents fraTaskValue As System.Windows.Forms.Panel
	Public WithEvents picExe As System.Windows.Forms.PictureBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents GcmbTaskType As GXECombo.GECombo
	Public WithEvents GcmbStartType As GXECombo.GECombo
	Public WithEvents lblStartType As System.Windows.Forms.Label
	Public WithEvents lblTaskType As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTaskImp))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraTaskValue = New System.Windows.Forms.Panel
        Me.txtTaskValue = New System.Windows.Forms.TextBox
        Me.lblTaskValue = New System.Windows.Forms.Label
        Me.picExe = New System.Windows.Forms.PictureBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GcmbTaskType = New GXECombo.GECombo
        Me.GcmbStartType = New GXECombo.GECombo
        Me.lblStartType = New System.Windows.Forms.Label
        Me.lblTaskType = New System.Windows.Forms.Label
        Me.fraTaskValue.SuspendLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbTaskType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbStartType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraTaskValue
        '
        Me.fraTaskValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraTaskValue.Controls.Add(Me.txtTaskValue)
        Me.fraTaskValue.Controls.Add(Me.lblTaskValue)
        Me.fraTaskValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraTaskValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTaskValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraTaskValue.Location = New System.Drawing.Point(18, 76)
        Me.fraTaskValue.Name = "fraTaskValue"
        Me.fraTaskValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTaskValue.Size = New System.Drawing.Size(376, 27)
        Me.fraTaskValue.TabIndex = 7
        Me.fraTaskValue.Text = "Frame1"
        '
        'txtTaskValue
        '
        Me.txtTaskValue.AcceptsReturn = True
        Me.txtTaskValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtTaskValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTaskValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTaskValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTaskValue.Location = New System.Drawing.Point(102, 0)
        Me.txtTaskValue.MaxLength = 255
        Me.txtTaskValue.Multiline = True
        Me.txtTaskValue.Name = "txtTaskValue"
        Me.txtTaskValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTaskValue.Size = New System.Drawing.Size(238, 27)
        Me.txtTaskValue.TabIndex = 9
        '
        'lblTaskValue
        '
        Me.lblTaskValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaskValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaskValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTaskValue.Location = New System.Drawing.Point(0, 3)
        Me.lblTaskValue.Name = "lblTaskValue"
        Me.lblTaskValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaskValue.Size = New System.Drawing.Size(110, 23)
        Me.lblTaskValue.TabIndex = 8
        Me.lblTaskValue.Text = "lblTaskValue :"
        '
        'picExe
        '
        Me.picExe.BackColor = System.Drawing.SystemColors.Control
        Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExe.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picExe.Image = CType(resources.GetObject("picExe.Image"), System.Drawing.Image)
        Me.picExe.Location = New System.Drawing.Point(373, 12)
        Me.picExe.Name = "picExe"
        Me.picExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExe.Size = New System.Drawing.Size(33, 34)
        Me.picExe.TabIndex = 4
        Me.picExe.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(158, 128)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(97, 27)
        Me.cmdOK.TabIndex = 0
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
        Me.cmdCancel.Location = New System.Drawing.Point(261, 128)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(97, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GcmbTaskType
        '
        Me.GcmbTaskType.BoundText = ""
        Me.GcmbTaskType.DatabaseName = Nothing
        Me.GcmbTaskType.Domain = "0"
        Me.GcmbTaskType.EmptyAllowed = False
        Me.GcmbTaskType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbTaskType.FontSize = 10
        Me.GcmbTaskType.GEnabled = True
        Me.GcmbTaskType.Language = Nothing
        Me.GcmbTaskType.Location = New System.Drawing.Point(121, 18)
        Me.GcmbTaskType.Name = "GcmbTaskType"
        Me.GcmbTaskType.Size = New System.Drawing.Size(238, 23)
        Me.GcmbTaskType.TabIndex = 3
        '
        'GcmbStartType
        '
        Me.GcmbStartType.BoundText = ""
        Me.GcmbStartType.DatabaseName = Nothing
        Me.GcmbStartType.Domain = "0"
        Me.GcmbStartType.EmptyAllowed = False
        Me.GcmbStartType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbStartType.FontSize = 10
        Me.GcmbStartType.GEnabled = True
        Me.GcmbStartType.Language = Nothing
        Me.GcmbStartType.Location = New System.Drawing.Point(121, 47)
        Me.GcmbStartType.Name = "GcmbStartType"
        Me.GcmbStartType.Size = New System.Drawing.Size(238, 24)
        Me.GcmbStartType.TabIndex = 6
        '
        'lblStartType
        '
        Me.lblStartType.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartType.Location = New System.Drawing.Point(21, 50)
        Me.lblStartType.Name = "lblStartType"
        Me.lblStartType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartType.Size = New System.Drawing.Size(110, 23)
        Me.lblStartType.TabIndex = 5
        Me.lblStartType.Text = "lblStartType :"
        '
        'lblTaskType
        '
        Me.lblTaskType.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaskType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaskType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTaskType.Location = New System.Drawing.Point(21, 21)
        Me.lblTaskType.Name = "lblTaskType"
        Me.lblTaskType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaskType.Size = New System.Drawing.Size(110, 23)
        Me.lblTaskType.TabIndex = 2
        Me.lblTaskType.Text = "lblTaskType :"
        '
        'frmTaskImp
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(426, 177)
        Me.Controls.Add(Me.fraTaskValue)
        Me.Controls.Add(Me.picExe)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GcmbTaskType)
        Me.Controls.Add(Me.GcmbStartType)
        Me.Controls.Add(Me.lblStartType)
        Me.Controls.Add(Me.lblTaskType)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTaskImp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmTaskImp"
        Me.fraTaskValue.ResumeLayout(False)
        Me.fraTaskValue.PerformLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbTaskType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbStartType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTranslationItem
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmbValTrans As System.Windows.Forms.ComboBox
	Public WithEvents txtVal As System.Windows.Forms.TextBox
	Public WithEvents txtValTrans As System.Windows.Forms.TextBox
	Public WithEvents cmdNext As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents GcmbValTrans As GXCombo.GCombo
	Public WithEvents GNumValTrans As GXNumeric.GNumeric
	Public WithEvents lblDefaultVal As System.Windows.Forms.Label
	Public WithEvents lblValTrans As System.Windows.Forms.Label
	Public WithEvents lblVal As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTranslationItem))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbValTrans = New System.Windows.Forms.ComboBox
        Me.txtVal = New System.Windows.Forms.TextBox
        Me.txtValTrans = New System.Windows.Forms.TextBox
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GcmbValTrans = New GXCombo.GCombo
        Me.GNumValTrans = New GXNumeric.GNumeric
        Me.lblDefaultVal = New System.Windows.Forms.Label
        Me.lblValTrans = New System.Windows.Forms.Label
        Me.lblVal = New System.Windows.Forms.Label
        CType(Me.GcmbValTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumValTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbValTrans
        '
        Me.cmbValTrans.BackColor = System.Drawing.SystemColors.Window
        Me.cmbValTrans.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbValTrans.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbValTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbValTrans.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbValTrans.Location = New System.Drawing.Point(99, 49)
        Me.cmbValTrans.Name = "cmbValTrans"
        Me.cmbValTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbValTrans.Size = New System.Drawing.Size(357, 24)
        Me.cmbValTrans.TabIndex = 4
        Me.cmbValTrans.Visible = False
        '
        'txtVal
        '
        Me.txtVal.AcceptsReturn = True
        Me.txtVal.BackColor = System.Drawing.SystemColors.Window
        Me.txtVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVal.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVal.Location = New System.Drawing.Point(99, 14)
        Me.txtVal.MaxLength = 0
        Me.txtVal.Name = "txtVal"
        Me.txtVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVal.Size = New System.Drawing.Size(357, 22)
        Me.txtVal.TabIndex = 1
        Me.txtVal.Visible = False
        '
        'txtValTrans
        '
        Me.txtValTrans.AcceptsReturn = True
        Me.txtValTrans.BackColor = System.Drawing.SystemColors.Window
        Me.txtValTrans.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtValTrans.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValTrans.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtValTrans.Location = New System.Drawing.Point(99, 49)
        Me.txtValTrans.MaxLength = 0
        Me.txtValTrans.Name = "txtValTrans"
        Me.txtValTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtValTrans.Size = New System.Drawing.Size(357, 22)
        Me.txtValTrans.TabIndex = 5
        Me.txtValTrans.Visible = False
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(256, 111)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(97, 27)
        Me.cmdNext.TabIndex = 9
        Me.cmdNext.Text = "cmdNext"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(153, 111)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(97, 27)
        Me.cmdOK.TabIndex = 8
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
        Me.cmdCancel.Location = New System.Drawing.Point(359, 111)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(97, 27)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GcmbValTrans
        '
        Me.GcmbValTrans.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbValTrans.BoundColumn = Nothing
        Me.GcmbValTrans.BoundText = ""
        Me.GcmbValTrans.DSN = Nothing
        Me.GcmbValTrans.FontSize = CType(10, Short)
        Me.GcmbValTrans.GEnabled = True
        Me.GcmbValTrans.ListField = Nothing
        Me.GcmbValTrans.Location = New System.Drawing.Point(99, 49)
        Me.GcmbValTrans.Mask = Nothing
        Me.GcmbValTrans.MaxLength = CType(5, Short)
        Me.GcmbValTrans.Name = "GcmbValTrans"
        Me.GcmbValTrans.SelectedIndex = -1
        Me.GcmbValTrans.Size = New System.Drawing.Size(357, 25)
        Me.GcmbValTrans.SQL = Nothing
        Me.GcmbValTrans.TabIndex = 6
        Me.GcmbValTrans.Tabul = False
        Me.GcmbValTrans.TextProportion = 0.18
        Me.GcmbValTrans.UpperLower = False
        Me.GcmbValTrans.Visible = False
        Me.GcmbValTrans.VisibleText = True
        '
        'GNumValTrans
        '
        Me.GNumValTrans.BackColor = System.Drawing.SystemColors.Window
        Me.GNumValTrans.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumValTrans.FontSize = CType(10, Short)
        Me.GNumValTrans.GAllowEmpty = False
        Me.GNumValTrans.GEnabled = True
        Me.GNumValTrans.Location = New System.Drawing.Point(99, 49)
        Me.GNumValTrans.Name = "GNumValTrans"
        Me.GNumValTrans.Negative = False
        Me.GNumValTrans.Size = New System.Drawing.Size(339, 23)
        Me.GNumValTrans.TabIndex = 7
        Me.GNumValTrans.ViewFormat = ""
        Me.GNumValTrans.Visible = False
        '
        'lblDefaultVal
        '
        Me.lblDefaultVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultVal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultVal.Location = New System.Drawing.Point(99, 17)
        Me.lblDefaultVal.Name = "lblDefaultVal"
        Me.lblDefaultVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultVal.Size = New System.Drawing.Size(330, 18)
        Me.lblDefaultVal.TabIndex = 2
        Me.lblDefaultVal.Text = "lblDefaultVal"
        '
        'lblValTrans
        '
        Me.lblValTrans.BackColor = System.Drawing.SystemColors.Control
        Me.lblValTrans.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValTrans.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValTrans.Location = New System.Drawing.Point(13, 51)
        Me.lblValTrans.Name = "lblValTrans"
        Me.lblValTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValTrans.Size = New System.Drawing.Size(83, 18)
        Me.lblValTrans.TabIndex = 3
        Me.lblValTrans.Text = "lblValTrans"
        '
        'lblVal
        '
        Me.lblVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVal.Location = New System.Drawing.Point(14, 17)
        Me.lblVal.Name = "lblVal"
        Me.lblVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVal.Size = New System.Drawing.Size(83, 18)
        Me.lblVal.TabIndex = 0
        Me.lblVal.Text = "lblVal"
        '
        'frmTranslationItem
        '
        Me.AcceptButton = Me.cmdNext
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(481, 150)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GNumValTrans)
        Me.Controls.Add(Me.lblDefaultVal)
        Me.Controls.Add(Me.lblValTrans)
        Me.Controls.Add(Me.lblVal)
        Me.Controls.Add(Me.cmbValTrans)
        Me.Controls.Add(Me.txtValTrans)
        Me.Controls.Add(Me.GcmbValTrans)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTranslationItem"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmTranslationItem"
        CType(Me.GcmbValTrans, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumValTrans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class

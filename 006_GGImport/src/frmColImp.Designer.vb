<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmColImp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents chkAsked As System.Windows.Forms.CheckBox
	Public WithEvents txtRefInfo As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtComment As System.Windows.Forms.TextBox
	Public WithEvents cmdSelectRefInfo As System.Windows.Forms.Button
	Public WithEvents chkVisible As System.Windows.Forms.CheckBox
	Public WithEvents GnumLength As GXNumeric.GNumeric
	Public WithEvents GSelTranslation As GXSelector.GSelector
    Public WithEvents mskDefaultValue As GXMask.GMask
    Public WithEvents GSelBuilder As GXSelector.GSelector
    Public WithEvents cmbDefaultValue As System.Windows.Forms.ComboBox
    Public WithEvents lblBuilder As System.Windows.Forms.Label
    Public WithEvents lblTranslation As System.Windows.Forms.Label
    Public WithEvents lblDefaultValue As System.Windows.Forms.Label
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents lblLength As System.Windows.Forms.Label
    Public WithEvents lblRefInfo As System.Windows.Forms.Label
    Public WithEvents chkReported As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColImp))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.chkAsked = New System.Windows.Forms.CheckBox
        Me.txtRefInfo = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.cmdSelectRefInfo = New System.Windows.Forms.Button
        Me.chkVisible = New System.Windows.Forms.CheckBox
        Me.GnumLength = New GXNumeric.GNumeric
        Me.GSelTranslation = New GXSelector.GSelector
        Me.mskDefaultValue = New GXMask.GMask
        Me.GSelBuilder = New GXSelector.GSelector
        Me.cmbDefaultValue = New System.Windows.Forms.ComboBox
        Me.lblBuilder = New System.Windows.Forms.Label
        Me.lblTranslation = New System.Windows.Forms.Label
        Me.lblDefaultValue = New System.Windows.Forms.Label
        Me.lblComment = New System.Windows.Forms.Label
        Me.lblLength = New System.Windows.Forms.Label
        Me.lblRefInfo = New System.Windows.Forms.Label
        Me.chkReported = New System.Windows.Forms.CheckBox
        CType(Me.GnumLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GSelTranslation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskDefaultValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GSelBuilder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkAsked
        '
        Me.chkAsked.BackColor = System.Drawing.SystemColors.Control
        Me.chkAsked.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAsked.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAsked.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAsked.Location = New System.Drawing.Point(336, 147)
        Me.chkAsked.Name = "chkAsked"
        Me.chkAsked.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAsked.Size = New System.Drawing.Size(92, 26)
        Me.chkAsked.TabIndex = 13
        Me.chkAsked.Text = "chkAsked"
        Me.chkAsked.UseVisualStyleBackColor = False
        Me.chkAsked.Visible = False
        '
        'txtRefInfo
        '
        Me.txtRefInfo.AcceptsReturn = True
        Me.txtRefInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRefInfo.BackColor = System.Drawing.SystemColors.Window
        Me.txtRefInfo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRefInfo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRefInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRefInfo.Location = New System.Drawing.Point(146, 13)
        Me.txtRefInfo.MaxLength = 0
        Me.txtRefInfo.Name = "txtRefInfo"
        Me.txtRefInfo.ReadOnly = True
        Me.txtRefInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRefInfo.Size = New System.Drawing.Size(374, 22)
        Me.txtRefInfo.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(419, 220)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
        Me.cmdCancel.TabIndex = 18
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
        Me.cmdOK.Location = New System.Drawing.Point(312, 220)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 27)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtComment
        '
        Me.txtComment.AcceptsReturn = True
        Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComment.Location = New System.Drawing.Point(146, 182)
        Me.txtComment.MaxLength = 255
        Me.txtComment.Name = "txtComment"
        Me.txtComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComment.Size = New System.Drawing.Size(374, 22)
        Me.txtComment.TabIndex = 16
        '
        'cmdSelectRefInfo
        '
        Me.cmdSelectRefInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectRefInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectRefInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectRefInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectRefInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectRefInfo.Location = New System.Drawing.Point(522, 13)
        Me.cmdSelectRefInfo.Name = "cmdSelectRefInfo"
        Me.cmdSelectRefInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectRefInfo.Size = New System.Drawing.Size(34, 22)
        Me.cmdSelectRefInfo.TabIndex = 2
        Me.cmdSelectRefInfo.Text = "..."
        Me.cmdSelectRefInfo.UseVisualStyleBackColor = True
        '
        'chkVisible
        '
        Me.chkVisible.BackColor = System.Drawing.SystemColors.Control
        Me.chkVisible.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVisible.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVisible.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVisible.Location = New System.Drawing.Point(240, 147)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVisible.Size = New System.Drawing.Size(92, 26)
        Me.chkVisible.TabIndex = 14
        Me.chkVisible.Text = "chkVisible"
        Me.chkVisible.UseVisualStyleBackColor = False
        '
        'GnumLength
        '
        Me.GnumLength.BackColor = System.Drawing.SystemColors.Window
        Me.GnumLength.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GnumLength.FontSize = CType(10, Short)
        Me.GnumLength.GAllowEmpty = True
        Me.GnumLength.GEnabled = True
        Me.GnumLength.Location = New System.Drawing.Point(146, 146)
        Me.GnumLength.Name = "GnumLength"
        Me.GnumLength.Negative = False
        Me.GnumLength.Size = New System.Drawing.Size(67, 23)
        Me.GnumLength.TabIndex = 12
        Me.GnumLength.ViewFormat = ""
        '
        'GSelTranslation
        '
        Me.GSelTranslation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelTranslation.BackColor = System.Drawing.SystemColors.Window
        Me.GSelTranslation.ButtonCaption = "..."
        Me.GSelTranslation.ButtonEnabled = True
        Me.GSelTranslation.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelTranslation.ButtonPicture = Nothing
        Me.GSelTranslation.ButtonProportion = 8.0!
        Me.GSelTranslation.ButtonVisible = True
        Me.GSelTranslation.Code = ""
        Me.GSelTranslation.CodeField = Nothing
        Me.GSelTranslation.CodeProportion = 16.0!
        Me.GSelTranslation.CodeUpperLower = False
        Me.GSelTranslation.CodeVisible = True
        Me.GSelTranslation.DSN = Nothing
        Me.GSelTranslation.LabelField = Nothing
        Me.GSelTranslation.Location = New System.Drawing.Point(146, 111)
        Me.GSelTranslation.Mask = Nothing
        Me.GSelTranslation.MaxLength = CType(5, Short)
        Me.GSelTranslation.Name = "GSelTranslation"
        Me.GSelTranslation.Size = New System.Drawing.Size(410, 22)
        Me.GSelTranslation.SQL = Nothing
        Me.GSelTranslation.TabIndex = 10
        Me.GSelTranslation.Tabul = False
        '
        'mskDefaultValue
        '
        Me.mskDefaultValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskDefaultValue.BackColor = System.Drawing.SystemColors.Window
        Me.mskDefaultValue.BorderStyle = CType(1, Short)
        Me.mskDefaultValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskDefaultValue.FontBold = False
        Me.mskDefaultValue.FontSize = CType(10, Short)
        Me.mskDefaultValue.GEnabled = True
        Me.mskDefaultValue.Location = New System.Drawing.Point(146, 46)
        Me.mskDefaultValue.Mask = Nothing
        Me.mskDefaultValue.MaxLength = CType(32, Short)
        Me.mskDefaultValue.Name = "mskDefaultValue"
        Me.mskDefaultValue.PasswordChar = ""
        Me.mskDefaultValue.PromptInclude = False
        Me.mskDefaultValue.Size = New System.Drawing.Size(374, 23)
        Me.mskDefaultValue.TabIndex = 4
        Me.mskDefaultValue.UpperLower = True
        Me.mskDefaultValue.Visible = False
        '
        'GSelBuilder
        '
        Me.GSelBuilder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelBuilder.BackColor = System.Drawing.SystemColors.Window
        Me.GSelBuilder.ButtonCaption = "..."
        Me.GSelBuilder.ButtonEnabled = True
        Me.GSelBuilder.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelBuilder.ButtonPicture = Nothing
        Me.GSelBuilder.ButtonProportion = 8.0!
        Me.GSelBuilder.ButtonVisible = True
        Me.GSelBuilder.Code = ""
        Me.GSelBuilder.CodeField = Nothing
        Me.GSelBuilder.CodeProportion = 16.0!
        Me.GSelBuilder.CodeUpperLower = False
        Me.GSelBuilder.CodeVisible = True
        Me.GSelBuilder.DSN = Nothing
        Me.GSelBuilder.LabelField = Nothing
        Me.GSelBuilder.Location = New System.Drawing.Point(146, 80)
        Me.GSelBuilder.Mask = Nothing
        Me.GSelBuilder.MaxLength = CType(5, Short)
        Me.GSelBuilder.Name = "GSelBuilder"
        Me.GSelBuilder.Size = New System.Drawing.Size(410, 22)
        Me.GSelBuilder.SQL = Nothing
        Me.GSelBuilder.TabIndex = 8
        Me.GSelBuilder.Tabul = False
        '
        'cmbDefaultValue
        '
        Me.cmbDefaultValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDefaultValue.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDefaultValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDefaultValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDefaultValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDefaultValue.Location = New System.Drawing.Point(146, 46)
        Me.cmbDefaultValue.Name = "cmbDefaultValue"
        Me.cmbDefaultValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDefaultValue.Size = New System.Drawing.Size(374, 24)
        Me.cmbDefaultValue.TabIndex = 5
        Me.cmbDefaultValue.Visible = False
        '
        'lblBuilder
        '
        Me.lblBuilder.BackColor = System.Drawing.SystemColors.Control
        Me.lblBuilder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBuilder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuilder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBuilder.Location = New System.Drawing.Point(18, 84)
        Me.lblBuilder.Name = "lblBuilder"
        Me.lblBuilder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBuilder.Size = New System.Drawing.Size(110, 24)
        Me.lblBuilder.TabIndex = 7
        Me.lblBuilder.Text = "lblBuilder "
        '
        'lblTranslation
        '
        Me.lblTranslation.BackColor = System.Drawing.SystemColors.Control
        Me.lblTranslation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTranslation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTranslation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTranslation.Location = New System.Drawing.Point(18, 115)
        Me.lblTranslation.Name = "lblTranslation"
        Me.lblTranslation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTranslation.Size = New System.Drawing.Size(110, 24)
        Me.lblTranslation.TabIndex = 9
        Me.lblTranslation.Text = "lblTranslation"
        '
        'lblDefaultValue
        '
        Me.lblDefaultValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultValue.Location = New System.Drawing.Point(18, 48)
        Me.lblDefaultValue.Name = "lblDefaultValue"
        Me.lblDefaultValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultValue.Size = New System.Drawing.Size(121, 24)
        Me.lblDefaultValue.TabIndex = 3
        Me.lblDefaultValue.Text = "lblDefaultValue"
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(18, 182)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(110, 24)
        Me.lblComment.TabIndex = 15
        Me.lblComment.Text = "lblComment"
        '
        'lblLength
        '
        Me.lblLength.BackColor = System.Drawing.SystemColors.Control
        Me.lblLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLength.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLength.Location = New System.Drawing.Point(18, 149)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLength.Size = New System.Drawing.Size(110, 24)
        Me.lblLength.TabIndex = 11
        Me.lblLength.Text = "lblLength"
        '
        'lblRefInfo
        '
        Me.lblRefInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefInfo.Location = New System.Drawing.Point(18, 15)
        Me.lblRefInfo.Name = "lblRefInfo"
        Me.lblRefInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefInfo.Size = New System.Drawing.Size(116, 21)
        Me.lblRefInfo.TabIndex = 0
        Me.lblRefInfo.Text = "lblRefInfo"
        '
        'chkReported
        '
        Me.chkReported.BackColor = System.Drawing.SystemColors.Control
        Me.chkReported.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReported.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReported.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReported.Location = New System.Drawing.Point(440, 147)
        Me.chkReported.Name = "chkReported"
        Me.chkReported.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReported.Size = New System.Drawing.Size(102, 26)
        Me.chkReported.TabIndex = 13
        Me.chkReported.Text = "chkReported"
        Me.chkReported.UseVisualStyleBackColor = False
        '
        'frmColImp
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(589, 259)
        Me.Controls.Add(Me.chkAsked)
        Me.Controls.Add(Me.txtRefInfo)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdSelectRefInfo)
        Me.Controls.Add(Me.chkVisible)
        Me.Controls.Add(Me.GnumLength)
        Me.Controls.Add(Me.GSelTranslation)
        Me.Controls.Add(Me.GSelBuilder)
        Me.Controls.Add(Me.lblBuilder)
        Me.Controls.Add(Me.lblTranslation)
        Me.Controls.Add(Me.lblDefaultValue)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.lblRefInfo)
        Me.Controls.Add(Me.chkReported)
        Me.Controls.Add(Me.mskDefaultValue)
        Me.Controls.Add(Me.cmbDefaultValue)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColImp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmColImp"
        CType(Me.GnumLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GSelTranslation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskDefaultValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GSelBuilder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class

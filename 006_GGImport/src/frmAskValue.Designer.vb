Option Strict Off
Option Explicit On
Partial Class frmAskValue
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAskValue))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraDate = New System.Windows.Forms.Panel
        Me.cmdChooseDate = New System.Windows.Forms.Button
        Me.mskDate = New GXMask.GMask
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtText = New System.Windows.Forms.TextBox
        Me.GcmbText = New GXCombo.GCombo
        Me.lblErrStatus = New System.Windows.Forms.Label
        Me.lblValue = New System.Windows.Forms.Label
        Me.fraDate.SuspendLayout()
        CType(Me.mskDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraDate
        '
        Me.fraDate.BackColor = System.Drawing.SystemColors.Control
        Me.fraDate.Controls.Add(Me.cmdChooseDate)
        Me.fraDate.Controls.Add(Me.mskDate)
        Me.fraDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDate.Location = New System.Drawing.Point(12, 35)
        Me.fraDate.Name = "fraDate"
        Me.fraDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDate.Size = New System.Drawing.Size(139, 28)
        Me.fraDate.TabIndex = 7
        Me.fraDate.Text = "Frame1"
        '
        'cmdChooseDate
        '
        Me.cmdChooseDate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChooseDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChooseDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChooseDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChooseDate.Image = CType(resources.GetObject("cmdChooseDate.Image"), System.Drawing.Image)
        Me.cmdChooseDate.Location = New System.Drawing.Point(0, 0)
        Me.cmdChooseDate.Name = "cmdChooseDate"
        Me.cmdChooseDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChooseDate.Size = New System.Drawing.Size(26, 26)
        Me.cmdChooseDate.TabIndex = 8
        Me.cmdChooseDate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdChooseDate.UseVisualStyleBackColor = True
        '
        'mskDate
        '
        Me.mskDate.BackColor = System.Drawing.SystemColors.Window
        Me.mskDate.BorderStyle = CShort(1)
        Me.mskDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskDate.FontBold = False
        Me.mskDate.FontSize = 10
        Me.mskDate.GEnabled = True
        Me.mskDate.Location = New System.Drawing.Point(33, 1)
        Me.mskDate.Mask = "##/##/####"
        Me.mskDate.MaxLength = 0
        Me.mskDate.Name = "mskDate"
        Me.mskDate.PasswordChar = Nothing
        Me.mskDate.PromptInclude = True
        Me.mskDate.Size = New System.Drawing.Size(103, 23)
        Me.mskDate.TabIndex = 0
        Me.mskDate.UpperLower = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(239, 89)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(86, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(147, 89)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(86, 27)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtText
        '
        Me.txtText.AcceptsReturn = True
        Me.txtText.BackColor = System.Drawing.SystemColors.Window
        Me.txtText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtText.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText.Location = New System.Drawing.Point(12, 36)
        Me.txtText.MaxLength = 0
        Me.txtText.Name = "txtText"
        Me.txtText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtText.Size = New System.Drawing.Size(313, 24)
        Me.txtText.TabIndex = 1
        Me.txtText.Visible = False
        '
        'GcmbText
        '
        Me.GcmbText.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbText.BoundColumn = Nothing
        Me.GcmbText.BoundText = ""
        Me.GcmbText.DSN = Nothing
        Me.GcmbText.FontSize = 10
        Me.GcmbText.GEnabled = True
        Me.GcmbText.ListField = Nothing
        Me.GcmbText.Location = New System.Drawing.Point(12, 36)
        Me.GcmbText.Mask = Nothing
        Me.GcmbText.MaxLength = 5
        Me.GcmbText.Name = "GcmbText"
        Me.GcmbText.SelectedIndex = -1
        Me.GcmbText.Size = New System.Drawing.Size(313, 25)
        Me.GcmbText.SQL = Nothing
        Me.GcmbText.TabIndex = 2
        Me.GcmbText.Tabul = True
        Me.GcmbText.TextProportion = 0.16
        Me.GcmbText.UpperLower = False
        Me.GcmbText.VisibleText = True
        '
        'lblErrStatus
        '
        Me.lblErrStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblErrStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErrStatus.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrStatus.ForeColor = System.Drawing.Color.Red
        Me.lblErrStatus.Location = New System.Drawing.Point(13, 64)
        Me.lblErrStatus.Name = "lblErrStatus"
        Me.lblErrStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErrStatus.Size = New System.Drawing.Size(160, 18)
        Me.lblErrStatus.TabIndex = 6
        Me.lblErrStatus.Text = "lblErrStatus"
        Me.lblErrStatus.Visible = False
        '
        'lblValue
        '
        Me.lblValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValue.Location = New System.Drawing.Point(12, 14)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValue.Size = New System.Drawing.Size(290, 17)
        Me.lblValue.TabIndex = 3
        Me.lblValue.Text = "lblValue  :"
        '
        'frmAskValue
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(337, 129)
        Me.Controls.Add(Me.fraDate)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.GcmbText)
        Me.Controls.Add(Me.lblErrStatus)
        Me.Controls.Add(Me.lblValue)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Red
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAskValue"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAskValue"
        Me.fraDate.ResumeLayout(False)
        CType(Me.mskDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdChooseDate As System.Windows.Forms.Button
    Public WithEvents mskDate As GXMask.GMask
    Public WithEvents fraDate As System.Windows.Forms.Panel
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtText As System.Windows.Forms.TextBox
    Public WithEvents GcmbText As GXCombo.GCombo
    Public WithEvents lblErrStatus As System.Windows.Forms.Label
    Public WithEvents lblValue As System.Windows.Forms.Label
#End Region
End Class

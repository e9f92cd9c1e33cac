Imports GGImport
Namespace Global.BrabeRo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBuilderItem
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents lblCounterStep As System.Windows.Forms.Label
	Public WithEvents fraCounterStep As System.Windows.Forms.Panel
	Public WithEvents lblCounterFormat As System.Windows.Forms.Label
	Public WithEvents fraCounterFormat As System.Windows.Forms.Panel
	Public WithEvents lblFieldNumber As System.Windows.Forms.Label
	Public WithEvents fraFieldNumber As System.Windows.Forms.Panel
	Public WithEvents txtConstValue As System.Windows.Forms.TextBox
	Public WithEvents lblConstValue As System.Windows.Forms.Label
	Public WithEvents fraConstValue As System.Windows.Forms.Panel
	Public WithEvents lblCounterValue As System.Windows.Forms.Label
	Public WithEvents fraCounterValue As System.Windows.Forms.Panel
	Public WithEvents lblNbPartial As System.Windows.Forms.Label
	Public WithEvents lblLastPartial As System.Windows.Forms.Label
	Public WithEvents lblFirstPartial As System.Windows.Forms.Label
	Public WithEvents fraPartial As System.Windows.Forms.Panel
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents lblBuilderItemType As System.Windows.Forms.Label
	Public WithEvents GcmbBuilderItemType As GXECombo.GECombo
	Public WithEvents GNumFieldNumber As GXNumeric.GNumeric
	Public WithEvents GNumLastPartial As GXNumeric.GNumeric
	Public WithEvents GNumNbPartial As GXNumeric.GNumeric
	Public WithEvents GNumFirstPartial As GXNumeric.GNumeric
	Public WithEvents GNumCounterValue As GXNumeric.GNumeric
	Public WithEvents GNumCounterStep As GXNumeric.GNumeric
	Public WithEvents txtCounterFormat As System.Windows.Forms.TextBox
	Friend WithEvents UpdCounterStep As System.Windows.Forms.VScrollBar
	Friend WithEvents UpdCounterFormat As System.Windows.Forms.VScrollBar
	Public WithEvents lblCashDesk As System.Windows.Forms.Label
	Public WithEvents GcmbCaskDesk As GXCombo.GCombo
	Friend WithEvents fraCashDeskModel As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBuilderItem))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraCounterStep = New System.Windows.Forms.Panel
        Me.UpdCounterStep = New System.Windows.Forms.VScrollBar
        Me.GNumCounterStep = New GXNumeric.GNumeric
        Me.lblCounterStep = New System.Windows.Forms.Label
        Me.fraCounterFormat = New System.Windows.Forms.Panel
        Me.txtCounterFormat = New System.Windows.Forms.TextBox
        Me.lblCounterFormat = New System.Windows.Forms.Label
        Me.UpdCounterFormat = New System.Windows.Forms.VScrollBar
        Me.fraFieldNumber = New System.Windows.Forms.Panel
        Me.GNumFieldNumber = New GXNumeric.GNumeric
        Me.lblFieldNumber = New System.Windows.Forms.Label
        Me.fraConstValue = New System.Windows.Forms.Panel
        Me.txtConstValue = New System.Windows.Forms.TextBox
        Me.lblConstValue = New System.Windows.Forms.Label
        Me.fraCounterValue = New System.Windows.Forms.Panel
        Me.GNumCounterValue = New GXNumeric.GNumeric
        Me.lblCounterValue = New System.Windows.Forms.Label
        Me.fraPartial = New System.Windows.Forms.Panel
        Me.GNumNbPartial = New GXNumeric.GNumeric
        Me.GNumFirstPartial = New GXNumeric.GNumeric
        Me.GNumLastPartial = New GXNumeric.GNumeric
        Me.lblNbPartial = New System.Windows.Forms.Label
        Me.lblLastPartial = New System.Windows.Forms.Label
        Me.lblFirstPartial = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblBuilderItemType = New System.Windows.Forms.Label
        Me.GcmbBuilderItemType = New GXECombo.GECombo
        Me.fraCashDeskModel = New System.Windows.Forms.Panel
        Me.GcmbCaskDesk = New GXCombo.GCombo
        Me.lblCashDesk = New System.Windows.Forms.Label
        Me.fraCounterStep.SuspendLayout()
        CType(Me.GNumCounterStep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCounterFormat.SuspendLayout()
        Me.fraFieldNumber.SuspendLayout()
        CType(Me.GNumFieldNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraConstValue.SuspendLayout()
        Me.fraCounterValue.SuspendLayout()
        CType(Me.GNumCounterValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPartial.SuspendLayout()
        CType(Me.GNumNbPartial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumFirstPartial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumLastPartial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbBuilderItemType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCashDeskModel.SuspendLayout()
        CType(Me.GcmbCaskDesk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraCounterStep
        '
        Me.fraCounterStep.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraCounterStep.Controls.Add(Me.UpdCounterStep)
        Me.fraCounterStep.Controls.Add(Me.GNumCounterStep)
        Me.fraCounterStep.Controls.Add(Me.lblCounterStep)
        Me.fraCounterStep.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCounterStep.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCounterStep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCounterStep.Location = New System.Drawing.Point(15, 197)
        Me.fraCounterStep.Name = "fraCounterStep"
        Me.fraCounterStep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCounterStep.Size = New System.Drawing.Size(393, 28)
        Me.fraCounterStep.TabIndex = 18
        '
        'UpdCounterStep
        '
        Me.UpdCounterStep.Location = New System.Drawing.Point(351, 2)
        Me.UpdCounterStep.Maximum = 999999
        Me.UpdCounterStep.Minimum = -999999
        Me.UpdCounterStep.Name = "UpdCounterStep"
        Me.UpdCounterStep.Size = New System.Drawing.Size(16, 24)
        Me.UpdCounterStep.TabIndex = 20
        '
        'GNumCounterStep
        '
        Me.GNumCounterStep.BackColor = System.Drawing.SystemColors.Window
        Me.GNumCounterStep.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumCounterStep.FontSize = CType(10, Short)
        Me.GNumCounterStep.GAllowEmpty = True
        Me.GNumCounterStep.GEnabled = True
        Me.GNumCounterStep.Location = New System.Drawing.Point(120, 3)
        Me.GNumCounterStep.Name = "GNumCounterStep"
        Me.GNumCounterStep.Negative = True
        Me.GNumCounterStep.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GNumCounterStep.Size = New System.Drawing.Size(230, 23)
        Me.GNumCounterStep.TabIndex = 13
        Me.GNumCounterStep.ViewFormat = ""
        '
        'lblCounterStep
        '
        Me.lblCounterStep.BackColor = System.Drawing.SystemColors.Control
        Me.lblCounterStep.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCounterStep.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounterStep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCounterStep.Location = New System.Drawing.Point(0, 1)
        Me.lblCounterStep.Name = "lblCounterStep"
        Me.lblCounterStep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCounterStep.Size = New System.Drawing.Size(178, 24)
        Me.lblCounterStep.TabIndex = 19
        Me.lblCounterStep.Text = "lblCounterStep :"
        '
        'fraCounterFormat
        '
        Me.fraCounterFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraCounterFormat.Controls.Add(Me.txtCounterFormat)
        Me.fraCounterFormat.Controls.Add(Me.lblCounterFormat)
        Me.fraCounterFormat.Controls.Add(Me.UpdCounterFormat)
        Me.fraCounterFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCounterFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCounterFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCounterFormat.Location = New System.Drawing.Point(15, 230)
        Me.fraCounterFormat.Name = "fraCounterFormat"
        Me.fraCounterFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCounterFormat.Size = New System.Drawing.Size(394, 27)
        Me.fraCounterFormat.TabIndex = 21
        '
        'txtCounterFormat
        '
        Me.txtCounterFormat.AcceptsReturn = True
        Me.txtCounterFormat.BackColor = System.Drawing.SystemColors.Window
        Me.txtCounterFormat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCounterFormat.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCounterFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCounterFormat.Location = New System.Drawing.Point(120, 2)
        Me.txtCounterFormat.MaxLength = 0
        Me.txtCounterFormat.Name = "txtCounterFormat"
        Me.txtCounterFormat.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtCounterFormat.Size = New System.Drawing.Size(230, 22)
        Me.txtCounterFormat.TabIndex = 4
        '
        'lblCounterFormat
        '
        Me.lblCounterFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblCounterFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCounterFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounterFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCounterFormat.Location = New System.Drawing.Point(0, 2)
        Me.lblCounterFormat.Name = "lblCounterFormat"
        Me.lblCounterFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCounterFormat.Size = New System.Drawing.Size(178, 24)
        Me.lblCounterFormat.TabIndex = 22
        Me.lblCounterFormat.Text = "lblCounterFormat :"
        '
        'UpdCounterFormat
        '
        Me.UpdCounterFormat.Location = New System.Drawing.Point(351, 2)
        Me.UpdCounterFormat.Maximum = 999999
        Me.UpdCounterFormat.Minimum = -999999
        Me.UpdCounterFormat.Name = "UpdCounterFormat"
        Me.UpdCounterFormat.Size = New System.Drawing.Size(16, 24)
        Me.UpdCounterFormat.TabIndex = 20
        '
        'fraFieldNumber
        '
        Me.fraFieldNumber.BackColor = System.Drawing.SystemColors.Info
        Me.fraFieldNumber.Controls.Add(Me.GNumFieldNumber)
        Me.fraFieldNumber.Controls.Add(Me.lblFieldNumber)
        Me.fraFieldNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraFieldNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFieldNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFieldNumber.Location = New System.Drawing.Point(15, 87)
        Me.fraFieldNumber.Name = "fraFieldNumber"
        Me.fraFieldNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFieldNumber.Size = New System.Drawing.Size(393, 26)
        Me.fraFieldNumber.TabIndex = 5
        Me.fraFieldNumber.Text = "Frame1"
        Me.fraFieldNumber.Visible = False
        '
        'GNumFieldNumber
        '
        Me.GNumFieldNumber.BackColor = System.Drawing.SystemColors.Window
        Me.GNumFieldNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumFieldNumber.FontSize = CType(10, Short)
        Me.GNumFieldNumber.GAllowEmpty = True
        Me.GNumFieldNumber.GEnabled = True
        Me.GNumFieldNumber.Location = New System.Drawing.Point(120, 2)
        Me.GNumFieldNumber.Name = "GNumFieldNumber"
        Me.GNumFieldNumber.Negative = False
        Me.GNumFieldNumber.Size = New System.Drawing.Size(247, 23)
        Me.GNumFieldNumber.TabIndex = 13
        Me.GNumFieldNumber.ViewFormat = ""
        '
        'lblFieldNumber
        '
        Me.lblFieldNumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblFieldNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFieldNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFieldNumber.Location = New System.Drawing.Point(-1, 1)
        Me.lblFieldNumber.Name = "lblFieldNumber"
        Me.lblFieldNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFieldNumber.Size = New System.Drawing.Size(176, 24)
        Me.lblFieldNumber.TabIndex = 6
        Me.lblFieldNumber.Text = "lblFieldNumber :"
        '
        'fraConstValue
        '
        Me.fraConstValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraConstValue.Controls.Add(Me.txtConstValue)
        Me.fraConstValue.Controls.Add(Me.lblConstValue)
        Me.fraConstValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraConstValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraConstValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraConstValue.Location = New System.Drawing.Point(15, 46)
        Me.fraConstValue.Name = "fraConstValue"
        Me.fraConstValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraConstValue.Size = New System.Drawing.Size(394, 26)
        Me.fraConstValue.TabIndex = 2
        Me.fraConstValue.Text = "Frame1"
        Me.fraConstValue.Visible = False
        '
        'txtConstValue
        '
        Me.txtConstValue.AcceptsReturn = True
        Me.txtConstValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtConstValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtConstValue.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConstValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtConstValue.Location = New System.Drawing.Point(120, 0)
        Me.txtConstValue.MaxLength = 0
        Me.txtConstValue.Name = "txtConstValue"
        Me.txtConstValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtConstValue.Size = New System.Drawing.Size(247, 22)
        Me.txtConstValue.TabIndex = 4
        '
        'lblConstValue
        '
        Me.lblConstValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblConstValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConstValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConstValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConstValue.Location = New System.Drawing.Point(1, 1)
        Me.lblConstValue.Name = "lblConstValue"
        Me.lblConstValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConstValue.Size = New System.Drawing.Size(176, 24)
        Me.lblConstValue.TabIndex = 3
        Me.lblConstValue.Text = "lblConstValue :"
        '
        'fraCounterValue
        '
        Me.fraCounterValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraCounterValue.Controls.Add(Me.GNumCounterValue)
        Me.fraCounterValue.Controls.Add(Me.lblCounterValue)
        Me.fraCounterValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCounterValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCounterValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCounterValue.Location = New System.Drawing.Point(15, 166)
        Me.fraCounterValue.Name = "fraCounterValue"
        Me.fraCounterValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCounterValue.Size = New System.Drawing.Size(396, 26)
        Me.fraCounterValue.TabIndex = 15
        Me.fraCounterValue.Text = "Frame1"
        Me.fraCounterValue.Visible = False
        '
        'GNumCounterValue
        '
        Me.GNumCounterValue.BackColor = System.Drawing.SystemColors.Window
        Me.GNumCounterValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumCounterValue.FontSize = CType(10, Short)
        Me.GNumCounterValue.GAllowEmpty = False
        Me.GNumCounterValue.GEnabled = True
        Me.GNumCounterValue.Location = New System.Drawing.Point(120, 0)
        Me.GNumCounterValue.Name = "GNumCounterValue"
        Me.GNumCounterValue.Negative = False
        Me.GNumCounterValue.Size = New System.Drawing.Size(247, 23)
        Me.GNumCounterValue.TabIndex = 13
        Me.GNumCounterValue.ViewFormat = ""
        '
        'lblCounterValue
        '
        Me.lblCounterValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCounterValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCounterValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounterValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCounterValue.Location = New System.Drawing.Point(0, 1)
        Me.lblCounterValue.Name = "lblCounterValue"
        Me.lblCounterValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCounterValue.Size = New System.Drawing.Size(176, 24)
        Me.lblCounterValue.TabIndex = 16
        Me.lblCounterValue.Text = "lblCounterValue :"
        '
        'fraPartial
        '
        Me.fraPartial.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraPartial.Controls.Add(Me.GNumNbPartial)
        Me.fraPartial.Controls.Add(Me.GNumFirstPartial)
        Me.fraPartial.Controls.Add(Me.GNumLastPartial)
        Me.fraPartial.Controls.Add(Me.lblNbPartial)
        Me.fraPartial.Controls.Add(Me.lblLastPartial)
        Me.fraPartial.Controls.Add(Me.lblFirstPartial)
        Me.fraPartial.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPartial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPartial.Location = New System.Drawing.Point(15, 120)
        Me.fraPartial.Name = "fraPartial"
        Me.fraPartial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPartial.Size = New System.Drawing.Size(394, 26)
        Me.fraPartial.TabIndex = 8
        Me.fraPartial.Text = "Frame1"
        Me.fraPartial.Visible = False
        '
        'GNumNbPartial
        '
        Me.GNumNbPartial.BackColor = System.Drawing.SystemColors.Window
        Me.GNumNbPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumNbPartial.FontSize = CType(10, Short)
        Me.GNumNbPartial.GAllowEmpty = True
        Me.GNumNbPartial.GEnabled = True
        Me.GNumNbPartial.Location = New System.Drawing.Point(327, 2)
        Me.GNumNbPartial.Name = "GNumNbPartial"
        Me.GNumNbPartial.Negative = False
        Me.GNumNbPartial.Size = New System.Drawing.Size(40, 23)
        Me.GNumNbPartial.TabIndex = 29
        Me.GNumNbPartial.ViewFormat = ""
        '
        'GNumFirstPartial
        '
        Me.GNumFirstPartial.BackColor = System.Drawing.SystemColors.Window
        Me.GNumFirstPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumFirstPartial.FontSize = CType(10, Short)
        Me.GNumFirstPartial.GAllowEmpty = True
        Me.GNumFirstPartial.GEnabled = True
        Me.GNumFirstPartial.Location = New System.Drawing.Point(120, 2)
        Me.GNumFirstPartial.Name = "GNumFirstPartial"
        Me.GNumFirstPartial.Negative = False
        Me.GNumFirstPartial.Size = New System.Drawing.Size(40, 23)
        Me.GNumFirstPartial.TabIndex = 29
        Me.GNumFirstPartial.ViewFormat = ""
        '
        'GNumLastPartial
        '
        Me.GNumLastPartial.BackColor = System.Drawing.SystemColors.Window
        Me.GNumLastPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumLastPartial.FontSize = CType(10, Short)
        Me.GNumLastPartial.GAllowEmpty = True
        Me.GNumLastPartial.GEnabled = True
        Me.GNumLastPartial.Location = New System.Drawing.Point(211, 2)
        Me.GNumLastPartial.Name = "GNumLastPartial"
        Me.GNumLastPartial.Negative = False
        Me.GNumLastPartial.Size = New System.Drawing.Size(40, 23)
        Me.GNumLastPartial.TabIndex = 29
        Me.GNumLastPartial.ViewFormat = ""
        '
        'lblNbPartial
        '
        Me.lblNbPartial.AutoSize = True
        Me.lblNbPartial.BackColor = System.Drawing.SystemColors.Control
        Me.lblNbPartial.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNbPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNbPartial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNbPartial.Location = New System.Drawing.Point(249, 5)
        Me.lblNbPartial.Name = "lblNbPartial"
        Me.lblNbPartial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNbPartial.Size = New System.Drawing.Size(81, 16)
        Me.lblNbPartial.TabIndex = 13
        Me.lblNbPartial.Text = "lblNbPartial :"
        Me.lblNbPartial.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLastPartial
        '
        Me.lblLastPartial.AutoSize = True
        Me.lblLastPartial.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastPartial.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastPartial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastPartial.Location = New System.Drawing.Point(125, 4)
        Me.lblLastPartial.Name = "lblLastPartial"
        Me.lblLastPartial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastPartial.Size = New System.Drawing.Size(89, 16)
        Me.lblLastPartial.TabIndex = 11
        Me.lblLastPartial.Text = "lblLastPartial :"
        Me.lblLastPartial.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFirstPartial
        '
        Me.lblFirstPartial.BackColor = System.Drawing.SystemColors.Control
        Me.lblFirstPartial.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFirstPartial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirstPartial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFirstPartial.Location = New System.Drawing.Point(0, 5)
        Me.lblFirstPartial.Name = "lblFirstPartial"
        Me.lblFirstPartial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFirstPartial.Size = New System.Drawing.Size(133, 24)
        Me.lblFirstPartial.TabIndex = 9
        Me.lblFirstPartial.Text = "lblFirstPartial :"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(286, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(97, 27)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(183, 304)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(97, 27)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblBuilderItemType
        '
        Me.lblBuilderItemType.BackColor = System.Drawing.SystemColors.Control
        Me.lblBuilderItemType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBuilderItemType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuilderItemType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBuilderItemType.Location = New System.Drawing.Point(16, 18)
        Me.lblBuilderItemType.Name = "lblBuilderItemType"
        Me.lblBuilderItemType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBuilderItemType.Size = New System.Drawing.Size(158, 23)
        Me.lblBuilderItemType.TabIndex = 0
        Me.lblBuilderItemType.Text = "lblBuilderItemType :"
        '
        'GcmbBuilderItemType
        '
        Me.GcmbBuilderItemType.BoundText = ""
        Me.GcmbBuilderItemType.DatabaseName = Nothing
        Me.GcmbBuilderItemType.Domain = "0"
        Me.GcmbBuilderItemType.EmptyAllowed = False
        Me.GcmbBuilderItemType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbBuilderItemType.FontSize = 10
        Me.GcmbBuilderItemType.GEnabled = True
        Me.GcmbBuilderItemType.Language = Nothing
        Me.GcmbBuilderItemType.Location = New System.Drawing.Point(136, 13)
        Me.GcmbBuilderItemType.Name = "GcmbBuilderItemType"
        Me.GcmbBuilderItemType.Size = New System.Drawing.Size(247, 24)
        Me.GcmbBuilderItemType.TabIndex = 27
        '
        'fraCashDeskModel
        '
        Me.fraCashDeskModel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraCashDeskModel.Controls.Add(Me.GcmbCaskDesk)
        Me.fraCashDeskModel.Controls.Add(Me.lblCashDesk)
        Me.fraCashDeskModel.Location = New System.Drawing.Point(15, 263)
        Me.fraCashDeskModel.Name = "fraCashDeskModel"
        Me.fraCashDeskModel.Size = New System.Drawing.Size(394, 25)
        Me.fraCashDeskModel.TabIndex = 28
        '
        'GcmbCaskDesk
        '
        Me.GcmbCaskDesk.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbCaskDesk.BoundColumn = Nothing
        Me.GcmbCaskDesk.BoundText = ""
        Me.GcmbCaskDesk.DSN = Nothing
        Me.GcmbCaskDesk.FontSize = CType(10, Short)
        Me.GcmbCaskDesk.GEnabled = True
        Me.GcmbCaskDesk.ListField = Nothing
        Me.GcmbCaskDesk.Location = New System.Drawing.Point(120, 0)
        Me.GcmbCaskDesk.Mask = Nothing
        Me.GcmbCaskDesk.MaxLength = CType(0, Short)
        Me.GcmbCaskDesk.Name = "GcmbCaskDesk"
        Me.GcmbCaskDesk.SelectedIndex = -1
        Me.GcmbCaskDesk.Size = New System.Drawing.Size(250, 26)
        Me.GcmbCaskDesk.SQL = Nothing
        Me.GcmbCaskDesk.TabIndex = 30
        Me.GcmbCaskDesk.Tabul = True
        Me.GcmbCaskDesk.TextProportion = 0.2R
        Me.GcmbCaskDesk.UpperLower = False
        Me.GcmbCaskDesk.VisibleText = True
        '
        'lblCashDesk
        '
        Me.lblCashDesk.BackColor = System.Drawing.SystemColors.Control
        Me.lblCashDesk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCashDesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCashDesk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCashDesk.Location = New System.Drawing.Point(0, 1)
        Me.lblCashDesk.Name = "lblCashDesk"
        Me.lblCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCashDesk.Size = New System.Drawing.Size(120, 24)
        Me.lblCashDesk.TabIndex = 22
        Me.lblCashDesk.Text = "lblCashDesk :"
        '
        'frmBuilderItem
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(411, 346)
        Me.Controls.Add(Me.fraCashDeskModel)
        Me.Controls.Add(Me.GcmbBuilderItemType)
        Me.Controls.Add(Me.fraCounterStep)
        Me.Controls.Add(Me.fraCounterFormat)
        Me.Controls.Add(Me.fraFieldNumber)
        Me.Controls.Add(Me.fraConstValue)
        Me.Controls.Add(Me.fraCounterValue)
        Me.Controls.Add(Me.fraPartial)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblBuilderItemType)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBuilderItem"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBuilderItem"
        Me.fraCounterStep.ResumeLayout(False)
        CType(Me.GNumCounterStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCounterFormat.ResumeLayout(False)
        Me.fraCounterFormat.PerformLayout()
        Me.fraFieldNumber.ResumeLayout(False)
        CType(Me.GNumFieldNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraConstValue.ResumeLayout(False)
        Me.fraConstValue.PerformLayout()
        Me.fraCounterValue.ResumeLayout(False)
        CType(Me.GNumCounterValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPartial.ResumeLayout(False)
        Me.fraPartial.PerformLayout()
        CType(Me.GNumNbPartial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumFirstPartial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumLastPartial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbBuilderItemType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCashDeskModel.ResumeLayout(False)
        CType(Me.GcmbCaskDesk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace

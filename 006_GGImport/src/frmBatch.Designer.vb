Partial Class frmBatch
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
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents picExe As System.Windows.Forms.PictureBox
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents fraIdentification As System.Windows.Forms.GroupBox
    Public WithEvents lblMove As System.Windows.Forms.Label
    Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdDown As System.Windows.Forms.Button
    Public WithEvents cmdUp As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents _SSTab_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents chkSimulation As System.Windows.Forms.CheckBox
    Public WithEvents txtComment As System.Windows.Forms.TextBox
    Public WithEvents chkAllowAutomatic As System.Windows.Forms.CheckBox
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents _SSTab_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents lblArchivePath As System.Windows.Forms.Label
    Public WithEvents lblHistory As System.Windows.Forms.Label
    Public WithEvents lblArchiveContent As System.Windows.Forms.Label
    Public WithEvents cmdExploreArchive As System.Windows.Forms.Button
    Public WithEvents txtArchivePath As System.Windows.Forms.TextBox
    Public WithEvents cmdClear As System.Windows.Forms.Button
    Public WithEvents _SSTab_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents SSTab As System.Windows.Forms.TabControl
    Public WithEvents lstSorted As System.Windows.Forms.ListBox
    Friend WithEvents TreeContent As System.Windows.Forms.CheckedListBox
    Friend WithEvents TreeHisto As System.Windows.Forms.TreeView
    Friend WithEvents cmbCulture As System.Windows.Forms.ComboBox
    Public WithEvents lblCulture As System.Windows.Forms.Label
    Friend WithEvents cmbAtomicity As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents lblAtomicity As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatch))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraIdentification = New System.Windows.Forms.GroupBox()
        Me.picExe = New System.Windows.Forms.PictureBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.SSTab = New System.Windows.Forms.TabControl()
        Me._SSTab_TabPage0 = New System.Windows.Forms.TabPage()
        Me.lblMove = New System.Windows.Forms.Label()
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me._SSTab_TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmbAtomicity = New System.Windows.Forms.ComboBox()
        Me.chkSimulation = New System.Windows.Forms.CheckBox()
        Me.lblAtomicity = New System.Windows.Forms.Label()
        Me.cmbCulture = New System.Windows.Forms.ComboBox()
        Me.lblCulture = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.chkAllowAutomatic = New System.Windows.Forms.CheckBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me._SSTab_TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblArchiveContent = New System.Windows.Forms.Label()
        Me.TreeHisto = New System.Windows.Forms.TreeView()
        Me.lblHistory = New System.Windows.Forms.Label()
        Me.TreeContent = New System.Windows.Forms.CheckedListBox()
        Me.lblArchivePath = New System.Windows.Forms.Label()
        Me.cmdExploreArchive = New System.Windows.Forms.Button()
        Me.txtArchivePath = New System.Windows.Forms.TextBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.lstSorted = New System.Windows.Forms.ListBox()
        Me.fraIdentification.SuspendLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab.SuspendLayout()
        Me._SSTab_TabPage0.SuspendLayout()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab_TabPage1.SuspendLayout()
        Me._SSTab_TabPage2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(379, 368)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(92, 27)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(477, 368)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(94, 27)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraIdentification
        '
        Me.fraIdentification.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraIdentification.BackColor = System.Drawing.SystemColors.Control
        Me.fraIdentification.Controls.Add(Me.picExe)
        Me.fraIdentification.Controls.Add(Me.txtLabel)
        Me.fraIdentification.Controls.Add(Me.mskCode)
        Me.fraIdentification.Controls.Add(Me.lblCode)
        Me.fraIdentification.Controls.Add(Me.lblCodeValue)
        Me.fraIdentification.Controls.Add(Me.lblLabel)
        Me.fraIdentification.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIdentification.Location = New System.Drawing.Point(9, 2)
        Me.fraIdentification.Name = "fraIdentification"
        Me.fraIdentification.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraIdentification.Size = New System.Drawing.Size(581, 58)
        Me.fraIdentification.TabIndex = 0
        Me.fraIdentification.TabStop = False
        Me.fraIdentification.Text = "fraIdentification"
        Me.fraIdentification.UseCompatibleTextRendering = True
        '
        'picExe
        '
        Me.picExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picExe.BackColor = System.Drawing.SystemColors.Control
        Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExe.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picExe.Image = CType(resources.GetObject("picExe.Image"), System.Drawing.Image)
        Me.picExe.Location = New System.Drawing.Point(529, 17)
        Me.picExe.Name = "picExe"
        Me.picExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExe.Size = New System.Drawing.Size(33, 34)
        Me.picExe.TabIndex = 6
        Me.picExe.TabStop = False
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(260, 22)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(248, 22)
        Me.txtLabel.TabIndex = 5
        '
        'mskCode
        '
        Me.mskCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskCode.BorderStyle = CType(1, Short)
        Me.mskCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.FontBold = False
        Me.mskCode.FontSize = CType(10, Short)
        Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskCode.GEnabled = True
        Me.mskCode.Location = New System.Drawing.Point(75, 22)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = ""
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(69, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblCode
        '
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(17, 25)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(53, 23)
        Me.lblCode.TabIndex = 4
        Me.lblCode.Text = "lblCode"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(75, 26)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(90, 16)
        Me.lblCodeValue.TabIndex = 2
        Me.lblCodeValue.Text = "lblCodeValue"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(190, 25)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(51, 16)
        Me.lblLabel.TabIndex = 3
        Me.lblLabel.Text = "lblLabel"
        '
        'SSTab
        '
        Me.SSTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab.Controls.Add(Me._SSTab_TabPage0)
        Me.SSTab.Controls.Add(Me._SSTab_TabPage1)
        Me.SSTab.Controls.Add(Me._SSTab_TabPage2)
        Me.SSTab.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab.Location = New System.Drawing.Point(9, 70)
        Me.SSTab.Name = "SSTab"
        Me.SSTab.SelectedIndex = 0
        Me.SSTab.Size = New System.Drawing.Size(583, 287)
        Me.SSTab.TabIndex = 8
        '
        '_SSTab_TabPage0
        '
        Me._SSTab_TabPage0.Controls.Add(Me.lblMove)
        Me._SSTab_TabPage0.Controls.Add(Me.List)
        Me._SSTab_TabPage0.Controls.Add(Me.cmdDown)
        Me._SSTab_TabPage0.Controls.Add(Me.cmdUp)
        Me._SSTab_TabPage0.Controls.Add(Me.cmdDelete)
        Me._SSTab_TabPage0.Controls.Add(Me.cmdAdd)
        Me._SSTab_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab_TabPage0.Name = "_SSTab_TabPage0"
        Me._SSTab_TabPage0.Size = New System.Drawing.Size(575, 261)
        Me._SSTab_TabPage0.TabIndex = 0
        Me._SSTab_TabPage0.Text = "Exports"
        '
        'lblMove
        '
        Me.lblMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMove.BackColor = System.Drawing.SystemColors.Control
        Me.lblMove.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMove.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMove.Location = New System.Drawing.Point(466, 70)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMove.Size = New System.Drawing.Size(90, 23)
        Me.lblMove.TabIndex = 15
        Me.lblMove.Text = "lblMove"
        Me.lblMove.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.AllowFilter = False
        Me.List.AllowRowSelect = False
        Me.List.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.List.AllowSort = False
        Me.List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.FetchRowStyles = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(22, 28)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RecordSelectors = False
        Me.List.RowHeight = 18
        Me.List.Size = New System.Drawing.Size(417, 199)
        Me.List.TabIndex = 14
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'cmdDown
        '
        Me.cmdDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDown.Enabled = False
        Me.cmdDown.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
        Me.cmdDown.Location = New System.Drawing.Point(496, 99)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDown.Size = New System.Drawing.Size(32, 28)
        Me.cmdDown.TabIndex = 10
        Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'cmdUp
        '
        Me.cmdUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUp.Enabled = False
        Me.cmdUp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        Me.cmdUp.Location = New System.Drawing.Point(495, 29)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUp.Size = New System.Drawing.Size(32, 28)
        Me.cmdUp.TabIndex = 11
        Me.cmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(464, 187)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(94, 27)
        Me.cmdDelete.TabIndex = 12
        Me.cmdDelete.Text = "cmdDelete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(464, 146)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(94, 27)
        Me.cmdAdd.TabIndex = 13
        Me.cmdAdd.Text = "cmdAdd"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        '_SSTab_TabPage1
        '
        Me._SSTab_TabPage1.Controls.Add(Me.cmbAtomicity)
        Me._SSTab_TabPage1.Controls.Add(Me.chkSimulation)
        Me._SSTab_TabPage1.Controls.Add(Me.lblAtomicity)
        Me._SSTab_TabPage1.Controls.Add(Me.cmbCulture)
        Me._SSTab_TabPage1.Controls.Add(Me.lblCulture)
        Me._SSTab_TabPage1.Controls.Add(Me.txtComment)
        Me._SSTab_TabPage1.Controls.Add(Me.chkAllowAutomatic)
        Me._SSTab_TabPage1.Controls.Add(Me.lblComment)
        Me._SSTab_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab_TabPage1.Name = "_SSTab_TabPage1"
        Me._SSTab_TabPage1.Size = New System.Drawing.Size(575, 261)
        Me._SSTab_TabPage1.TabIndex = 1
        Me._SSTab_TabPage1.Text = "Parameters"
        '
        'cmbAtomicity
        '
        Me.cmbAtomicity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAtomicity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAtomicity.FormattingEnabled = True
        Me.cmbAtomicity.Location = New System.Drawing.Point(256, 28)
        Me.cmbAtomicity.Name = "cmbAtomicity"
        Me.cmbAtomicity.Size = New System.Drawing.Size(248, 24)
        Me.cmbAtomicity.TabIndex = 1
        '
        'chkSimulation
        '
        Me.chkSimulation.BackColor = System.Drawing.SystemColors.Control
        Me.chkSimulation.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSimulation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSimulation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSimulation.Location = New System.Drawing.Point(16, 140)
        Me.chkSimulation.Name = "chkSimulation"
        Me.chkSimulation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSimulation.Size = New System.Drawing.Size(168, 22)
        Me.chkSimulation.TabIndex = 4
        Me.chkSimulation.Text = "chkSimulation"
        Me.chkSimulation.UseVisualStyleBackColor = False
        '
        'lblAtomicity
        '
        Me.lblAtomicity.AutoSize = True
        Me.lblAtomicity.BackColor = System.Drawing.SystemColors.Control
        Me.lblAtomicity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAtomicity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAtomicity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAtomicity.Location = New System.Drawing.Point(13, 31)
        Me.lblAtomicity.Name = "lblAtomicity"
        Me.lblAtomicity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAtomicity.Size = New System.Drawing.Size(73, 16)
        Me.lblAtomicity.TabIndex = 0
        Me.lblAtomicity.Text = "lblAtomicity"
        '
        'cmbCulture
        '
        Me.cmbCulture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCulture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCulture.FormattingEnabled = True
        Me.cmbCulture.Location = New System.Drawing.Point(256, 62)
        Me.cmbCulture.Name = "cmbCulture"
        Me.cmbCulture.Size = New System.Drawing.Size(248, 24)
        Me.cmbCulture.TabIndex = 3
        '
        'lblCulture
        '
        Me.lblCulture.AutoSize = True
        Me.lblCulture.BackColor = System.Drawing.SystemColors.Control
        Me.lblCulture.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCulture.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCulture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCulture.Location = New System.Drawing.Point(13, 65)
        Me.lblCulture.Name = "lblCulture"
        Me.lblCulture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCulture.Size = New System.Drawing.Size(62, 16)
        Me.lblCulture.TabIndex = 2
        Me.lblCulture.Text = "lblCulture"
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
        Me.txtComment.Location = New System.Drawing.Point(256, 95)
        Me.txtComment.MaxLength = 255
        Me.txtComment.Name = "txtComment"
        Me.txtComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComment.Size = New System.Drawing.Size(248, 22)
        Me.txtComment.TabIndex = 7
        '
        'chkAllowAutomatic
        '
        Me.chkAllowAutomatic.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllowAutomatic.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowAutomatic.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowAutomatic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowAutomatic.Location = New System.Drawing.Point(16, 168)
        Me.chkAllowAutomatic.Name = "chkAllowAutomatic"
        Me.chkAllowAutomatic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllowAutomatic.Size = New System.Drawing.Size(294, 22)
        Me.chkAllowAutomatic.TabIndex = 5
        Me.chkAllowAutomatic.Text = "chkAllowAutomatic"
        Me.chkAllowAutomatic.UseVisualStyleBackColor = False
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(13, 97)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(110, 24)
        Me.lblComment.TabIndex = 6
        Me.lblComment.Text = "lblComment"
        '
        '_SSTab_TabPage2
        '
        Me._SSTab_TabPage2.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab_TabPage2.Controls.Add(Me.lblArchivePath)
        Me._SSTab_TabPage2.Controls.Add(Me.cmdExploreArchive)
        Me._SSTab_TabPage2.Controls.Add(Me.txtArchivePath)
        Me._SSTab_TabPage2.Controls.Add(Me.cmdClear)
        Me._SSTab_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab_TabPage2.Name = "_SSTab_TabPage2"
        Me._SSTab_TabPage2.Size = New System.Drawing.Size(575, 261)
        Me._SSTab_TabPage2.TabIndex = 2
        Me._SSTab_TabPage2.Text = "Archive"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblArchiveContent, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TreeHisto, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblHistory, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TreeContent, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(119, 46)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(385, 174)
        Me.TableLayoutPanel1.TabIndex = 28
        '
        'lblArchiveContent
        '
        Me.lblArchiveContent.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblArchiveContent.AutoSize = True
        Me.lblArchiveContent.BackColor = System.Drawing.SystemColors.Control
        Me.lblArchiveContent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArchiveContent.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArchiveContent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArchiveContent.Location = New System.Drawing.Point(3, 2)
        Me.lblArchiveContent.Name = "lblArchiveContent"
        Me.lblArchiveContent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArchiveContent.Size = New System.Drawing.Size(107, 16)
        Me.lblArchiveContent.TabIndex = 21
        Me.lblArchiveContent.Text = "lblArchiveContent"
        '
        'TreeHisto
        '
        Me.TreeHisto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeHisto.Location = New System.Drawing.Point(195, 23)
        Me.TreeHisto.Name = "TreeHisto"
        Me.TreeHisto.Size = New System.Drawing.Size(187, 148)
        Me.TreeHisto.TabIndex = 27
        '
        'lblHistory
        '
        Me.lblHistory.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblHistory.AutoSize = True
        Me.lblHistory.BackColor = System.Drawing.SystemColors.Control
        Me.lblHistory.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHistory.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHistory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHistory.Location = New System.Drawing.Point(195, 2)
        Me.lblHistory.Name = "lblHistory"
        Me.lblHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHistory.Size = New System.Drawing.Size(60, 16)
        Me.lblHistory.TabIndex = 23
        Me.lblHistory.Text = "lblHistory"
        '
        'TreeContent
        '
        Me.TreeContent.CheckOnClick = True
        Me.TreeContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeContent.IntegralHeight = False
        Me.TreeContent.Location = New System.Drawing.Point(3, 23)
        Me.TreeContent.Name = "TreeContent"
        Me.TreeContent.Size = New System.Drawing.Size(186, 148)
        Me.TreeContent.TabIndex = 26
        '
        'lblArchivePath
        '
        Me.lblArchivePath.AutoSize = True
        Me.lblArchivePath.BackColor = System.Drawing.SystemColors.Control
        Me.lblArchivePath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArchivePath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArchivePath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArchivePath.Location = New System.Drawing.Point(16, 19)
        Me.lblArchivePath.Name = "lblArchivePath"
        Me.lblArchivePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArchivePath.Size = New System.Drawing.Size(97, 16)
        Me.lblArchivePath.TabIndex = 16
        Me.lblArchivePath.Text = "lblArchivePath :"
        '
        'cmdExploreArchive
        '
        Me.cmdExploreArchive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExploreArchive.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExploreArchive.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExploreArchive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExploreArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExploreArchive.Location = New System.Drawing.Point(524, 15)
        Me.cmdExploreArchive.Name = "cmdExploreArchive"
        Me.cmdExploreArchive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExploreArchive.Size = New System.Drawing.Size(34, 24)
        Me.cmdExploreArchive.TabIndex = 20
        Me.cmdExploreArchive.Text = "..."
        Me.cmdExploreArchive.UseVisualStyleBackColor = True
        '
        'txtArchivePath
        '
        Me.txtArchivePath.AcceptsReturn = True
        Me.txtArchivePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtArchivePath.BackColor = System.Drawing.Color.White
        Me.txtArchivePath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtArchivePath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtArchivePath.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.txtArchivePath.Location = New System.Drawing.Point(119, 15)
        Me.txtArchivePath.MaxLength = 64
        Me.txtArchivePath.Multiline = True
        Me.txtArchivePath.Name = "txtArchivePath"
        Me.txtArchivePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtArchivePath.Size = New System.Drawing.Size(385, 25)
        Me.txtArchivePath.TabIndex = 18
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(404, 226)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(100, 27)
        Me.cmdClear.TabIndex = 25
        Me.cmdClear.Text = "cmdClear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'lstSorted
        '
        Me.lstSorted.BackColor = System.Drawing.SystemColors.Window
        Me.lstSorted.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSorted.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSorted.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSorted.ItemHeight = 16
        Me.lstSorted.Location = New System.Drawing.Point(2, 169)
        Me.lstSorted.Name = "lstSorted"
        Me.lstSorted.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSorted.Size = New System.Drawing.Size(188, 20)
        Me.lstSorted.Sorted = True
        Me.lstSorted.TabIndex = 26
        Me.lstSorted.Visible = False
        '
        'frmBatch
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(598, 408)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraIdentification)
        Me.Controls.Add(Me.SSTab)
        Me.Controls.Add(Me.lstSorted)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatch"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBatch"
        Me.fraIdentification.ResumeLayout(False)
        Me.fraIdentification.PerformLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab.ResumeLayout(False)
        Me._SSTab_TabPage0.ResumeLayout(False)
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab_TabPage1.ResumeLayout(False)
        Me._SSTab_TabPage1.PerformLayout()
        Me._SSTab_TabPage2.ResumeLayout(False)
        Me._SSTab_TabPage2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

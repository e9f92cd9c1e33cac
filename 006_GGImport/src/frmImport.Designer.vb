Partial Friend Class frmImport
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.lblDataOperation = New System.Windows.Forms.Label()
        Me.lblFilePath = New System.Windows.Forms.Label()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.lblFilePathType = New System.Windows.Forms.Label()
        Me.GcmbFilePathType = New GXECombo.GECombo()
        Me.GcmbDataOperation = New GXECombo.GECombo()
        Me.GSelLine = New GXSelector.GSelector()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.GSelPathBuilder = New GXSelector.GSelector()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblEndSectionTag = New System.Windows.Forms.Label()
        Me.optSectionNum = New System.Windows.Forms.RadioButton()
        Me.GNumFirstLineNumber = New GXNumeric.GNumeric()
        Me.txtEndSectionTag = New System.Windows.Forms.TextBox()
        Me.txtStartSectionTag = New System.Windows.Forms.TextBox()
        Me.optSectionTag = New System.Windows.Forms.RadioButton()
        Me.GNumLastLineNumber = New GXNumeric.GNumeric()
        Me.lblLastLineNumber = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblMove = New System.Windows.Forms.Label()
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.fraIdentification = New System.Windows.Forms.GroupBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.picExe = New System.Windows.Forms.PictureBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.dialog = New System.Windows.Forms.OpenFileDialog()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.GcmbFilePathType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbDataOperation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GSelLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GSelPathBuilder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.GNumFirstLineNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumLastLineNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraIdentification.SuspendLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(9, 70)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(579, 287)
        Me.SSTab1.TabIndex = 9
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.lblComment)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblDataOperation)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblFilePath)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLine)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblFilePathType)
        Me._SSTab1_TabPage0.Controls.Add(Me.GcmbFilePathType)
        Me._SSTab1_TabPage0.Controls.Add(Me.GcmbDataOperation)
        Me._SSTab1_TabPage0.Controls.Add(Me.GSelLine)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtComment)
        Me._SSTab1_TabPage0.Controls.Add(Me.cmdSelect)
        Me._SSTab1_TabPage0.Controls.Add(Me.GSelPathBuilder)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtFilePath)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(571, 261)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Tab 0"
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(14, 204)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(110, 24)
        Me.lblComment.TabIndex = 29
        Me.lblComment.Text = "lblComment :"
        '
        'lblDataOperation
        '
        Me.lblDataOperation.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataOperation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataOperation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataOperation.Location = New System.Drawing.Point(14, 29)
        Me.lblDataOperation.Name = "lblDataOperation"
        Me.lblDataOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataOperation.Size = New System.Drawing.Size(127, 24)
        Me.lblDataOperation.TabIndex = 18
        Me.lblDataOperation.Text = "lblDataOperation :"
        '
        'lblFilePath
        '
        Me.lblFilePath.BackColor = System.Drawing.SystemColors.Control
        Me.lblFilePath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFilePath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilePath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFilePath.Location = New System.Drawing.Point(14, 146)
        Me.lblFilePath.Name = "lblFilePath"
        Me.lblFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFilePath.Size = New System.Drawing.Size(104, 24)
        Me.lblFilePath.TabIndex = 25
        Me.lblFilePath.Text = "lblFilePath :"
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.SystemColors.Control
        Me.lblLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLine.Location = New System.Drawing.Point(14, 58)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLine.Size = New System.Drawing.Size(104, 24)
        Me.lblLine.TabIndex = 20
        Me.lblLine.Text = "lblLine :"
        '
        'lblFilePathType
        '
        Me.lblFilePathType.BackColor = System.Drawing.SystemColors.Control
        Me.lblFilePathType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFilePathType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilePathType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFilePathType.Location = New System.Drawing.Point(14, 116)
        Me.lblFilePathType.Name = "lblFilePathType"
        Me.lblFilePathType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFilePathType.Size = New System.Drawing.Size(104, 24)
        Me.lblFilePathType.TabIndex = 22
        Me.lblFilePathType.Text = "lblFilePathType :"
        '
        'GcmbFilePathType
        '
        Me.GcmbFilePathType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbFilePathType.BoundText = ""
        Me.GcmbFilePathType.DatabaseName = Nothing
        Me.GcmbFilePathType.Domain = "0"
        Me.GcmbFilePathType.EmptyAllowed = False
        Me.GcmbFilePathType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbFilePathType.FontSize = 10
        Me.GcmbFilePathType.GEnabled = True
        Me.GcmbFilePathType.Language = Nothing
        Me.GcmbFilePathType.Location = New System.Drawing.Point(141, 114)
        Me.GcmbFilePathType.Name = "GcmbFilePathType"
        Me.GcmbFilePathType.Size = New System.Drawing.Size(385, 24)
        Me.GcmbFilePathType.TabIndex = 24
        '
        'GcmbDataOperation
        '
        Me.GcmbDataOperation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbDataOperation.BoundText = ""
        Me.GcmbDataOperation.DatabaseName = Nothing
        Me.GcmbDataOperation.Domain = "0"
        Me.GcmbDataOperation.EmptyAllowed = False
        Me.GcmbDataOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbDataOperation.FontSize = 10
        Me.GcmbDataOperation.GEnabled = True
        Me.GcmbDataOperation.Language = Nothing
        Me.GcmbDataOperation.Location = New System.Drawing.Point(141, 27)
        Me.GcmbDataOperation.Name = "GcmbDataOperation"
        Me.GcmbDataOperation.Size = New System.Drawing.Size(385, 26)
        Me.GcmbDataOperation.TabIndex = 19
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
        Me.GSelLine.Location = New System.Drawing.Point(141, 56)
        Me.GSelLine.Mask = Nothing
        Me.GSelLine.MaxLength = CType(5, Short)
        Me.GSelLine.Name = "GSelLine"
        Me.GSelLine.Size = New System.Drawing.Size(422, 22)
        Me.GSelLine.SQL = Nothing
        Me.GSelLine.TabIndex = 21
        Me.GSelLine.Tabul = False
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
        Me.txtComment.Location = New System.Drawing.Point(141, 202)
        Me.txtComment.MaxLength = 255
        Me.txtComment.Name = "txtComment"
        Me.txtComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComment.Size = New System.Drawing.Size(385, 22)
        Me.txtComment.TabIndex = 30
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(529, 143)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(34, 22)
        Me.cmdSelect.TabIndex = 28
        Me.cmdSelect.Text = "..."
        Me.cmdSelect.UseVisualStyleBackColor = False
        '
        'GSelPathBuilder
        '
        Me.GSelPathBuilder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelPathBuilder.BackColor = System.Drawing.SystemColors.Window
        Me.GSelPathBuilder.ButtonCaption = "..."
        Me.GSelPathBuilder.ButtonEnabled = True
        Me.GSelPathBuilder.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelPathBuilder.ButtonPicture = Nothing
        Me.GSelPathBuilder.ButtonProportion = 8.0R
        Me.GSelPathBuilder.ButtonVisible = True
        Me.GSelPathBuilder.Code = ""
        Me.GSelPathBuilder.CodeField = Nothing
        Me.GSelPathBuilder.CodeProportion = 14.0R
        Me.GSelPathBuilder.CodeUpperLower = False
        Me.GSelPathBuilder.CodeVisible = True
        Me.GSelPathBuilder.DSN = Nothing
        Me.GSelPathBuilder.LabelField = Nothing
        Me.GSelPathBuilder.Location = New System.Drawing.Point(141, 143)
        Me.GSelPathBuilder.Mask = Nothing
        Me.GSelPathBuilder.MaxLength = CType(5, Short)
        Me.GSelPathBuilder.Name = "GSelPathBuilder"
        Me.GSelPathBuilder.Size = New System.Drawing.Size(422, 22)
        Me.GSelPathBuilder.SQL = Nothing
        Me.GSelPathBuilder.TabIndex = 26
        Me.GSelPathBuilder.Tabul = False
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
        Me.txtFilePath.Location = New System.Drawing.Point(141, 143)
        Me.txtFilePath.MaxLength = 0
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFilePath.Size = New System.Drawing.Size(385, 22)
        Me.txtFilePath.TabIndex = 27
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(571, 261)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Tab 1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 143.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.optSectionNum, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GNumFirstLineNumber, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtEndSectionTag, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtStartSectionTag, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.optSectionTag, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GNumLastLineNumber, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblLastLineNumber, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(17, 26)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(541, 96)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblEndSectionTag)
        Me.Panel1.Location = New System.Drawing.Point(3, 67)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(137, 26)
        Me.Panel1.TabIndex = 19
        '
        'lblEndSectionTag
        '
        Me.lblEndSectionTag.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndSectionTag.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndSectionTag.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndSectionTag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndSectionTag.Location = New System.Drawing.Point(16, 2)
        Me.lblEndSectionTag.Name = "lblEndSectionTag"
        Me.lblEndSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndSectionTag.Size = New System.Drawing.Size(117, 25)
        Me.lblEndSectionTag.TabIndex = 16
        Me.lblEndSectionTag.Text = "lblEndSectionTag :"
        '
        'optSectionNum
        '
        Me.optSectionNum.BackColor = System.Drawing.SystemColors.Control
        Me.optSectionNum.Checked = True
        Me.optSectionNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSectionNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSectionNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSectionNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSectionNum.Location = New System.Drawing.Point(3, 3)
        Me.optSectionNum.Name = "optSectionNum"
        Me.optSectionNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSectionNum.Size = New System.Drawing.Size(137, 26)
        Me.optSectionNum.TabIndex = 11
        Me.optSectionNum.TabStop = True
        Me.optSectionNum.Text = "optSectionNum"
        Me.optSectionNum.UseVisualStyleBackColor = False
        '
        'GNumFirstLineNumber
        '
        Me.GNumFirstLineNumber.BackColor = System.Drawing.SystemColors.Window
        Me.GNumFirstLineNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GNumFirstLineNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumFirstLineNumber.FontSize = CType(10, Short)
        Me.GNumFirstLineNumber.GAllowEmpty = True
        Me.GNumFirstLineNumber.GEnabled = True
        Me.GNumFirstLineNumber.Location = New System.Drawing.Point(146, 3)
        Me.GNumFirstLineNumber.Name = "GNumFirstLineNumber"
        Me.GNumFirstLineNumber.Negative = False
        Me.GNumFirstLineNumber.Size = New System.Drawing.Size(131, 23)
        Me.GNumFirstLineNumber.TabIndex = 14
        Me.GNumFirstLineNumber.ViewFormat = ""
        '
        'txtEndSectionTag
        '
        Me.txtEndSectionTag.AcceptsReturn = True
        Me.txtEndSectionTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEndSectionTag.BackColor = System.Drawing.SystemColors.Window
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtEndSectionTag, 3)
        Me.txtEndSectionTag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndSectionTag.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndSectionTag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndSectionTag.Location = New System.Drawing.Point(146, 67)
        Me.txtEndSectionTag.MaxLength = 0
        Me.txtEndSectionTag.Name = "txtEndSectionTag"
        Me.txtEndSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEndSectionTag.Size = New System.Drawing.Size(392, 22)
        Me.txtEndSectionTag.TabIndex = 13
        '
        'txtStartSectionTag
        '
        Me.txtStartSectionTag.AcceptsReturn = True
        Me.txtStartSectionTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStartSectionTag.BackColor = System.Drawing.SystemColors.Window
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtStartSectionTag, 3)
        Me.txtStartSectionTag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartSectionTag.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartSectionTag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartSectionTag.Location = New System.Drawing.Point(146, 35)
        Me.txtStartSectionTag.MaxLength = 0
        Me.txtStartSectionTag.Name = "txtStartSectionTag"
        Me.txtStartSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStartSectionTag.Size = New System.Drawing.Size(392, 22)
        Me.txtStartSectionTag.TabIndex = 12
        '
        'optSectionTag
        '
        Me.optSectionTag.BackColor = System.Drawing.SystemColors.Control
        Me.optSectionTag.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSectionTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSectionTag.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSectionTag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSectionTag.Location = New System.Drawing.Point(3, 35)
        Me.optSectionTag.Name = "optSectionTag"
        Me.optSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSectionTag.Size = New System.Drawing.Size(137, 26)
        Me.optSectionTag.TabIndex = 10
        Me.optSectionTag.TabStop = True
        Me.optSectionTag.Text = "optSectionTag"
        Me.optSectionTag.UseVisualStyleBackColor = False
        '
        'GNumLastLineNumber
        '
        Me.GNumLastLineNumber.BackColor = System.Drawing.SystemColors.Window
        Me.GNumLastLineNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GNumLastLineNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumLastLineNumber.FontSize = CType(10, Short)
        Me.GNumLastLineNumber.GAllowEmpty = True
        Me.GNumLastLineNumber.GEnabled = True
        Me.GNumLastLineNumber.Location = New System.Drawing.Point(406, 3)
        Me.GNumLastLineNumber.Name = "GNumLastLineNumber"
        Me.GNumLastLineNumber.Negative = False
        Me.GNumLastLineNumber.Size = New System.Drawing.Size(132, 23)
        Me.GNumLastLineNumber.TabIndex = 15
        Me.GNumLastLineNumber.ViewFormat = ""
        '
        'lblLastLineNumber
        '
        Me.lblLastLineNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLastLineNumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastLineNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastLineNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastLineNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastLineNumber.Location = New System.Drawing.Point(283, 4)
        Me.lblLastLineNumber.Name = "lblLastLineNumber"
        Me.lblLastLineNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastLineNumber.Size = New System.Drawing.Size(117, 24)
        Me.lblLastLineNumber.TabIndex = 17
        Me.lblLastLineNumber.Text = "lblLastLineNumber :"
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.lblMove)
        Me._SSTab1_TabPage2.Controls.Add(Me.List)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdEdit)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdUp)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdDown)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdDelete)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdAdd)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(571, 261)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Tab 2"
        '
        'lblMove
        '
        Me.lblMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMove.BackColor = System.Drawing.SystemColors.Control
        Me.lblMove.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMove.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMove.Location = New System.Drawing.Point(473, 55)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMove.Size = New System.Drawing.Size(90, 23)
        Me.lblMove.TabIndex = 37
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
        Me.List.AllowUpdate = False
        Me.List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.FetchRowStyles = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(8, 20)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75.0R
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RecordSelectors = False
        Me.List.RowHeight = 18
        Me.List.Size = New System.Drawing.Size(459, 232)
        Me.List.TabIndex = 36
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(479, 130)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(85, 27)
        Me.cmdEdit.TabIndex = 31
        Me.cmdEdit.Text = "cmdEdit"
        Me.cmdEdit.UseVisualStyleBackColor = True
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
        Me.cmdUp.Location = New System.Drawing.Point(502, 17)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUp.Size = New System.Drawing.Size(32, 28)
        Me.cmdUp.TabIndex = 32
        Me.cmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdUp.UseVisualStyleBackColor = True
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
        Me.cmdDown.Location = New System.Drawing.Point(503, 87)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDown.Size = New System.Drawing.Size(32, 28)
        Me.cmdDown.TabIndex = 33
        Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(479, 214)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(85, 27)
        Me.cmdDelete.TabIndex = 34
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
        Me.cmdAdd.Location = New System.Drawing.Point(479, 178)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(85, 27)
        Me.cmdAdd.TabIndex = 35
        Me.cmdAdd.Text = "cmdAdd"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'fraIdentification
        '
        Me.fraIdentification.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraIdentification.BackColor = System.Drawing.SystemColors.Control
        Me.fraIdentification.Controls.Add(Me.txtLabel)
        Me.fraIdentification.Controls.Add(Me.picExe)
        Me.fraIdentification.Controls.Add(Me.mskCode)
        Me.fraIdentification.Controls.Add(Me.lblLabel)
        Me.fraIdentification.Controls.Add(Me.lblCodeValue)
        Me.fraIdentification.Controls.Add(Me.lblCode)
        Me.fraIdentification.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIdentification.Location = New System.Drawing.Point(10, 2)
        Me.fraIdentification.Name = "fraIdentification"
        Me.fraIdentification.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraIdentification.Size = New System.Drawing.Size(581, 58)
        Me.fraIdentification.TabIndex = 0
        Me.fraIdentification.TabStop = False
        Me.fraIdentification.Text = "fraIdentification"
        Me.fraIdentification.UseCompatibleTextRendering = True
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
        Me.txtLabel.Location = New System.Drawing.Point(260, 21)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(248, 22)
        Me.txtLabel.TabIndex = 5
        '
        'picExe
        '
        Me.picExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picExe.BackColor = System.Drawing.SystemColors.Control
        Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExe.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picExe.Image = CType(resources.GetObject("picExe.Image"), System.Drawing.Image)
        Me.picExe.Location = New System.Drawing.Point(528, 17)
        Me.picExe.Name = "picExe"
        Me.picExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExe.Size = New System.Drawing.Size(33, 34)
        Me.picExe.TabIndex = 6
        Me.picExe.TabStop = False
        '
        'mskCode
        '
        Me.mskCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskCode.BorderStyle = 1
        Me.mskCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.FontBold = False
        Me.mskCode.FontSize = CType(10, Short)
        Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskCode.GEnabled = True
        Me.mskCode.Location = New System.Drawing.Point(74, 20)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = ""
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(69, 23)
        Me.mskCode.TabIndex = 2
        Me.mskCode.UpperLower = False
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
        Me.lblLabel.TabIndex = 4
        Me.lblLabel.Text = "lblLabel"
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
        Me.lblCodeValue.TabIndex = 3
        Me.lblCodeValue.Text = "lblCodeValue"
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
        Me.lblCode.TabIndex = 1
        Me.lblCode.Text = "lblCode"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(492, 369)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(84, 27)
        Me.cmdCancel.TabIndex = 8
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
        Me.cmdOK.Location = New System.Drawing.Point(402, 369)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(84, 27)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(598, 408)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.fraIdentification)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmImport"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.GcmbFilePathType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbDataOperation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GSelLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GSelPathBuilder, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.GNumFirstLineNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumLastLineNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraIdentification.ResumeLayout(False)
        Me.fraIdentification.PerformLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents lblDataOperation As System.Windows.Forms.Label
    Public WithEvents lblFilePath As System.Windows.Forms.Label
    Public WithEvents lblLine As System.Windows.Forms.Label
    Public WithEvents lblFilePathType As System.Windows.Forms.Label
    Public WithEvents GSelPathBuilder As GXSelector.GSelector
    Public WithEvents GcmbFilePathType As GXECombo.GECombo
    Public WithEvents GcmbDataOperation As GXECombo.GECombo
    Public WithEvents GSelLine As GXSelector.GSelector
    Public WithEvents txtComment As System.Windows.Forms.TextBox
    Public WithEvents cmdSelect As System.Windows.Forms.Button
    Public WithEvents txtFilePath As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblEndSectionTag As System.Windows.Forms.Label
    Public WithEvents lblLastLineNumber As System.Windows.Forms.Label
    Public WithEvents GNumLastLineNumber As GXNumeric.GNumeric
    Public WithEvents GNumFirstLineNumber As GXNumeric.GNumeric
    Public WithEvents optSectionTag As System.Windows.Forms.RadioButton
    Public WithEvents optSectionNum As System.Windows.Forms.RadioButton
    Public WithEvents txtStartSectionTag As System.Windows.Forms.TextBox
    Public WithEvents txtEndSectionTag As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents lblMove As System.Windows.Forms.Label
    Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdEdit As System.Windows.Forms.Button
    Public WithEvents cmdUp As System.Windows.Forms.Button
    Public WithEvents cmdDown As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents picExe As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraIdentification As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents dialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer
#End Region

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLine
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLine))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCopyFrom = New System.Windows.Forms.Button()
		Me.cmdPrint = New System.Windows.Forms.Button()
		Me.cmdAddSep = New System.Windows.Forms.Button()
		Me.cmdEdit = New System.Windows.Forms.Button()
		Me.cmdUp = New System.Windows.Forms.Button()
		Me.cmdDown = New System.Windows.Forms.Button()
		Me.fraIdentification = New System.Windows.Forms.GroupBox()
		Me.txtLabel = New System.Windows.Forms.TextBox()
		Me.picExe = New System.Windows.Forms.PictureBox()
		Me.mskCode = New GXMask.GMask()
		Me.GcmbTypeImp = New GXECombo.GECombo()
		Me.lblCode = New System.Windows.Forms.Label()
		Me.lblLabel = New System.Windows.Forms.Label()
		Me.lblTypeImp = New System.Windows.Forms.Label()
		Me.lblCodeValue = New System.Windows.Forms.Label()
		Me.cmdDelete = New System.Windows.Forms.Button()
		Me.cmdAdd = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.lblMove = New System.Windows.Forms.Label()
		Me.fraIdentification.SuspendLayout()
		CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GcmbTypeImp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdCopyFrom
		'
		Me.cmdCopyFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCopyFrom.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCopyFrom.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCopyFrom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCopyFrom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCopyFrom.Location = New System.Drawing.Point(547, 386)
		Me.cmdCopyFrom.Name = "cmdCopyFrom"
		Me.cmdCopyFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCopyFrom.Size = New System.Drawing.Size(112, 27)
		Me.cmdCopyFrom.TabIndex = 19
		Me.cmdCopyFrom.Text = "cmdCopyFrom"
		Me.cmdCopyFrom.UseVisualStyleBackColor = True
		'
		'cmdPrint
		'
		Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrint.Location = New System.Drawing.Point(447, 386)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.Size = New System.Drawing.Size(94, 27)
		Me.cmdPrint.TabIndex = 18
		Me.cmdPrint.Text = "cmdPrint"
		Me.cmdPrint.UseVisualStyleBackColor = True
		'
		'cmdAddSep
		'
		Me.cmdAddSep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAddSep.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddSep.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddSep.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddSep.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddSep.Location = New System.Drawing.Point(665, 285)
		Me.cmdAddSep.Name = "cmdAddSep"
		Me.cmdAddSep.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddSep.Size = New System.Drawing.Size(95, 27)
		Me.cmdAddSep.TabIndex = 15
		Me.cmdAddSep.Text = "cmdAddSep"
		Me.cmdAddSep.UseVisualStyleBackColor = True
		'
		'cmdEdit
		'
		Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEdit.Location = New System.Drawing.Point(665, 202)
		Me.cmdEdit.Name = "cmdEdit"
		Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEdit.Size = New System.Drawing.Size(95, 27)
		Me.cmdEdit.TabIndex = 13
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
		Me.cmdUp.Location = New System.Drawing.Point(698, 83)
		Me.cmdUp.Name = "cmdUp"
		Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUp.Size = New System.Drawing.Size(32, 28)
		Me.cmdUp.TabIndex = 10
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
		Me.cmdDown.Location = New System.Drawing.Point(699, 153)
		Me.cmdDown.Name = "cmdDown"
		Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDown.Size = New System.Drawing.Size(32, 28)
		Me.cmdDown.TabIndex = 12
		Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdDown.UseVisualStyleBackColor = True
		'
		'fraIdentification
		'
		Me.fraIdentification.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraIdentification.BackColor = System.Drawing.SystemColors.Control
		Me.fraIdentification.Controls.Add(Me.txtLabel)
		Me.fraIdentification.Controls.Add(Me.picExe)
		Me.fraIdentification.Controls.Add(Me.mskCode)
		Me.fraIdentification.Controls.Add(Me.GcmbTypeImp)
		Me.fraIdentification.Controls.Add(Me.lblCode)
		Me.fraIdentification.Controls.Add(Me.lblLabel)
		Me.fraIdentification.Controls.Add(Me.lblTypeImp)
		Me.fraIdentification.Controls.Add(Me.lblCodeValue)
		Me.fraIdentification.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraIdentification.Location = New System.Drawing.Point(7, 5)
		Me.fraIdentification.Name = "fraIdentification"
		Me.fraIdentification.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraIdentification.Size = New System.Drawing.Size(765, 58)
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
		Me.txtLabel.Location = New System.Drawing.Point(466, 21)
		Me.txtLabel.MaxLength = 0
		Me.txtLabel.Name = "txtLabel"
		Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLabel.Size = New System.Drawing.Size(251, 22)
		Me.txtLabel.TabIndex = 7
		'
		'picExe
		'
		Me.picExe.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.picExe.BackColor = System.Drawing.SystemColors.Control
		Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
		Me.picExe.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picExe.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picExe.Image = CType(resources.GetObject("picExe.Image"), System.Drawing.Image)
		Me.picExe.Location = New System.Drawing.Point(722, 17)
		Me.picExe.Name = "picExe"
		Me.picExe.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picExe.Size = New System.Drawing.Size(33, 34)
		Me.picExe.TabIndex = 8
		Me.picExe.TabStop = False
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
		Me.mskCode.Location = New System.Drawing.Point(63, 21)
		Me.mskCode.Mask = "AAAAA"
		Me.mskCode.MaxLength = CType(0, Short)
		Me.mskCode.Name = "mskCode"
		Me.mskCode.PasswordChar = ""
		Me.mskCode.PromptInclude = False
		Me.mskCode.Size = New System.Drawing.Size(58, 23)
		Me.mskCode.TabIndex = 2
		Me.mskCode.UpperLower = False
		'
		'GcmbTypeImp
		'
		Me.GcmbTypeImp.BoundText = ""
		Me.GcmbTypeImp.DatabaseName = Nothing
		Me.GcmbTypeImp.Domain = "0"
		Me.GcmbTypeImp.EmptyAllowed = False
		Me.GcmbTypeImp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GcmbTypeImp.FontSize = 10
		Me.GcmbTypeImp.GEnabled = True
		Me.GcmbTypeImp.Language = Nothing
		Me.GcmbTypeImp.Location = New System.Drawing.Point(175, 20)
		Me.GcmbTypeImp.Name = "GcmbTypeImp"
		Me.GcmbTypeImp.Size = New System.Drawing.Size(234, 25)
		Me.GcmbTypeImp.TabIndex = 5
		'
		'lblCode
		'
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(13, 24)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(48, 23)
		Me.lblCode.TabIndex = 1
		Me.lblCode.Text = "lblCode"
		'
		'lblLabel
		'
		Me.lblLabel.AutoSize = True
		Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabel.Location = New System.Drawing.Point(413, 24)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(51, 16)
		Me.lblLabel.TabIndex = 6
		Me.lblLabel.Text = "lblLabel"
		'
		'lblTypeImp
		'
		Me.lblTypeImp.BackColor = System.Drawing.SystemColors.Control
		Me.lblTypeImp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTypeImp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTypeImp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTypeImp.Location = New System.Drawing.Point(129, 24)
		Me.lblTypeImp.Name = "lblTypeImp"
		Me.lblTypeImp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTypeImp.Size = New System.Drawing.Size(55, 23)
		Me.lblTypeImp.TabIndex = 4
		Me.lblTypeImp.Text = "lblTypeImp"
		'
		'lblCodeValue
		'
		Me.lblCodeValue.AutoSize = True
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodeValue.Location = New System.Drawing.Point(64, 25)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(90, 16)
		Me.lblCodeValue.TabIndex = 3
		Me.lblCodeValue.Text = "lblCodeValue"
		'
		'cmdDelete
		'
		Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelete.Location = New System.Drawing.Point(665, 332)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(95, 27)
		Me.cmdDelete.TabIndex = 16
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
		Me.cmdAdd.Location = New System.Drawing.Point(665, 248)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(95, 27)
		Me.cmdAdd.TabIndex = 14
		Me.cmdAdd.Text = "cmdAdd"
		Me.cmdAdd.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(665, 386)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(94, 27)
		Me.cmdCancel.TabIndex = 20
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
		Me.cmdOK.Location = New System.Drawing.Point(347, 386)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(94, 27)
		Me.cmdOK.TabIndex = 17
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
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
		Me.List.Location = New System.Drawing.Point(8, 70)
		Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.List.Name = "List"
		Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.List.PreviewInfo.ZoomFactor = 75
		Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.List.RecordSelectors = False
		Me.List.RowHeight = 18
		Me.List.Size = New System.Drawing.Size(638, 305)
		Me.List.TabIndex = 9
		Me.List.PropBag = resources.GetString("List.PropBag")
		'
		'lblMove
		'
		Me.lblMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblMove.BackColor = System.Drawing.SystemColors.Control
		Me.lblMove.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMove.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMove.Location = New System.Drawing.Point(669, 121)
		Me.lblMove.Name = "lblMove"
		Me.lblMove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMove.Size = New System.Drawing.Size(90, 23)
		Me.lblMove.TabIndex = 11
		Me.lblMove.Text = "lblMove"
		Me.lblMove.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'frmLine
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(777, 425)
		Me.Controls.Add(Me.cmdCopyFrom)
		Me.Controls.Add(Me.cmdPrint)
		Me.Controls.Add(Me.cmdAddSep)
		Me.Controls.Add(Me.cmdEdit)
		Me.Controls.Add(Me.cmdUp)
		Me.Controls.Add(Me.cmdDown)
		Me.Controls.Add(Me.fraIdentification)
		Me.Controls.Add(Me.cmdDelete)
		Me.Controls.Add(Me.cmdAdd)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.List)
		Me.Controls.Add(Me.lblMove)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmLine"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmLine"
		Me.fraIdentification.ResumeLayout(False)
		Me.fraIdentification.PerformLayout()
		CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GcmbTypeImp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCopyFrom As System.Windows.Forms.Button
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdAddSep As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdUp As System.Windows.Forms.Button
	Public WithEvents cmdDown As System.Windows.Forms.Button
	Public WithEvents txtLabel As System.Windows.Forms.TextBox
	Public WithEvents picExe As System.Windows.Forms.PictureBox
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents GcmbTypeImp As GXECombo.GECombo
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents lblTypeImp As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents fraIdentification As System.Windows.Forms.GroupBox
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents lblMove As System.Windows.Forms.Label
#End Region
End Class

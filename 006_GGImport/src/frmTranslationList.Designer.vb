Partial Class frmTranslationList
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdNew As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Private Sub InitializeComponent()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Dim bottomRight As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdOpen.SetBounds(8, 344, 95, 27)
        Me.cmdNew.SetBounds(109, 344, 107, 27)
        Me.cmdPrint.SetBounds(259, 344, 95, 27)
        Me.cmdDelete.SetBounds(360, 344, 95, 27)
        Me.cmdClose.SetBounds(462, 344, 95, 27)
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {cmdOpen, cmdNew, cmdPrint, cmdDelete, cmdClose}
            b.Anchor = bottomRight
        Next
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.TDBGrid1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TDBGrid1.SetBounds(8, 8, 549, 325)
        Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.AcceptButton = Me.cmdOpen
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(562, 391)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {cmdOpen, cmdClose, cmdNew, cmdPrint, cmdDelete, TDBGrid1})
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    End Sub
End Class

' Shows the cashier company's builder records (code and label) in a grid and lets the user open,
' create, copy or delete them, or, in select mode, pick one code for the caller. Load reads the
' update right, binds the grid through MyList with the query from MakeReq, sets captions and fills
' the list. Each action ends with RefreshList and UpdateContext, so button states follow the row
' count, the multi-selection and GSelect. CurRow keeps the last row bookmark as text so a refresh
' can return near it. Header clicks rebuild the query from ColOrder and DescOrder.
Option Strict Off
Option Explicit On
Partial Friend Class frmBuilderList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, Open writes the current code into CodeSelected and closes instead of editing.
    ''' CodeSelected must already be an object given by the caller, because only its Value is
    ''' written.
    ''' </summary>
    Public GSelect As Boolean
    Public CodeSelected As GBasic.GBString

    '-- Declaration Variables
    Private MyList As GUI.GTDBGrid = New GUI.GTDBGrid
    ''' <summary>
    ''' Same grid object as TDBGrid1, taken back from MyList.List in InitGrid, so the two names are
    ''' used interchangeably.
    ''' </summary>
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid 'Need Properties at Runtime

    ''' <summary>
    ''' Grid column indexes; NBCOL is the column count given to MyList.Init.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const NBCOL As Short = 2

    ''' <summary>
    ''' ColOrder holds the last clicked header index; 1 sorts by Label, any other value by Code.
    ''' </summary>
    Private ColOrder As Short
    Private DescOrder As Boolean
    ''' <summary>
    ''' Bookmark of the current row kept as text; RefreshList turns it back into a number with CInt.
    ''' </summary>
    Private CurRow As String
    Private AllowUpd As Boolean
    '------

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim LBuilder As GBuilder = New GBuilder
        Dim LCode As GBasic.GBString = New GBasic.GBString
        Dim LFound As Boolean

        If GSelect Then
            ' With no visible rows nothing is returned and the form stays open.
            If TL.VisibleRows > 0 Then
                CodeSelected.Value = TL.Columns(CCODE).Text
                Close()
            End If
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            LCode.Value = TL.Columns(CCODE).Text
            ' Find's result decides between showing the edit window and showing the stored error.
            LFound = LBuilder.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LCode)
            If LFound Then
                LBuilder.Show(Me)
                RefreshList()
                UpdateContext()
            End If
            ' The cursor is restored before any error message is shown.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not LFound Then
                GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
            End If
        End If
    End Sub

    Private Sub frmBuilderList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Read once at load; UpdateContext uses it to enable New and Delete.
        AllowUpd = GGlobal.GGIMPI.Cashier.Allow("SIUpdate")

        ' InitGrid runs before RefreshList because it sets the query and connection that
        ' MyList.Refresh relies on.
        InitGrid()
        LoadMessage()
        CurRow = ""
        RefreshList()
        Me.Icon = UpgradeSupport.Modules.GeskiConvertIcon(Me.Icon)

        ' The loaded size becomes the minimum, so the form can only be enlarged.
        Me.MinimumSize = Me.Size
        UpdateContext()
    End Sub

    Private Sub frmBuilderList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Resetting lets a later use of the form start in edit mode.
        GSelect = False
    End Sub

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMsg.GetListTitle(GDeclaration.EObjectName.EONBuilder)
        ' The Open caption follows GSelect as it stands at load time.
        Me.cmdOpen.Text = IIf(GSelect, GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMSelect, False), UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen))
        Me.cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        Me.cmdCreateFrom.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)
        Me.cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        Me.cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        TDBGrid1.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMCode, False))
        TDBGrid1.Columns(CLABEL).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMLabel, False))
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdCreateFrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreateFrom.Click
        Dim LBuilder As GBuilder = New GBuilder
        Dim LCode As GBasic.GBString = New GBasic.GBString

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        LCode.Value = TL.Columns(CCODE).Text
        ' Copy: the source builder and all its items are loaded, then its code is blanked before
        ' the edit window opens.
        If LBuilder.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LCode) Then
            LBuilder.GetAllItem()
            LBuilder.Code.Value = ""
            LBuilder.Show(Me)
            RefreshList()
            UpdateContext()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim LBuilder As GBuilder = New GBuilder

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        LBuilder.Show(Me)
        ' An empty code after the window closes means nothing was created, and the list is left
        ' alone.
        If LBuilder.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            ' Scans from the first row for the new code. If it is found at bookmark 5, CurRow
            ' becomes "5" and RefreshList moves to that row.
            While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns(CCODE).CellText(TL.Bookmark)) = LBuilder.Code.Value Then
                    CurRow = TL.Bookmark
                    Exit While
                Else
                    TL.MoveNext()
                End If
            End While
            RefreshList()
            UpdateContext()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub UpdateContext()
        ' Delete needs rows, the update right and edit mode. Open allows at most one selected row,
        ' so with 3 rows selected it is disabled.
        Me.cmdDelete.Enabled = CBool(TL.VisibleRows > 0 And AllowUpd And Not GSelect)
        Me.cmdNew.Enabled = AllowUpd
        Me.cmdOpen.Enabled = CBool(TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2)
    End Sub

    Private Sub RefreshList()
        ' Errors from the refresh or from positioning, such as converting an empty CurRow, are
        ' passed over.
        On Error Resume Next
        MyList.Refresh()
        ' With one row the grid goes to the first row; otherwise it moves CurRow rows from
        ' bookmark 0.
        If TL.VisibleRows = 1 Then
            TDBGrid1.MoveFirst()
        Else
            TDBGrid1.MoveRelative(0, CInt(CurRow))
        End If
    End Sub

    Private Sub InitGrid()
        MyList.List = Me.TDBGrid1
        TL = MyList.List
        MyList.Req = MakeReq()
        MyList.Init(GGlobal.GGIMPI.DSN, NBCOL, 0.3)
        TL.RecordSelectors = True
        TL.AllowRowSelect = True
        TL.Splits(0).DisplayColumns(CLABEL).AllowSizing = False
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"
        TDBGrid1.Splits(0).DisplayColumns(CCODE).Width = 53
        TDBGrid1.Splits(0).DisplayColumns(CLABEL).Width = 267
    End Sub

    Public Function MakeReq() As String
        Dim LReq As String

        '-- Field List
        LReq = "SELECT Code, Label"

        '-- Table List
        LReq = LReq & " FROM Builder"

        '-- Condition List
        LReq = LReq & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal()
        '-- Order List
        LReq = LReq & " ORDER BY "

        Select Case ColOrder
            Case 1
                LReq = LReq & "Label"
            Case Else
                LReq = LReq & "Code"
        End Select
        LReq = LReq & IIf(DescOrder, " DESC", " ASC")
        MakeReq = LReq
    End Function

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim LBuilder As GBuilder = New GBuilder
        Dim LResult As Boolean
        Dim LCode As GBasic.GBString = New GBasic.GBString
        Dim bm As Object

        ' Starts True so that an empty selection shows no error.
        LResult = True
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Goes through each selected bookmark and stops at the first failed Find or Delete. A
            ' builder rejected by IsDeleteValid is skipped and keeps the True from Find, so no
            ' error is shown for it.
            For Each bm In MyList.SelBookmarks
                LCode.Value = TL.Columns(CCODE).CellText(CInt(bm))
                LResult = LBuilder.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LCode)
                If LResult Then
                    If GGlobal.MBuilder.IsDeleteValid(LBuilder) Then
                        LResult = LBuilder.Delete(True)
                    End If
                End If
                If Not LResult Then
                    Exit For
                End If
            Next bm
            If Not LResult Then
                GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            ' The list is refreshed even after a failure, so rows deleted before it disappear.
            RefreshList()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' Runs even when the user declines the confirmation.
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' Without Ctrl or Shift held, the earlier selection is cleared first, so only the current row
        ' stays selected.
        If (System.Windows.Forms.Control.ModifierKeys And (System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift)) = System.Windows.Forms.Keys.None Then
            MyList.SelBookmarks.Clear()
        End If
        ' The current row is added unless every row is already selected.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(CObj(TL.Bookmark), Nothing, Nothing, Nothing)
        End If

        CurRow = CStr(TDBGrid1.Bookmark)
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Clicking the same header again flips the direction. A new header starts ascending, so
        ' Code, then Code, then Label gives ASC, DESC, ASC.
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = Not DescOrder
        Else
            DescOrder = False
        End If
        ColOrder = eventArgs.ColIndex
        MyList.Req = MakeReq()
        RefreshList()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' A double-click acts only when Open is enabled, so the same row and selection rules
        ' apply.
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub
End Class

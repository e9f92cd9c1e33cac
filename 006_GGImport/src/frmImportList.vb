' Shows the current cashier's company import records in a two-column grid (code and label), where
' the user can open, create or delete them. When GSelect is set, the form acts as a picker and
' writes the chosen code into CodeSelected. Load reads the update permission, binds the grid
' through MyList using the query from MakeReq, sets captions, then fills the grid and sets button
' states. Clicking a header changes ColOrder and DescOrder and rebuilds the query. CurRow keeps
' the current bookmark so RefreshList can return to it, and UpdateContext recomputes button states
' after every change.
Option Strict Off
Option Explicit On
Imports C1.Win.C1TrueDBGrid
Imports GGCardSystem.GGlobal
Friend Class frmImportList
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Picker mode: Open becomes Select and Delete is disabled. It is reset to False on close, so a
    ''' caller must set it before each display.
    ''' </summary>
    Public GSelect As Boolean
    ''' <summary>
    ''' The form only assigns Value here and never creates the object, so the caller must supply it
    ''' before selecting.
    ''' </summary>
    Public CodeSelected As GBasic.GBString
	
    Private MyList As New GUI.GTDBGrid
    Private TL As C1TrueDBGrid
	
	''' <summary>
	''' These column indexes are also the values ColOrder takes when a header is clicked.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
	Private Const NBCOL As Short = 2
	
	''' <summary>
	''' Sort state read by MakeReq; it starts as Code ascending.
	''' </summary>
	Private ColOrder As Short
	Private DescOrder As Boolean
	''' <summary>
	''' Holds the last current bookmark as text. It stays empty until a row change, and the failed
	''' CInt in RefreshList is then ignored.
	''' </summary>
	Private CurRow As String
	Private AllowUpd As Boolean
	
	Private Sub LoadMessage()
        Text = MMsg.GetListTitle(GDeclaration.EObjectName.EONImport)
        ' The Open caption depends on GSelect, so the flag must be set before the form loads.
        cmdOpen.Text = IIf(GSelect, MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMSelect, False), GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGOpen))
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGDelete)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGClose)

        TDBGrid1.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMCode, False))
        TDBGrid1.Columns(CLABEL).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMLabel, False))
    End Sub
	
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub
	
	
	
	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyImport As GImport
		MyImport = New GImport
        Dim I As Boolean
        Dim C As GBasic.GBString
        Dim Pos As Object

        C = New GBasic.GBString

        I = True
		
        If (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETBQDelete) = MsgBoxResult.Yes) Then
            Cursor = Cursors.WaitCursor
			
            ' A failed Find or Delete stops the loop at that row. A record rejected by
            ' IsDeleteValid leaves I True, so it is skipped silently and the loop goes on.
            For Each Pos In MyList.SelBookmarks
                C.Value = TL.Columns(CCODE).CellText(CInt(Pos))
                I = MyImport.Find(GGlobal.GGIMPI.Cashier.CompanyCode, C)
                If I AndAlso GGlobal.MImport.IsDeleteValid(MyImport) Then
                    I = MyImport.Delete(True)
                End If
                If Not I Then Exit For
            Next
			
            If Not I Then GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            ' The list is reloaded even after a failure, so rows deleted before the error
            ' disappear.
            RefreshList()
            Cursor = Cursors.Default
        End If
		' This also runs when the user declines, restoring button states.
		UpdateContext()
	End Sub
	
	
    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim MyImport As GImport
        MyImport = New GImport

        Cursor = Cursors.WaitCursor
        MyImport.Show(Me)
        ' A non-empty code after the dialog is treated as a saved record; otherwise nothing is
        ' reloaded.
        If MyImport.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            ' Scans the visible rows for the trimmed new code. A match stores its bookmark in
            ' CurRow so RefreshList lands on it; with no match CurRow keeps its old value.
            While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns(0).CellText(TL.Bookmark)) = MyImport.Code.Value Then
                    CurRow = CStr(TL.Bookmark)
                    Exit While
                End If
                TL.MoveNext()
            End While
            RefreshList()
            UpdateContext()
        End If
        Cursor = Cursors.Default
    End Sub
	
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim MyImport As New GImport
        Dim CC As New GBasic.GBString
        Dim Found As Boolean
        If GSelect Then
            ' With an empty grid the form stays open and CodeSelected is unchanged.
            If TL.VisibleRows > 0 Then
                CodeSelected.Value = TL.Columns(CCODE).Text
                Close()
            End If
		Else
            Cursor = Cursors.WaitCursor
            CC.Value = TL.Columns(0).Text
            Found = MyImport.Find(GGlobal.GGIMPI.Cashier.CompanyCode, CC)
            If Found Then
                MyImport.Show(Me)
                RefreshList()
                UpdateContext()
            End If
			
            Cursor = Cursors.Default
            ' The error is shown only after the cursor is restored.
            If Not Found Then GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
        End If
    End Sub
	
    Private Sub frmImportList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The permission read here governs both New and Delete for the life of the form.
        AllowUpd = GGlobal.GGIMPI.Cashier.Allow("SIUpdate")
        InitGrid()
        LoadMessage()
        CurRow = ""
        RefreshList()
        ' The designed size becomes the smallest size the user can shrink to.
        MinimumSize = Size
        UpdateContext()

    End Sub
    ''' <summary>
    ''' Example: ColOrder = CLABEL and DescOrder True give "... ORDER BY Label DESC"; any other
    ''' column index sorts by Code.
    ''' </summary>
    Function MakeReq() As String
        Dim S As String
        S = "SELECT Code, Label"
        S = S & " FROM Import"
        S = S & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal()

        'OrderBy
        S = S & " ORDER BY "
        Select Case ColOrder
            Case CLABEL
                S = S & "Label"
            Case Else
                S = S & "Code"
        End Select
        S = S & IIf(DescOrder, " DESC", " ASC")

        MakeReq = S
    End Function


    Private Sub RefreshList()
        ' Errors from reloading or repositioning are swallowed, including a CurRow that does not
        ' convert.
        On Error Resume Next
        MyList.Refresh()
        If TL.VisibleRows = 1 Then
            TDBGrid1.MoveFirst()
        Else
            TDBGrid1.MoveRelative(0, CInt(CurRow))
        End If
    End Sub

    Private Sub frmImportList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        GSelect = False
    End Sub
	
	Private Sub UpdateContext()
        ' Delete needs rows, permission and normal mode. Open needs rows and at most one selected
        ' row.
        cmdDelete.Enabled = (TL.VisibleRows > 0) And (AllowUpd) And (Not GSelect)
        cmdNew.Enabled = AllowUpd
        cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)
    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Double-click follows the same enabled rule as the Open button.
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub
	
    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' The current row is added to the selection, so Delete acts on it even without an explicit
        ' pick. A single selected row follows the current row; a selection of two or more rows
        ' is kept as it is.
        If MyList.SelBookmarks.Count <= 1 Then
            MyList.SelBookmarks.Clear()
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If
        CurRow = CStr(TDBGrid1.Bookmark)
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange

        UpdateContext()

    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = Cursors.WaitCursor

        ' Example: with Code ascending, clicking Code gives Code DESC, then Label resets to Label
        ' ASC, and Label again gives Label DESC.
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = Not DescOrder
        Else
            DescOrder = False
        End If
        ColOrder = CShort(eventArgs.ColIndex)
        MyList.Req = MakeReq()
        RefreshList()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The order matters: List must be set before TL is read, and Req before Init loads data.
    ''' </summary>
    Private Sub InitGrid()
        'Set pointer on our list
        MyList.List = TDBGrid1
        TL = MyList.List
        'Build and set our request
        MyList.Req = MakeReq()
        'Initialize our grid
        MyList.Init(GGlobal.GGIMPI.DSN, 2, 0.3)

        'Set RecordSelector and AllowSelect to True
        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        'Label column can't be resised
        TL.Splits(0).DisplayColumns(CLABEL).AllowSizing = False

        'Set data fields on our columns
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"

        'Set columns width according to our own (on this particular screen)
        TDBGrid1.Splits(0).DisplayColumns(0).Width = 53
        TDBGrid1.Splits(0).DisplayColumns(1).Width = 267

    End Sub
End Class

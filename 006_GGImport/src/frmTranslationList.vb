Option Strict Off
Option Explicit On
''' <summary>
''' The list of the translations (modelled on frmBuilderList): open, new, print, delete, sort by a column heading.
''' With GSelect the Open button selects the current row's code into CodeSelected; FilterRefInfo, when set,
''' lists only the translations of that RefInfo and gives it to a new one.
''' </summary>
Partial Friend Class frmTranslationList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the caller sets this before showing the form, Open selects instead of opening and is
    ''' relabelled in LoadMessage, and UpdateContext keeps Delete disabled.
    ''' </summary>
    Public GSelect As Boolean
    ''' <summary>
    ''' The caller supplies this object. cmdOpen writes into its Value rather than replacing it, so
    ''' the caller reads the chosen code back through its own reference.
    ''' </summary>
    Public CodeSelected As GBasic.GBString
    ''' <summary>
    ''' ERINone lists every translation. Any other value makes MakeReq add a RefInfo_Code condition,
    ''' and cmdNew presets that RefInfo on the new translation.
    ''' </summary>
    Public FilterRefInfo As GDeclaration.ERefInfoCode

    ''' <summary>
    ''' InitGrid points both MyList.List and TL at TDBGrid1, so TL and TDBGrid1 are the same
    ''' control.
    ''' </summary>
    Private MyList As GUI.GTDBGrid = New GUI.GTDBGrid
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' These are column indexes into the grid, and NBCOL is the column count given to MyList.Init.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const NBCOL As Short = 2

    ''' <summary>
    ''' ColOrder and DescOrder drive the ORDER BY in MakeReq. Their defaults (0, False) start the
    ''' list sorted by code, ascending.
    ''' </summary>
    Private ColOrder As Short
    Private DescOrder As Boolean
    ''' <summary>
    ''' CurRow holds the last grid bookmark as text. RefreshList converts it back with CInt to
    ''' return to that row.
    ''' </summary>
    Private CurRow As String
    ''' <summary>
    ''' AllowUpd is read once at load from the cashier's SIUpdate right.
    ''' </summary>
    Private AllowUpd As Boolean

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim LTranslation As GTranslation = New GTranslation

        If GSelect Then
            ' With no visible rows in select mode, nothing happens: the form stays open and
            ' CodeSelected is left untouched.
            If TL.VisibleRows > 0 Then
                CodeSelected.Value = TL.Columns(CCODE).Text
                Close()
            End If
        ElseIf FindCurrent(LTranslation) Then
            LTranslation.Show(Me)
            ' The list is reloaded after the translation window closes, then the buttons are
            ' recomputed for the new row count.
            RefreshList()
            UpdateContext()
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim LTranslation As GTranslation = New GTranslation

        If FindCurrent(LTranslation) Then GGlobal.MTranslation.PrintReport(LTranslation)
    End Sub

    ''' <summary>Finds the translation of the current row; shows the error when it is not found.</summary>
    Private Function FindCurrent(ByVal LTranslation As GTranslation) As Boolean
        Dim LCode As GBasic.GBString = New GBasic.GBString

        LCode.Value = TL.Columns(CCODE).Text
        ' The lookup is keyed by the cashier's company code together with the code shown in the
        ' current row.
        FindCurrent = LTranslation.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LCode)
        If Not FindCurrent Then GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
    End Function

    Private Sub frmTranslationList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' AllowUpd must be set before UpdateContext runs. InitGrid must set the grid's query
        ' before the first RefreshList loads any rows.
        AllowUpd = GGlobal.GGIMPI.Cashier.Allow("SIUpdate")
        InitGrid()
        LoadMessage()
        CurRow = ""
        RefreshList()
        Me.Icon = UpgradeSupport.Modules.GeskiConvertIcon(Me.Icon)
        Me.MinimumSize = Me.Size
        UpdateContext()
    End Sub

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMsg.GetListTitle(GDeclaration.EObjectName.EONTranslation)
        Me.cmdOpen.Text = IIf(GSelect, GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMSelect, False), UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen))
        Me.cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        Me.cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGPrint)
        Me.cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        Me.cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        TDBGrid1.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMCode, False))
        TDBGrid1.Columns(CLABEL).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMLabel, False))
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim LTranslation As GTranslation = New GTranslation

        LTranslation.RefInfo_Code = FilterRefInfo
        LTranslation.Show(Me)
        ' If the code is still empty after the window closes, the list is left as it is.
        If LTranslation.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            ' The grid is scanned from the first row for the new code. When found, its bookmark is
            ' kept in CurRow so that RefreshList lands on it. Trim allows for padding in the cell
            ' text.
            While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns(CCODE).CellText(TL.Bookmark)) = LTranslation.Code.Value Then
                    CurRow = TL.Bookmark
                    Exit While
                Else
                    TL.MoveNext()
                End If
            End While
            RefreshList()
            UpdateContext()
        End If
    End Sub

    Private Sub UpdateContext()
        ' Delete needs rows, the update right and list mode. Open and Print need rows and at most
        ' one selected bookmark. For example, selecting two rows disables Open and Print but
        ' leaves Delete enabled.
        Me.cmdDelete.Enabled = CBool(TL.VisibleRows > 0 And AllowUpd And Not GSelect)
        Me.cmdNew.Enabled = AllowUpd
        Me.cmdOpen.Enabled = CBool(TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2)
        Me.cmdPrint.Enabled = Me.cmdOpen.Enabled
    End Sub

    Private Sub RefreshList()
        ' While CurRow is still empty at load, CInt("") raises an error that is skipped here, so
        ' the grid stays where Refresh left it.
        On Error Resume Next
        MyList.Refresh()
        ' With exactly one row the grid simply goes to it. Otherwise it moves by offset 0 from the
        ' remembered bookmark, which lands on that row.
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
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"
        TDBGrid1.Splits(0).DisplayColumns(CCODE).Width = 53
        TDBGrid1.Splits(0).DisplayColumns(CLABEL).Width = 267
    End Sub

    Public Function MakeReq() As String
        Dim LReq As String

        ' VBtoSQLEgal supplies the company condition after the column name. Sorting uses Label
        ' only when ColOrder is CLABEL; any other column sorts by Code.
        LReq = "SELECT Code, Label FROM Translation WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal()
        If FilterRefInfo <> GDeclaration.ERefInfoCode.ERINone Then LReq = LReq & " AND RefInfo_Code=" & CInt(FilterRefInfo)
        LReq = LReq & " ORDER BY " & IIf(ColOrder = CLABEL, "Label", "Code") & IIf(DescOrder, " DESC", " ASC")
        MakeReq = LReq
    End Function

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim LTranslation As GTranslation = New GTranslation
        Dim LResult As Boolean = True
        Dim LCode As GBasic.GBString = New GBasic.GBString
        Dim bm As Object

        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EMBDelete) = MsgBoxResult.Yes Then
            ' Each selected row is looked up and deleted in turn, stopping at the first failed
            ' find or delete. If IsDeleteValid refuses a row, LResult stays True from Find, so
            ' that row is skipped without a message. The error is shown once, and the list is
            ' refreshed even after a partial deletion.
            For Each bm In MyList.SelBookmarks
                LCode.Value = TL.Columns(CCODE).CellText(CInt(bm))
                LResult = LTranslation.Find(GGlobal.GGIMPI.Cashier.CompanyCode, LCode)
                If LResult AndAlso GGlobal.MTranslation.IsDeleteValid(LTranslation) Then LResult = LTranslation.Delete(True)
                If Not LResult Then Exit For
            Next bm
            If Not LResult Then GUI.GErrorMessage.Display(GGlobal.GGIMPI.Error, True, "", "", Nothing)
            RefreshList()
        End If
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        CurRow = CStr(TDBGrid1.Bookmark)
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        ' Clicking the heading of the column already sorted on toggles descending order, while
        ' another heading sorts ascending. For example, with Code ascending, clicking Code gives
        ' Code descending, and clicking Label then gives Label ascending.
        DescOrder = (eventArgs.ColIndex = ColOrder) And Not DescOrder
        ColOrder = eventArgs.ColIndex
        ' Req is rebuilt before the refresh because MyList reloads the grid from Req.
        MyList.Req = MakeReq()
        RefreshList()
    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' A double click follows the same rules as the Open button (rows present, single
        ' selection), and in select mode it selects the row.
        If cmdOpen.Enabled Then cmdOpen_Click(cmdOpen, New System.EventArgs())
    End Sub
End Class

' Lists the import lines of the current company from the Line table in a grid, and lets the user
' open, create, copy or delete them, or pick one and return its code when GSelect is set. Load
' wires the grid through the GTDBGrid wrapper, builds its query with MakeReq, sets the captions,
' fills the grid and then sets the buttons. ColOrder and DescOrder drive the ORDER BY clause, and
' CurRow holds the bookmark that RefreshList reselects after each reload. Callers must set
' GSelect, GAllowCreate, TypeImpFilter and CodeSelected before the form loads. The Closed handler
' clears GSelect and the filter.
#Region "Imports"
Imports GBasic.GDeclaration
Imports GData.GDeclaration
Imports GGImport.GDeclaration
#End Region

Friend Class frmLineList
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In select mode Open copies the current code into CodeSelected and closes the form, Delete
    ''' stays disabled and the TypeImp filter is applied to the query.
    ''' </summary>
    Public GSelect As Boolean
    ''' <summary>
    ''' New and Create-from are enabled only when this flag and the SIUpdate permission are both
    ''' true.
    ''' </summary>
    Public GAllowCreate As Boolean
    ''' <summary>
    ''' Only its Value is written, so in select mode the caller must supply the instance before the
    ''' user presses Open.
    ''' </summary>
    Public CodeSelected As GBasic.GBString
    ''' <summary>
    ''' EITNone means no filter. Any other value presets TypeImp on new lines and, in select mode
    ''' only, restricts the query.
    ''' </summary>
    Public TypeImpFilter As EImportType

    'Confidentiality Defines                    
    Private AllowUpd As Boolean
    'Gtdbgrid Define                            
    Private MyList As New GUI.GTDBGrid
    ''' <summary>
    ''' Points to the same grid as TDBGrid1, read back from MyList.List in InitGrid, so the two
    ''' names are used interchangeably.
    ''' </summary>
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    'Grid Constant                              
    Private Const CCODE As Short = 0
    ''' <summary>
    ''' These indexes are also the values stored in ColOrder by header clicks, and NBCOL is the
    ''' column count passed to MyList.Init.
    ''' </summary>
    Private Const CLABEL As Short = 1
    Private Const CTYPEEXP As Short = 2
    Private Const NBCOL As Short = 3

    'Current Order                              
    Private ColOrder As Short
    ''' <summary>
    ''' ColOrder starts at 0 (CCODE) and DescOrder at False, so the first load is sorted by Code
    ''' ascending.
    ''' </summary>
    Private DescOrder As Boolean
    'Current Recno                              
    Private CurRow As String

    ''' <summary>
    ''' The Open caption comes from the module's own messages in select mode and from the GUI
    ''' translator otherwise. Column titles pass through GetCleanMessage.
    ''' </summary>
    Private Sub LoadMessage()

        'loading of the Messages in the current language    
        Me.Text = MMsg.GetListTitle(EObjectName.EONLine)
        cmdOpen.Text = IIf(GSelect, MMsg.GetGlobalMessage(EGlobalMessage.EGMSelect, False), UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage( _
                                                                               GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMSelect))
        cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMNew)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMDelete)
        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage( _
                                                      GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMClose)
        cmdCreateFrom.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDMNewFrom)

        'Grid column titles                         
        TDBGrid1.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(EGlobalMessage.EGMCode, False))
        TDBGrid1.Columns(CLABEL).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(EGlobalMessage.EGMLabel, False))
        TDBGrid1.Columns(CTYPEEXP).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(MMsg.GetGlobalMessage(EGlobalMessage.EGMTypeImp, False))

    End Sub


    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Loads the line of the current row together with its import columns, then blanks the code
    ''' before showing it, so the editor opens a copy without the source code.
    ''' </summary>
    Private Sub cmdCreateFrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreateFrom.Click

        Dim MyLine As New GLine()
        Dim FieldCode As New GBasic.GBString

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        FieldCode.Value = TL.Columns.Item(CCODE).Text
        If MyLine.Find(GGIMPI.Cashier.CompanyCode, FieldCode) Then
            MyLine.GetAllColImp()
            MyLine.Code.Value = ""
            MyLine.Show(Me)
            RefreshList()
            UpdateContext()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' A non-empty Code after Show is taken as a new line. The grid is scanned from the first row
    ''' up to VisibleRows for that trimmed code, and its bookmark goes into CurRow so RefreshList
    ''' reselects it. If the code is not found, CurRow keeps its old bookmark.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim NewLineObj As New GLine()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        If TypeImpFilter <> EImportType.EITNone Then NewLineObj.TypeImp = TypeImpFilter
        NewLineObj.Show(Me)
        If NewLineObj.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            ' find created code in Tdbgrid                      
            While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns.Item(0).CellText(TL.Bookmark)) = NewLineObj.Code.Value Then
                    CurRow = TL.Bookmark
                    Exit While
                End If
                TL.MoveNext()
            End While
            RefreshList()
            UpdateContext()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Both branches read the code from column 0 of the current row. When the line cannot be found,
    ''' the error is shown only after the cursor is restored.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim Ligne As New GLine, FieldCode As New GBasic.GBString
        Dim Found As Boolean
        If GSelect Then
            If TL.VisibleRows > 0 Then
                CodeSelected.Value = TL.Columns.Item(0).Text
                Me.Close()
            End If
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            FieldCode.Value = TL.Columns.Item(CCODE).Text
            Found = Ligne.Find(GGIMPI.Cashier.CompanyCode, FieldCode)
            If Found Then
                Ligne.Show(Me)
                RefreshList()
                UpdateContext()
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default

            If Not Found Then
                Call GUI.GErrorMessage.Display(GGIMPI.Error, True, "", "", Nothing)
            End If
        End If

    End Sub

    Private Sub frmLineList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Read before the first UpdateContext, which relies on it for every update button.
        AllowUpd = GGIMPI.Cashier.Allow("SIUpdate")

        'initialisation of the grid                 
        InitGrid()
        ' With an empty bookmark the first RefreshList cannot reposition, and its error handler
        ' lets the grid stay where the reload left it.
        CurRow = ""

        'loading of the Messages in the current language 
        LoadMessage()

        'loading the grid                           
        RefreshList()


        ' Keeps the form from being resized below its initial size.
        Me.MinimumSize = Me.Size

        UpdateContext()

    End Sub

    ''' <summary>
    ''' Builds the grid query from the current sort state. For example, with ColOrder = CLABEL and
    ''' DescOrder = True it ends in "ORDER BY Label DESC". The TypeImp condition is added only when
    ''' GSelect is set and the filter is not EITNone, and the enum is appended as its numeric value.
    ''' </summary>
    Public Function MakeReq() As String

        Dim MyReq As String

        MyReq = "SELECT Code, Label, TypeImp"
        MyReq = MyReq & " FROM Line"
        MyReq = MyReq & " WHERE CompanyCode" & GGIMPI.Cashier.CompanyCode.VBtoSQLEgal

        If GSelect And TypeImpFilter <> EImportType.EITNone Then
            MyReq = MyReq & "AND TypeImp=" & TypeImpFilter
        End If
        MyReq = MyReq & " ORDER BY "
        Select Case ColOrder
            Case CLABEL
                MyReq = MyReq & "Label"
            Case CTYPEEXP
                MyReq = MyReq & "TypeImp"
            Case Else
                MyReq = MyReq & "Code"
        End Select
        MyReq = MyReq & IIf(DescOrder, " DESC", " ASC")

        MakeReq = MyReq

    End Function

    Private Sub RefreshList()

        ' A failed repositioning, such as a stale or empty CurRow after a delete, is ignored so
        ' the list still reloads.
        On Error Resume Next

        MyList.Refresh()
        'SELECT THE GOOD ROW IN THE TDBGRID         
        If TL.VisibleRows = 1 Then
            TDBGrid1.MoveFirst()
        Else
            TDBGrid1.MoveRelative(0, CurRow)
        End If

    End Sub

    Private Sub frmLineList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        ' Returns the instance to normal mode so a later reuse does not inherit the select state
        ' or the filter.
        GSelect = False
        TypeImpFilter = EImportType.EITNone

    End Sub

    Private Sub UpdateContext()

        cmdDelete.Enabled = TL.VisibleRows > 0 And AllowUpd And Not GSelect
        cmdNew.Enabled = AllowUpd And GAllowCreate
        cmdCreateFrom.Enabled = AllowUpd And TL.VisibleRows > 0 And GAllowCreate
        ' Open works on one row, so it is disabled once two or more rows are selected.
        cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2

    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' A click on the sorted column flips the direction, and a click on another column starts
        ' ascending. For example, from Code ASC, clicking Code gives Code DESC, then clicking
        ' Label gives Label ASC.
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = Not DescOrder
        Else
            DescOrder = False
        End If
        ColOrder = eventArgs.ColIndex
        'SORT THE GRID                              
        MyList.Req = MakeReq()


        RefreshList()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick

        ' Double-clicking does nothing when Open is disabled, for example with an empty list or
        ' several rows selected.
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If

    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        Dim P As New GLine, FieldCode As New GBasic.GBString, InTable As Boolean
        Dim Bookmark As Object

        'Confirmation Message before delete                   
        InTable = True

        ' Each selected row is looked up and, if IsDeleteValid accepts it, deleted. The loop stops
        ' at the first failed lookup or delete, and rows deleted before that stay deleted. A row
        ' refused by IsDeleteValid leaves InTable True, so the loop moves on without an error.
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            For Each Bookmark In MyList.SelBookmarks
                FieldCode.Value = TL.Columns.Item(0).CellText(Bookmark)
                InTable = P.Find(GGIMPI.Cashier.CompanyCode, FieldCode)
                If InTable Then
                    If MLine.IsDeleteValid(P) Then InTable = P.Delete(True)
                End If
                If Not InTable Then Exit For
            Next Bookmark
            'Error Message if File Busy                         
            If Not InTable Then Call GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            RefreshList()

            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If

        ' Runs even when the user cancels, so the buttons always match the current selection.
        UpdateContext()

    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' A single selected row follows the current row; a selection of two or more rows is kept.
        If MyList.SelBookmarks.Count < 2 Then
            MyList.SelBookmarks.Clear()
            MyList.SelBookmarks.Add(TL.Bookmark)
        End If

        ' Stored so the next RefreshList can return to this row.
        CurRow = TDBGrid1.Bookmark
        UpdateContext()

    End Sub

    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub InitGrid()

        Dim valueItem As C1.Win.C1TrueDBGrid.ValueItem

        Dim MessType As GBasic.GMessage = New GBasic.GMessage()

        ' The wrapper takes the designer grid first, so TL is valid before the query is assigned
        ' and Init loads the data.
        MyList.List = TDBGrid1
        TL = MyList.List

        'Fill the Req Parameter                     
        MyList.Req = MakeReq()

        'Initialization of the Grid                 
        MyList.Init(GGIMPI.DSN, NBCOL, 0.3)

        'Display the Record Selectors               
        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        ' Only the TypeImp column is locked against resizing, while the first two get fixed
        ' starting widths.
        TL.Splits.Item(0).DisplayColumns.Item(CTYPEEXP).AllowSizing = False

        TL.Columns.Item(CCODE).DataField = "Code"
        TL.Columns.Item(CLABEL).DataField = "Label"
        TL.Columns.Item(CTYPEEXP).DataField = "TypeImp"

        TDBGrid1.Splits.Item(0).DisplayColumns.Item(0).Width = 53
        TDBGrid1.Splits.Item(0).DisplayColumns.Item(1).Width = 267
        '* Remplissage automatique de la colonne TypeImp de la grille
        With TDBGrid1.Columns.Item(CTYPEEXP)
            ' Translate shows each TypeImp code as the message text registered for it. The list is
            ' filled by walking the EMTypeImp messages with FindFirstMessage and FindNextMessage,
            ' and stays empty when none exist.
            .ValueItems.Translate = True
            .ValueItems.Validate = True
            If GGlobal.MMessage.FindFirstMessage(EMType.EMTypeImp, MessType) Then
                Do
                    valueItem = New C1.Win.C1TrueDBGrid.ValueItem
                    valueItem.Value = MessType.Code
                    valueItem.DisplayValue = MessType.Message
                    .ValueItems.Values.Add(valueItem)
                Loop While GGlobal.MMessage.FindNextMessage(MessType)
            End If
        End With

    End Sub
End Class

' Lists the current company's batches in a grid and lets the user create, open, run or delete
' them. On load it reads the update permission, binds the grid to its query, translates captions,
' fills the list and sets button states. Sorting is done in the database: clicking a header
' changes ColOrder and DescOrder, MakeReq rebuilds the SQL, and RefreshList reloads the rows.
' CurRow holds a row bookmark so RefreshList can return to that row after a reload, and
' UpdateContext runs after every action to re-enable or disable the buttons.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1TrueDBGrid
Friend Class frmBatchList
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' TL is set to MyList.List in InitGrid, which is TDBGrid1, so the handlers below may use TL and
   ''' TDBGrid1 interchangeably only after InitGrid has run.
   ''' </summary>
   Private MyList As New GUI.GTDBGrid
   Private TL As C1TrueDBGrid

   'ColOrder and DescOrder are used to sort the column
   Private Const CCODE As Short = 0
   ''' <summary>
   ''' These indices follow the column order of the SELECT in MakeReq and the DataField bindings in
   ''' InitGrid.
   ''' </summary>
   Private Const CLABEL As Short = 1
   Private Const CSIMULATION As Short = 2
   Private Const NBCOL As Short = 3
   ''' <summary>
   ''' Starts at 0 with DescOrder False, so the first load sorts by Code ascending.
   ''' </summary>
   Private ColOrder As Short
   Private DescOrder As Boolean
   'CurRow contains the current selected row of TDBGrid1 to avoid focus problems
   Private CurRow As String
   'Indicate if update is allowed
   Private AllowUpd As Boolean

   ' Double click = open
   Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
      If cmdOpen.Enabled Then
         cmdOpen_Click(cmdOpen, New System.EventArgs())
      End If
   End Sub

   Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
      ' Makes the current row the selection, so Delete acts on it, unless several rows are already
      ' selected or the grid is empty.
      If MyList.SelBookmarks.Count < 2 AndAlso MyList.RowCount > 0 Then
         MyList.SelBookmarks.Clear()
         MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
      End If
      ' Errors from here on are ignored, so a failing bookmark read still lets UpdateContext run.
      On Error Resume Next
      CurRow = TDBGrid1.Bookmark
      UpdateContext()
   End Sub

   Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
      UpdateContext()
   End Sub

   Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
      Me.Cursor = Cursors.WaitCursor
      ' Clicking the sorted column again flips the direction, and a new column always starts
      ' ascending; for example, clicking Label twice gives Label ASC, then Label DESC.
      If eventArgs.ColIndex = ColOrder Then
         DescOrder = Not DescOrder
      Else
         DescOrder = False
      End If
      ColOrder = eventArgs.ColIndex
      ' The sort order is part of the SQL, so the query must be rebuilt before the refresh.
      MyList.Req = MakeReq()
      RefreshList()
      Me.Cursor = Cursors.Default
   End Sub

   Private Sub LoadMessage()
      Me.Text = MMsg.GetListTitle(GDeclaration.EObjectName.EONBatch)
      Me.cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGNew)
      Me.cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGDelete)
      Me.cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGClose)
      Me.cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGopen)
      cmdRun.Text = MMsg.GetGlobalMessage(EGlobalMessage.EGMRun, False)
      Me.cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGPrint)

      TDBGrid1.Columns(CCODE).Caption = MMsg.GetGlobalMessage(EGlobalMessage.EGMCode, True)
      TDBGrid1.Columns(CLABEL).Caption = MMsg.GetGlobalMessage(EGlobalMessage.EGMLabel, True)
      TDBGrid1.Columns(CSIMULATION).Caption = MMsg.GetGlobalMessage(EGlobalMessage.EGMSimulation, True)
   End Sub

   Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
      Me.Close()
   End Sub

   Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
      Dim Batch As GBatch
      Dim ok As Boolean
      Dim myKey As Object
      Dim myCode As GBasic.GBString

      Batch = New GBatch
      myCode = New GBasic.GBString
      ok = True

      If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.EMBDelete) = MsgBoxResult.Yes Then
         Me.Cursor = Cursors.WaitCursor

         ' Selected rows are deleted one by one, and the first failure stops the loop; rows
         ' already deleted stay deleted, and only their history is cleared.
         For Each myKey In MyList.SelBookmarks
            myCode.Value = TL.Columns(CCODE).CellText(myKey)
            ok = Batch.Find(GGIMPI.Cashier.CompanyCode, myCode)
            If ok Then ok = Batch.Delete(True)
            If ok Then
               MBatch.ClearHistory(Batch)
            Else
               Exit For
            End If
         Next
         If Not ok Then
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
         End If
         ' The list is refreshed even after a failure, so the grid shows the deletions that
         ' succeeded.
         Call RefreshList()
         Me.Cursor = Cursors.Default
      End If
      ' Runs whether or not the user confirmed the deletion.
      Call UpdateContext()
   End Sub

   Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
      Dim MyBatch As GBatch
      MyBatch = New GBatch
      Me.Cursor = Cursors.WaitCursor
      MyBatch.Show(Me)
      ' A non-empty code after Show is taken to mean a new batch was saved.
      If MyBatch.Code.Value <> "" Then
         MyList.Refresh()
         TL.MoveFirst()
         'Look for the created entity and select it
         While TL.Row <= TL.VisibleRows
            If Trim(TL.Columns(0).CellText(TL.Bookmark)) = MyBatch.Code.Value Then
               CurRow = TL.Bookmark
               Exit While
            Else
               TL.MoveNext()
            End If
         End While
         Call RefreshList()
         Call UpdateContext()
      End If
      Me.Cursor = Cursors.Default
   End Sub

   Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
      Dim Batch As GBatch
      Dim MyCode As GBasic.GBString
      Dim ok As Boolean
      Batch = New GBatch
      MyCode = New GBasic.GBString

      Me.Cursor = Cursors.WaitCursor
      ' Open acts on the cursor row's code, not on the selection list.
      MyCode.Value = TL.Columns(CCODE).Text
      ok = Batch.Find(GGIMPI.Cashier.CompanyCode, MyCode)
      If ok Then
         Batch.Show(Me)
         Call RefreshList()
         Call UpdateContext()
      End If
      Me.Cursor = Cursors.Default
      If Not ok Then
         GUI.GErrorMessage.Display(GGIMPI.Error, True, "", "", Nothing)
      End If
   End Sub

   Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click
      Dim Batch As GBatch
      Dim MyCode As GBasic.GBString
      Dim ok As Boolean
      Batch = New GBatch
      MyCode = New GBasic.GBString

      MyCode.Value = TL.Columns(CCODE).Text
      ' If the batch is not found, nothing runs and no error is shown, unlike Open.
      ok = Batch.Find(GGIMPI.Cashier.CompanyCode, MyCode)
      If ok Then
         GGlobal.RefreshFrmMain()
         RunNotAutomatic(Batch)
      End If
   End Sub

   Private Sub frmBatchList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
      ' The permission is read once, so later changes take effect only when the form is reopened.
      AllowUpd = GGIMPI.Cashier.Allow("SIUpdate")
      InitGrid()
      LoadMessage()
      CurRow = ""

      RefreshList()
      ' The designed size becomes the smallest size the user can shrink the form to.
      MyBase.MinimumSize = Me.Size

      UpdateContext()

   End Sub

   ''' <summary>
   ''' Builds the SQL for the current company, ordered by the column in ColOrder; any index other
   ''' than CLABEL or CSIMULATION falls back to Code. For example, ColOrder 2 with DescOrder True
   ''' ends in "ORDER BY Simulation DESC".
   ''' </summary>
   Public Function MakeReq() As String
      Dim MyReq As String

      MyReq = "SELECT Code, Label, Simulation"
      MyReq = MyReq & " FROM Batch"
      MyReq = MyReq & " WHERE CompanyCode" & GGlobal.GGIMPI.Cashier.CompanyCode.VBtoSQLEgal()
      MyReq = MyReq & " ORDER BY "
      Select Case ColOrder
         Case CLABEL
            MyReq = MyReq & "Label"
         Case CSIMULATION
            MyReq = MyReq & "Simulation"
         Case Else
            MyReq = MyReq & "Code"
      End Select
      MyReq = MyReq & VB.IIf(DescOrder, " DESC", " ASC")
      MakeReq = MyReq

   End Function

   Private Sub RefreshList()
      ' Errors are ignored, so a reload failure or a CurRow bookmark that is stale or empty does
      ' not raise.
      On Error Resume Next
      MyList.Refresh()
      ' With one visible row it goes to the first row; otherwise MoveRelative(0, CurRow) puts the
      ' cursor back on the row remembered before the reload.
      If TL.VisibleRows = 1 Then
         TDBGrid1.MoveFirst()
      Else
         TDBGrid1.MoveRelative(0, CurRow)
      End If
   End Sub

   Private Sub UpdateContext()
      ' New and Delete need the update permission; Open and Run need a non-empty grid and at most
      ' one selected row.
      cmdDelete.Enabled = (TL.VisibleRows > 0) And (AllowUpd)
      cmdNew.Enabled = AllowUpd
      cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count() < 2)
      cmdRun.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count() < 2)
      ' Print stays disabled in every state.
      cmdPrint.Enabled = False
   End Sub

   Private Sub InitGrid()

      MyList.List = Me.TDBGrid1
      TL = MyList.List
      MyList.Req = MakeReq()
      MyList.Init(GGIMPI.DSN, 3, 0.3)
      TL.RecordSelectors = True
      TL.AllowRowSelect = True
      TL.Splits(0).DisplayColumns(2).AllowSizing = False

      ' These field names must match the column names selected in MakeReq.
      TL.Columns(CCODE).DataField = "Code"
      TL.Columns(CLABEL).DataField = "Label"
      TL.Columns(CSIMULATION).DataField = "Simulation"

      TL.Splits(0).DisplayColumns(0).Width = 53
      TL.Splits(0).DisplayColumns(1).Width = 347
      ' The Simulation column is kept narrow, cannot be resized (set above) and is centered below.
      TL.Splits(0).DisplayColumns(2).Width = 33
      TDBGrid1.Splits(0).DisplayColumns(2).Style.HorizontalAlignment = AlignHorzEnum.Center

   End Sub

   Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

   End Sub

End Class

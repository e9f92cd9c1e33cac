Imports C1.Win.C1TrueDBGrid

''' <summary>
''' A list screen's grid filled by a query: List is the grid, Req the query run on the DSN given to Init.
''' SelBookmarks are the rows the user selected.
''' </summary>
Public Class GTDBGrid
   Public List As C1TrueDBGrid
   Public Req As String = ""
   Private MDB As GMDB

   ''' <summary>Connects to the DSN and fills the grid; NbCol and the ratio are the saved layout's (the grid keeps its own).</summary>
   Public Function Init(ByVal DSN As String, ByVal NbCol As Integer, ByVal Ratio As Double) As Boolean
      MDB = New GMDB
      If Not MDB.Init(DSN) Then Return False
      SetFlatStyle(List)
      Return Refresh()
   End Function

   ''' <summary>Runs Req again and shows its rows.</summary>
   Public Function Refresh() As Boolean
      Dim rs As GMDBResultSet = Nothing
      If MDB Is Nothing OrElse Not MDB.ExecuteQueryWithResultNoNbr(Req, rs) Then Return False
      List.DataSource = rs.DataTable
      Return True
   End Function

   Public ReadOnly Property RowCount() As Integer
      Get
         Return List.VisibleRows
      End Get
   End Property

   ''' <summary>The selected rows (their bookmarks); Add selects one more, Clear none.</summary>
   Public ReadOnly Property SelBookmarks() As GSelBookmarks
      Get
         Return New GSelBookmarks(List)
      End Get
   End Property

   ''' <summary>The grid drawn flat, as all lists of the suite.</summary>
   Public Shared Sub SetFlatStyle(ByVal Grid As C1TrueDBGrid)
      Grid.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
      Grid.ColumnHeadersBorderStyle = Windows.Forms.DataGridViewHeaderBorderStyle.Single
      Grid.EnableHeadersVisualStyles = False
   End Sub

   Public Class GSelBookmarks
      Implements IEnumerable
      Private ReadOnly Grid As C1TrueDBGrid

      Friend Sub New(ByVal Grid As C1TrueDBGrid)
         Me.Grid = Grid
      End Sub

      Public ReadOnly Property Count() As Integer
         Get
            Return Grid.SelectedRows.Count
         End Get
      End Property

      Public Sub Add(ByVal Bookmark As Object, Optional ByVal a As Object = Nothing, Optional ByVal b As Object = Nothing, Optional ByVal c As Object = Nothing)
         Dim i As Integer = CInt(Bookmark)
         If i >= 0 AndAlso i < Grid.Rows.Count Then Grid.Rows(i).Selected = True
      End Sub

      Public Sub Clear()
         Grid.ClearSelection()
      End Sub

      Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
         Dim rows As New List(Of Integer)
         For Each r As Windows.Forms.DataGridViewRow In Grid.SelectedRows
            rows.Add(r.Index)
         Next
         rows.Sort()
         Return rows.GetEnumerator()
      End Function
   End Class
End Class

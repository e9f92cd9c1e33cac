Imports C1.Win.C1TrueDBGrid

''' <summary>
''' A two-dimensional array of values (rows, columns) that a grid shows once bound: Value(row, col), Redim,
''' Insert and Delete of a row (dimension 1). Changes show at once in the bound grid.
''' </summary>
Public Class GXArray
   Private ReadOnly Table As New DataTable
   Private FirstRow As Integer
   Private FirstCol As Integer

   ''' <summary>Makes the array rows R0..R1 by columns C0..C1, keeping the values that still fit.</summary>
   Public Sub [ReDim](ByVal R0 As Integer, ByVal R1 As Integer, ByVal C0 As Integer, ByVal C1 As Integer)
      FirstRow = R0
      FirstCol = C0
      While Table.Columns.Count < C1 - C0 + 1
         Table.Columns.Add("C" & Table.Columns.Count, GetType(Object))
      End While
      While Table.Rows.Count > Math.Max(R1 - R0 + 1, 0)
         Table.Rows.RemoveAt(Table.Rows.Count - 1)
      End While
      While Table.Rows.Count < R1 - R0 + 1
         Table.Rows.Add(Table.NewRow())
      End While
   End Sub

   Default Public Property Value(ByVal Row As Integer, ByVal Col As Integer) As Object
      Get
         Dim v As Object = Table.Rows(Row - FirstRow)(Col - FirstCol)
         Return If(IsDBNull(v), Nothing, v)
      End Get
      Set(ByVal v As Object)
         Table.Rows(Row - FirstRow)(Col - FirstCol) = If(v Is Nothing, DBNull.Value, v)
      End Set
   End Property

   ''' <summary>Inserts an empty row before Index (Dimension 1 is the rows).</summary>
   Public Sub Insert(ByVal Dimension As Integer, ByVal Index As Integer)
      Table.Rows.InsertAt(Table.NewRow(), Index - FirstRow)
   End Sub

   ''' <summary>Removes the row Index (Dimension 1 is the rows).</summary>
   Public Sub Delete(ByVal Dimension As Integer, ByVal Index As Integer)
      Table.Rows.RemoveAt(Index - FirstRow)
   End Sub

   Public Sub BindToGrid(ByVal Grid As C1TrueDBGrid)
      Grid.DataSource = Table
   End Sub
End Class

''' <summary>
''' The rows of a query, read in order: EOF, MoveNext and rdoColumns(name).Value of the current row. A column
''' is found whatever the case of its name.
''' </summary>
Public Class GMDBResultSet
   Private Table As DataTable
   Private Position As Integer

   Public Sub New(ByVal Table As DataTable)
      Me.Table = Table
   End Sub

   Public ReadOnly Property RowCount As Integer
      Get
         Return Table.Rows.Count
      End Get
   End Property

   Public ReadOnly Property EOF As Boolean
      Get
         Return Position >= Table.Rows.Count
      End Get
   End Property

   Public Sub MoveNext()
      Position += 1
   End Sub

   Public ReadOnly Property rdoColumns(ByVal Name As String) As GMDBColumn
      Get
         Return New GMDBColumn(Table.Rows(Position)(Table.Columns(Name)))
      End Get
   End Property

   Public Sub Close()
      Table = New DataTable
   End Sub

   ''' <summary>The current row's values by column name (lower case), for copying into an object.</summary>
   Public ReadOnly Property CurrentRow As DataRow
      Get
         Return Table.Rows(Position)
      End Get
   End Property

   ''' <summary>All the rows, for a grid to show.</summary>
   Public ReadOnly Property DataTable As DataTable
      Get
         Return Table
      End Get
   End Property
End Class

''' <summary>One column of the current row.</summary>
Public Class GMDBColumn
   Public ReadOnly Value As Object

   Public Sub New(ByVal Value As Object)
      Me.Value = Value
   End Sub
End Class

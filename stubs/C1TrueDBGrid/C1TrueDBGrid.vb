' Stand-in for ComponentOne's C1.Win.C1TrueDBGrid (a commercial grid that can't be had here), written over
' WinForms' DataGridView: only the members that 006_GGImport's grids use. Bookmark and Row are the index of
' the current row in the bound DataTable; VisibleRows is the number of rows.
Option Strict Off
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1TrueDBGrid

    Public Enum AlignHorzEnum
        General
        Near
        Center
        Far
        Justify
    End Enum

    Public Enum MarqueeEnum
        DottedCellBorder
        SolidCellBorder
        HighlightCell
        HighlightRow
        HighlightRowRaiseCell
        NoMarquee
        FloatingEditor
        DottedRowBorder
    End Enum

    Public Enum MultiSelectEnum
        None
        Simple
        Extended
    End Enum

    Public Enum RowSizingEnum
        None
        AllRows
        IndividualRows
    End Enum

    Public Class RowColChangeEventArgs
        Inherits EventArgs
        Public LastRow As Integer
        Public LastCol As Integer
    End Class

    Public Class CancelEventArgs
        Inherits EventArgs
        Public Cancel As Boolean
    End Class

    Public Class ColEventArgs
        Inherits EventArgs
        Public ColIndex As Integer
        Public Sub New(ByVal ColIndex As Integer)
            Me.ColIndex = ColIndex
        End Sub
    End Class

    Public Class FetchCellStyleEventArgs
        Inherits EventArgs
        Public CellStyle As New Style
        Public Col As Integer
        Public Row As Integer
    End Class

    Public Class FetchRowStyleEventArgs
        Inherits EventArgs
        Public CellStyle As New Style
        Public Row As Integer
    End Class

    Public Class Style
        Public ForeColor As Color = Color.Empty
        Public BackColor As Color = Color.Empty
        Public HorizontalAlignment As AlignHorzEnum = AlignHorzEnum.General
        Public Sub Reset()
            ForeColor = Color.Empty
            BackColor = Color.Empty
        End Sub
    End Class

    Public Class ValueItem
        Public Value As Object
        Public DisplayValue As Object
    End Class

    Public Class ValueItems
        Public Translate As Boolean
        Public Validate As Boolean
        Public ReadOnly Values As New List(Of ValueItem)
    End Class

    Public Class GridPreviewInfo
        Public Location As Point
        Public Size As Size
        Public ZoomFactor As Double
    End Class

    Public Class GridPrintInfo
        Public PageSettings As Printing.PageSettings
    End Class

    ''' <summary>A data column: caption, bound field and the values of the current or a given row.</summary>
    Public Class C1DataColumn
        Friend Grid As C1TrueDBGrid
        Friend Index As Integer
        Private mCaption As String = ""
        Public DataField As String = ""
        Public ReadOnly ValueItems As New ValueItems

        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal value As String)
                mCaption = value
                Grid.ApplyLayout()
            End Set
        End Property

        ''' <summary>Stored value in the current row.</summary>
        Public Property Value() As Object
            Get
                Return Grid.CellValue(Grid.Bookmark, Index)
            End Get
            Set(ByVal v As Object)
                Grid.SetCellValue(Grid.Bookmark, Index, v)
            End Set
        End Property

        Public Property Text() As String
            Get
                Return CellText(Grid.Bookmark)
            End Get
            Set(ByVal v As String)
                Value = v
            End Set
        End Property

        ''' <summary>Displayed text of the row (through the value items when they translate).</summary>
        Public Function CellText(ByVal Row As Object) As String
            Return Translated(Grid.CellValue(CInt(Row), Index))
        End Function

        Friend Function Translated(ByVal v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If ValueItems.Translate Then
                For Each vi As ValueItem In ValueItems.Values
                    If CStr(vi.Value) = CStr(v) Then Return CStr(vi.DisplayValue)
                Next
            End If
            Return CStr(v)
        End Function
    End Class

    Public Class C1DataColumnCollection
        Private ReadOnly Grid As C1TrueDBGrid
        Private ReadOnly List As New List(Of C1DataColumn)
        Friend Sub New(ByVal Grid As C1TrueDBGrid)
            Me.Grid = Grid
        End Sub
        ''' <summary>Columns come into being when first named, as the grid's saved layout had them.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As C1DataColumn
            Get
                If TypeOf Index Is String Then
                    For Each c As C1DataColumn In List
                        If String.Compare(c.DataField, Index, True) = 0 OrElse String.Compare(c.Caption, Index, True) = 0 Then Return c
                    Next
                    Return Nothing
                End If
                While List.Count <= CInt(Index)
                    List.Add(New C1DataColumn With {.Grid = Grid, .Index = List.Count})
                End While
                Return List(CInt(Index))
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Public Class C1DisplayColumn
        Friend Grid As C1TrueDBGrid
        Private mWidth As Integer = 80
        Private mVisible As Boolean = True
        Public AllowSizing As Boolean = True
        Public FetchStyle As Boolean
        Public Locked As Boolean
        Public ReadOnly Style As New Style
        Public Property Width() As Integer
            Get
                Return mWidth
            End Get
            Set(ByVal value As Integer)
                mWidth = value
                Grid.ApplyLayout()
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                Grid.ApplyLayout()
            End Set
        End Property
    End Class

    Public Class C1DisplayColumnCollection
        Private ReadOnly Grid As C1TrueDBGrid
        Private ReadOnly List As New List(Of C1DisplayColumn)
        Friend Sub New(ByVal Grid As C1TrueDBGrid)
            Me.Grid = Grid
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Integer) As C1DisplayColumn
            Get
                While List.Count <= Index
                    List.Add(New C1DisplayColumn With {.Grid = Grid})
                End While
                Return List(Index)
            End Get
        End Property
    End Class

    Public Class Split
        Public ReadOnly DisplayColumns As C1DisplayColumnCollection
        Friend Sub New(ByVal Grid As C1TrueDBGrid)
            DisplayColumns = New C1DisplayColumnCollection(Grid)
        End Sub
    End Class

    Public Class SplitCollection
        Private ReadOnly First As Split
        Friend Sub New(ByVal Grid As C1TrueDBGrid)
            First = New Split(Grid)
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Split
            Get
                Return First
            End Get
        End Property
    End Class

    ''' <summary>The grid: binds to a DataTable (Columns(i) shows its field DataField, else its i-th field).</summary>
    Public Class C1TrueDBGrid
        Inherits DataGridView

        Public AllowColMove As Boolean
        Public AllowColSelect As Boolean
        Public AllowFilter As Boolean
        Public AllowRowSizing As RowSizingEnum
        Public AllowSort As Boolean
        Public CaptionHeight As Integer
        Public ExtendRightColumn As Boolean
        Public FetchRowStyles As Boolean
        Public GroupByCaption As String
        Public ReadOnly Images As New List(Of Image)
        Public MarqueeStyle As MarqueeEnum
        Public ReadOnly PreviewInfo As New GridPreviewInfo
        Public ReadOnly PrintInfo As New GridPrintInfo
        Public PropBag As String
        Public Shadows ReadOnly Columns As C1DataColumnCollection
        Public ReadOnly Splits As SplitCollection
        Private Table As DataTable
        Private Position As Integer
        Private mMultiSelect As MultiSelectEnum
        Private Loading As Boolean

        Public Event RowColChange(ByVal sender As Object, ByVal e As RowColChangeEventArgs)
        Public Event SelChange(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event HeadClick(ByVal sender As Object, ByVal e As ColEventArgs)
        Public Event FetchCellStyle(ByVal sender As Object, ByVal e As FetchCellStyleEventArgs)
        Public Event FetchRowStyle(ByVal sender As Object, ByVal e As FetchRowStyleEventArgs)
        Public Event AfterUpdate(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
            Columns = New C1DataColumnCollection(Me)
            Splits = New SplitCollection(Me)
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = MultiSelectEnum.None
            BackgroundColor = SystemColors.Window
            EditMode = DataGridViewEditMode.EditProgrammatically
        End Sub

        Public Property AllowUpdate() As Boolean
            Get
                Return EditMode <> DataGridViewEditMode.EditProgrammatically
            End Get
            Set(ByVal value As Boolean)
                EditMode = If(value, DataGridViewEditMode.EditOnKeystrokeOrF2, DataGridViewEditMode.EditProgrammatically)
                MyBase.ReadOnly = Not value
            End Set
        End Property

        Public Property AllowRowSelect() As Boolean
            Get
                Return SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End Get
            Set(ByVal value As Boolean)
                SelectionMode = If(value, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            End Set
        End Property

        Public Property RecordSelectors() As Boolean
            Get
                Return RowHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                RowHeadersVisible = value
            End Set
        End Property

        Public Property RowHeight() As Integer
            Get
                Return RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                RowTemplate.Height = Math.Max(value, 18)
            End Set
        End Property

        Public Shadows Property MultiSelect() As MultiSelectEnum
            Get
                Return mMultiSelect
            End Get
            Set(ByVal value As MultiSelectEnum)
                mMultiSelect = value
                MyBase.MultiSelect = value <> MultiSelectEnum.None
            End Set
        End Property

        ''' <summary>A DataTable (or DataView) to show.</summary>
        Public Shadows Property DataSource() As Object
            Get
                Return Table
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is DataView Then value = CType(value, DataView).Table
                Table = value
                Loading = True
                Try
                    MyBase.DataSource = Nothing
                    MyBase.Columns.Clear()
                    If Table IsNot Nothing Then
                        For i As Integer = 0 To Table.Columns.Count - 1
                            Dim c As C1DataColumn = Columns(i)
                            Dim g As New DataGridViewTextBoxColumn
                            g.DataPropertyName = If(c.DataField <> "" AndAlso Table.Columns.Contains(c.DataField), Table.Columns(c.DataField).ColumnName, Table.Columns(i).ColumnName)
                            g.SortMode = DataGridViewColumnSortMode.Programmatic
                            MyBase.Columns.Add(g)
                        Next
                        MyBase.DataSource = Table
                    End If
                    ApplyLayout()
                Finally
                    Loading = False
                End Try
                Position = 0
            End Set
        End Property

        Friend Sub ApplyLayout()
            For i As Integer = 0 To MyBase.Columns.Count - 1
                Dim g As DataGridViewColumn = MyBase.Columns(i)
                Dim d As C1DisplayColumn = Splits(0).DisplayColumns(i)
                g.HeaderText = Columns(i).Caption
                g.Width = Math.Max(d.Width, 5)
                g.Visible = d.Visible
                g.Resizable = If(d.AllowSizing, DataGridViewTriState.True, DataGridViewTriState.False)
                g.ReadOnly = d.Locked
                Select Case d.Style.HorizontalAlignment
                    Case AlignHorzEnum.Center : g.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case AlignHorzEnum.Far : g.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            Next
        End Sub

        Friend Function CellValue(ByVal Row As Integer, ByVal Col As Integer) As Object
            If Table Is Nothing OrElse Row < 0 OrElse Row >= Table.DefaultView.Count OrElse Col >= MyBase.Columns.Count Then Return Nothing
            Return Table.DefaultView(Row)(MyBase.Columns(Col).DataPropertyName)
        End Function

        Friend Sub SetCellValue(ByVal Row As Integer, ByVal Col As Integer, ByVal v As Object)
            If Table Is Nothing OrElse Row < 0 OrElse Row >= Table.DefaultView.Count Then Return
            Table.DefaultView(Row)(MyBase.Columns(Col).DataPropertyName) = If(v Is Nothing, DBNull.Value, v)
        End Sub

        ''' <summary>Number of rows of the bound table.</summary>
        Public ReadOnly Property VisibleRows() As Integer
            Get
                Return If(Table Is Nothing, 0, Table.DefaultView.Count)
            End Get
        End Property

        ''' <summary>Index of the current row; it may stand one past the last row after MoveNext.</summary>
        Public Property Bookmark() As Integer
            Get
                Return Position
            End Get
            Set(ByVal value As Integer)
                Position = value
                If value >= 0 AndAlso value < Rows.Count AndAlso Rows(value).Visible Then
                    Dim col As Integer = If(CurrentCell Is Nothing, FirstVisibleColumn(), CurrentCell.ColumnIndex)
                    If col >= 0 Then CurrentCell = Rows(value).Cells(col)
                End If
            End Set
        End Property

        Public Property Row() As Integer
            Get
                Return Position
            End Get
            Set(ByVal value As Integer)
                Bookmark = value
            End Set
        End Property

        Private Function FirstVisibleColumn() As Integer
            For i As Integer = 0 To MyBase.Columns.Count - 1
                If MyBase.Columns(i).Visible Then Return i
            Next
            Return -1
        End Function

        Public Sub MoveFirst()
            Bookmark = 0
        End Sub

        Public Sub MoveNext()
            Bookmark = Position + 1
        End Sub

        Public Sub MoveRelative(ByVal Offset As Integer, ByVal FromBookmark As Object)
            Bookmark = CInt(FromBookmark) + Offset
        End Sub

        ''' <summary>Once the grid is shown (after its form's Load), it takes its first row as the current one and says so.</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            BeginInvoke(New MethodInvoker(Sub() RaiseEvent RowColChange(Me, New RowColChangeEventArgs With {.LastRow = -1})))
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If Loading OrElse CurrentCell Is Nothing Then Return
            Dim last As Integer = Position
            Position = CurrentCell.RowIndex
            RaiseEvent RowColChange(Me, New RowColChangeEventArgs With {.LastRow = last})
        End Sub

        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            MyBase.OnSelectionChanged(e)
            If Not Loading Then RaiseEvent SelChange(Me, New CancelEventArgs)
        End Sub

        Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseClick(e)
            RaiseEvent HeadClick(Me, New ColEventArgs(e.ColumnIndex))
        End Sub

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellEndEdit(e)
            RaiseEvent AfterUpdate(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Shows value items' display values and asks the form for row and cell styles.</summary>
        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then Return
            Dim c As C1DataColumn = Columns(e.ColumnIndex)
            If c.ValueItems.Translate Then
                e.Value = c.Translated(e.Value)
                e.FormattingApplied = True
            End If
            If FetchRowStyles Then
                Dim r As New FetchRowStyleEventArgs With {.Row = e.RowIndex}
                RaiseEvent FetchRowStyle(Me, r)
                ApplyStyle(r.CellStyle, e.CellStyle)
            End If
            If Splits(0).DisplayColumns(e.ColumnIndex).FetchStyle Then
                Dim s As New FetchCellStyleEventArgs With {.Row = e.RowIndex, .Col = e.ColumnIndex}
                RaiseEvent FetchCellStyle(Me, s)
                ApplyStyle(s.CellStyle, e.CellStyle)
            End If
        End Sub

        ''' <summary>A display value typed or chosen in a translated column is stored as its value.</summary>
        Protected Overrides Sub OnCellParsing(ByVal e As DataGridViewCellParsingEventArgs)
            MyBase.OnCellParsing(e)
            Dim c As C1DataColumn = Columns(e.ColumnIndex)
            If c.ValueItems.Translate Then
                For Each vi As ValueItem In c.ValueItems.Values
                    If CStr(vi.DisplayValue) = CStr(e.Value) Then
                        e.Value = vi.Value
                        e.ParsingApplied = True
                    End If
                Next
            End If
        End Sub

        Private Shared Sub ApplyStyle(ByVal s As Style, ByVal c As DataGridViewCellStyle)
            If Not s.ForeColor.IsEmpty Then c.ForeColor = s.ForeColor
            If Not s.BackColor.IsEmpty Then c.BackColor = s.BackColor
        End Sub
    End Class
End Namespace

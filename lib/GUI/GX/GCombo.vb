Imports System.Windows.Forms

Namespace Global.GXCombo
   ''' <summary>
   ''' A combo box filled by a query (SQL on DSN): it shows the ListField column and BoundText is the
   ''' BoundColumn value of the choice (or the text typed when the list holds no such value).
   ''' </summary>
   Public Class GCombo
      Inherits ComboBox
      Implements System.ComponentModel.ISupportInitialize

      ''' <summary>
      ''' Raised when the selection changes and when typed text leaves nothing selected.
      ''' </summary>
      Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
      Public Tabul As Boolean
      Public TextProportion As Double
      Public VisibleText As Boolean = True
      Public UpperLower As Boolean
      Public Mask As String
      Private mDSN As String = ""
      Private mSQL As String = ""
      Private mListField As String = ""
      Private mBoundColumn As String = ""
      ''' <summary>
      ''' Values runs parallel to Items: entry i holds the bound value of list item i.
      ''' </summary>
      Private Values As New List(Of String)
      Private MDB As GBasic.GMDB

      Public Property DSN() As String
         Get
            Return mDSN
         End Get
         Set(ByVal value As String)
            mDSN = value
            ' A new DSN drops the old connection so that Fill opens one on the new DSN; the other
            ' setters keep the connection and only rerun the query.
            GConnectClose()
            Fill()
         End Set
      End Property

      Public Property SQL() As String
         Get
            Return mSQL
         End Get
         Set(ByVal value As String)
            mSQL = value
            ' Every setter refills, but Fill does nothing until both DSN and SQL are set, so the
            ' properties may be set in any order.
            Fill()
         End Set
      End Property

      Public Property ListField() As String
         Get
            Return mListField
         End Get
         Set(ByVal value As String)
            mListField = value
            Fill()
         End Set
      End Property

      Public Property BoundColumn() As String
         Get
            Return mBoundColumn
         End Get
         Set(ByVal value As String)
            mBoundColumn = value
            Fill()
         End Set
      End Property

      Private Sub Fill()
         Dim rs As GBasic.GMDBResultSet = Nothing
         ' The bound value is read before the lists are cleared, so the same choice is selected
         ' again after the refill when it is still listed.
         Dim bound As String = BoundText
         If String.IsNullOrEmpty(mDSN) OrElse String.IsNullOrEmpty(mSQL) Then Return
         If MDB Is Nothing Then
            MDB = New GBasic.GMDB
            If Not MDB.Init(mDSN) Then
               ' A failed connection is dropped, so the next Fill tries again instead of using it.
               MDB = Nothing
               Return
            End If
         End If
         If Not MDB.ExecuteQueryWithResultNoNbr(mSQL, rs) Then Return
         Dim t As DataTable = rs.DataTable
         ' Without a usable BoundColumn the first column is bound. Without a usable ListField the
         ' second column is shown, or the first when there is only one, since Math.Min(1, 1 - 1)
         ' gives 0. For columns Code, Label with neither set, Code is bound and Label is shown.
         Dim vi As Integer = If(mBoundColumn <> "" AndAlso t.Columns.Contains(mBoundColumn), t.Columns.IndexOf(mBoundColumn), 0)
         Dim li As Integer = If(mListField <> "" AndAlso t.Columns.Contains(mListField), t.Columns.IndexOf(mListField), Math.Min(1, t.Columns.Count - 1))
         Items.Clear()
         Values.Clear()
         For Each r As DataRow In t.Rows
            ' NULL becomes "", and trailing spaces of padded columns are trimmed from both values
            ' and texts.
            Values.Add(RTrim(CStr(If(IsDBNull(r(vi)), "", r(vi)))))
            Items.Add(RTrim(CStr(If(IsDBNull(r(li)), "", r(li)))))
         Next
         BoundText = bound
      End Sub

      Public Property BoundText() As String
         Get
            If SelectedIndex >= 0 AndAlso SelectedIndex < Values.Count Then Return Values(SelectedIndex)
            Return Text
         End Get
         Set(ByVal value As String)
            ' IndexOf takes the first match, so with duplicate bound values the first row wins;
            ' Nothing is searched as "".
            Dim i As Integer = Values.IndexOf(If(value, ""))
            SelectedIndex = i
            ' With no match the selection is cleared; an editable combo then shows the value as
            ' typed text, while a DropDownList stays blank.
            If i < 0 AndAlso DropDownStyle <> ComboBoxStyle.DropDownList Then Text = value
         End Set
      End Property

      Public Shadows Property MaxLength() As Short
         Get
            ' The clamp keeps CShort from overflowing when the base length exceeds Short.MaxValue.
            Return CShort(Math.Min(MyBase.MaxLength, Short.MaxValue))
         End Get
         Set(ByVal value As Short)
            MyBase.MaxLength = value
         End Set
      End Property

      Public Property GEnabled() As Boolean
         Get
            Return Enabled
         End Get
         Set(ByVal value As Boolean)
            Enabled = value
         End Set
      End Property

      Public Property FontSize() As Single
         Get
            Return Font.Size
         End Get
         Set(ByVal value As Single)
            ' A font's size cannot be changed in place, so a new font is built with the same
            ' family and style.
            Font = New Drawing.Font(Font.FontFamily, value, Font.Style)
         End Set
      End Property

      ''' <summary>Closes the connection of the list.</summary>
      Public Sub GConnectClose()
         If MDB IsNot Nothing Then MDB.Dispose()
         MDB = Nothing
      End Sub

      Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
         ' Only typed characters are upper-cased; text set in code or pasted is left as it is.
         If UpperLower Then e.KeyChar = Char.ToUpper(e.KeyChar)
         MyBase.OnKeyPress(e)
      End Sub

      Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
         MyBase.OnSelectedIndexChanged(e)
         RaiseEvent Change(Me, EventArgs.Empty)
      End Sub

      Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
         MyBase.OnTextChanged(e)
         ' Choosing an item also changes the text, but the selection event has already raised
         ' Change, so this raises it only for text that matches no selection.
         If SelectedIndex < 0 Then RaiseEvent Change(Me, EventArgs.Empty)
      End Sub

      ''' <summary>The designer's initialisation brackets; the control needs nothing done there.</summary>
      Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
      End Sub
   End Class
End Namespace

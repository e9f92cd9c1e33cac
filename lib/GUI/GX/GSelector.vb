Imports System.Windows.Forms

Namespace Global.GXSelector
   ''' <summary>
   ''' A code field with the label that the query (SQL on DSN) gives for it (row whose CodeField is the code,
   ''' its LabelField) and a button that the form answers (ButtonClick) to choose a code.
   ''' </summary>
   Public Class GSelector
      Inherits UserControl
      Implements System.ComponentModel.ISupportInitialize

      ''' <summary>
      ''' Raised after the label has been refreshed for the new code.
      ''' </summary>
      Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
      Public Event ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
      ''' <summary>
      ''' Raised by a double click on either the code box or the label.
      ''' </summary>
      Public Shadows Event DblClick(ByVal sender As Object, ByVal e As EventArgs)
      Public Tabul As Boolean
      Public Mask As String
      ''' <summary>
      ''' Applies only to keys typed into the code box; a code set through Code keeps its case.
      ''' </summary>
      Public CodeUpperLower As Boolean
      Private ReadOnly txtCode As New TextBox
      Private ReadOnly lblLabel As New Label
      Private ReadOnly cmdButton As New Button
      Private mDSN As String = ""
      Private mSQL As String = ""
      Private mCodeField As String = ""
      Private mLabelField As String = ""
      Private mCodeProportion As Double = 14
      Private mButtonProportion As Double = 8
      ''' <summary>
      ''' Opened at the first lookup and kept for later ones until GConnectClose runs or a new DSN
      ''' is set.
      ''' </summary>
      Private MDB As GBasic.GMDB

      ''' <summary>
      ''' Builds the three child controls and passes their events on as this control's own events.
      ''' </summary>
      Public Sub New()
         lblLabel.AutoEllipsis = True
         lblLabel.TextAlign = Drawing.ContentAlignment.MiddleLeft
         Controls.AddRange(New Control() {txtCode, lblLabel, cmdButton})
         ' Each code edit refreshes the label first, so Change handlers read the label for the new
         ' code.
         AddHandler txtCode.TextChanged, Sub()
                                            RefreshLabel()
                                            RaiseEvent Change(Me, EventArgs.Empty)
                                         End Sub
         AddHandler txtCode.KeyPress, Sub(s, e) If CodeUpperLower Then e.KeyChar = Char.ToUpper(e.KeyChar)
         AddHandler txtCode.DoubleClick, Sub() RaiseEvent DblClick(Me, EventArgs.Empty)
         AddHandler lblLabel.DoubleClick, Sub() RaiseEvent DblClick(Me, EventArgs.Empty)
         AddHandler cmdButton.Click, Sub() RaiseEvent ButtonClick(Me, EventArgs.Empty)
      End Sub

      Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
         MyBase.OnLayout(e)
         ' Proportions are percentages of Width, with the code's proportion doubled. For example,
         ' Width 300 gives a unit of 3, so a code proportion of 14 gives 84 px and a button
         ' proportion of 8 gives 24 px.
         Dim unit As Double = Width / 100.0
         Dim codeW As Integer = If(txtCode.Visible, CInt(mCodeProportion * unit * 2), 0)
         ' A visible button is at least 24 px wide; a hidden code box or button takes no width.
         Dim buttonW As Integer = If(cmdButton.Visible, Math.Max(CInt(mButtonProportion * unit), 24), 0)
         txtCode.SetBounds(0, 0, codeW, Height)
         ' The button is at least 20 px high, and as high as the code box when that is taller.
         cmdButton.SetBounds(Width - buttonW, 0, buttonW, Math.Max(txtCode.Height, 20))
         ' The label fills the gap, with 3 px on each side and a width never below 0; with the
         ' numbers above it starts at 87 and is 186 wide.
         lblLabel.SetBounds(codeW + 3, 0, Math.Max(Width - codeW - buttonW - 6, 0), txtCode.Height)
      End Sub

      Public Property Code() As String
         Get
            Return txtCode.Text
         End Get
         Set(ByVal value As String)
            ' Setting the text runs the TextChanged handler, so the label is refreshed and Change
            ' is raised.
            txtCode.Text = value
         End Set
      End Property

      Public Property DSN() As String
         Get
            Return mDSN
         End Get
         Set(ByVal value As String)
            mDSN = value
            ' The open connection belongs to the old DSN, so it is closed here and the next lookup
            ' opens one on the new DSN.
            GConnectClose()
            RefreshLabel()
         End Set
      End Property

      Public Property SQL() As String
         Get
            Return mSQL
         End Get
         Set(ByVal value As String)
            mSQL = value
            ' SQL, CodeField and LabelField each re-query at once. Until all four settings and a
            ' code are present, the label stays blank.
            RefreshLabel()
         End Set
      End Property

      Public Property CodeField() As String
         Get
            Return mCodeField
         End Get
         Set(ByVal value As String)
            mCodeField = value
            RefreshLabel()
         End Set
      End Property

      Public Property LabelField() As String
         Get
            Return mLabelField
         End Get
         Set(ByVal value As String)
            mLabelField = value
            RefreshLabel()
         End Set
      End Property

      ''' <summary>Shows the label of the code; an unknown code shows none.</summary>
      Private Sub RefreshLabel()
         Dim rs As GBasic.GMDBResultSet = Nothing
         ' Cleared first, so every early exit, a failed query and an unknown code all leave no
         ' label.
         lblLabel.Text = ""
         If mDSN = "" OrElse mSQL = "" OrElse mCodeField = "" OrElse mLabelField = "" OrElse txtCode.Text = "" Then Return
         If MDB Is Nothing Then
            MDB = New GBasic.GMDB
            ' A failed Init leaves MDB as Nothing, so the next refresh tries to connect again.
            If Not MDB.Init(mDSN) Then
               MDB = Nothing
               Return
            End If
         End If
         ' The whole query runs each time, and its rows are scanned in turn for the code.
         If Not MDB.ExecuteQueryWithResultNoNbr(mSQL, rs) Then Return
         While Not rs.EOF
            ' Trailing spaces are ignored on both sides, so a column value "AB  " matches the code
            ' "AB"; letter case and leading spaces still count.
            If RTrim(CStr(rs.rdoColumns(mCodeField).Value)) = RTrim(txtCode.Text) Then
               ' The first matching row wins; a null label shows as blank.
               lblLabel.Text = CStr(If(IsDBNull(rs.rdoColumns(mLabelField).Value), "", rs.rdoColumns(mLabelField).Value))
               Return
            End If
            rs.MoveNext()
         End While
      End Sub

      Public Sub GConnectClose()
         ' Disposes the connection if one is open; the next lookup then opens a new one.
         If MDB IsNot Nothing Then MDB.Dispose()
         MDB = Nothing
      End Sub

      Public Property MaxLength() As Short
         Get
            ' Clamped to Short's range, as the text box's limit can be larger.
            Return CShort(Math.Min(txtCode.MaxLength, Short.MaxValue))
         End Get
         Set(ByVal value As Short)
            ' 0 or less sets the text box's limit to 32767.
            txtCode.MaxLength = If(value <= 0, 32767, value)
         End Set
      End Property

      Public Property CodeVisible() As Boolean
         Get
            Return txtCode.Visible
         End Get
         Set(ByVal value As Boolean)
            txtCode.Visible = value
         End Set
      End Property

      Public Property CodeProportion() As Double
         Get
            Return mCodeProportion
         End Get
         Set(ByVal value As Double)
            mCodeProportion = value
            ' Lays out again at once so the new proportion shows.
            PerformLayout()
         End Set
      End Property

      Public Property ButtonProportion() As Double
         Get
            Return mButtonProportion
         End Get
         Set(ByVal value As Double)
            mButtonProportion = value
            ' Lays out again at once so the new button width shows.
            PerformLayout()
         End Set
      End Property

      Public Property ButtonCaption() As String
         Get
            Return cmdButton.Text
         End Get
         Set(ByVal value As String)
            cmdButton.Text = value
         End Set
      End Property

      Public Property ButtonEnabled() As Boolean
         Get
            Return cmdButton.Enabled
         End Get
         Set(ByVal value As Boolean)
            cmdButton.Enabled = value
         End Set
      End Property

      Public Property ButtonVisible() As Boolean
         Get
            Return cmdButton.Visible
         End Get
         Set(ByVal value As Boolean)
            cmdButton.Visible = value
         End Set
      End Property

      Public Property ButtonFont() As Drawing.Font
         Get
            Return cmdButton.Font
         End Get
         Set(ByVal value As Drawing.Font)
            cmdButton.Font = value
         End Set
      End Property

      Public Property ButtonPicture() As Drawing.Image
         Get
            Return cmdButton.Image
         End Get
         Set(ByVal value As Drawing.Image)
            cmdButton.Image = value
         End Set
      End Property

      ''' <summary>The designer's initialisation brackets; the control needs nothing done there.</summary>
      Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
      End Sub
   End Class
End Namespace

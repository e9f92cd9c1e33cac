Imports System.Windows.Forms

Namespace Global.GXECombo
   ''' <summary>
   ''' A drop-down list of the texts of one group (Domain) of a message file (DatabaseName): BoundText is the id
   ''' chosen. CodeLimit ("Code IN (1,2)") keeps only those ids; OrderBy "Label ..." sorts by text.
   ''' </summary>
   Public Class GECombo
      Inherits ComboBox
      Implements System.ComponentModel.ISupportInitialize

      ''' <summary>
      ''' Raised after each selection change, whether the user picks an entry or code sets
      ''' BoundText.
      ''' </summary>
      Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
      Public Language As Object
      ''' <summary>
      ''' Read only by Fill, like OrderBy and CodeLimit, so changing any of them takes effect at the
      ''' next set of DatabaseName or Domain, not at once.
      ''' </summary>
      Public EmptyAllowed As Boolean
      Public OrderBy As String = ""
      Public CodeLimit As String = ""
      Private mDatabaseName As String = ""
      Private mDomain As String = ""
      ''' <summary>
      ''' Ids in the order of Items: Items(i) shows the text of id Codes(i), which is how BoundText
      ''' turns the selected index into an id.
      ''' </summary>
      Private Codes As New List(Of String)

      Public Sub New()
         DropDownStyle = ComboBoxStyle.DropDownList
      End Sub

      Public Property DatabaseName() As String
         Get
            Return mDatabaseName
         End Get
         Set(ByVal value As String)
            mDatabaseName = value
            ' Each set refills. Setting DatabaseName and then Domain fills twice, and the first
            ' fill returns an empty list while Domain is still blank.
            Fill()
         End Set
      End Property

      Public Property Domain() As String
         Get
            Return mDomain
         End Get
         Set(ByVal value As String)
            mDomain = value
            Fill()
         End Set
      End Property

      Private Sub Fill()
         ' The id chosen before the refill, restored at the end so the choice survives when that
         ' id is still listed.
         Dim bound As String = BoundText
         Dim msg As New GBasic.GMMessage, m As New GBasic.GMessage, found As Boolean
         Dim texts As New List(Of KeyValuePair(Of String, String))
         Dim limit As New List(Of String)
         ' Every run of digits with an optional leading minus becomes an allowed id, so "Code IN
         ' (1,-2)" allows 1 and -2. With no digits in CodeLimit, every id is kept.
         For Each x As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(CodeLimit, "-?\d+")
            limit.Add(x.Value)
         Next
         ' Cleared before the checks below, so a missing file or a blank Domain leaves an empty
         ' list.
         Items.Clear()
         Codes.Clear()
         ' Backslashes become the platform's separator only for the existence check; Init is given
         ' the path as it was set.
         If String.IsNullOrEmpty(mDatabaseName) OrElse mDomain = "" OrElse Not IO.File.Exists(mDatabaseName.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Return
         msg.Init(mDatabaseName)
         ' Domain must be numeric text, as CInt throws on anything else. FindFirstMessage and
         ' FindNextMessage then walk the group until no message is found.
         found = msg.FindFirstMessage(CInt(mDomain), m)
         While found
            ' CStr(m.Code) is compared as text with the ids taken from CodeLimit.
            If limit.Count = 0 OrElse limit.Contains(CStr(m.Code)) Then texts.Add(New KeyValuePair(Of String, String)(CStr(m.Code), m.Message))
            found = msg.FindNextMessage(m)
         End While
         ' Sorted only when OrderBy starts with "Label", in any letter case; otherwise the texts
         ' keep the file's order.
         If OrderBy.StartsWith("Label", StringComparison.OrdinalIgnoreCase) Then texts.Sort(Function(a, b) String.Compare(a.Value, b.Value))
         ' Inserted after sorting so the blank entry stays first; its id "" is what BoundText
         ' reports for it.
         If EmptyAllowed Then texts.Insert(0, New KeyValuePair(Of String, String)("", ""))
         For Each kv In texts
            Codes.Add(kv.Key)
            Me.Items.Add(kv.Value)
         Next
         ' An id that is no longer listed gives IndexOf -1, and so no selection.
         BoundText = bound
      End Sub

      ''' <summary>The id of the chosen text; "" when none.</summary>
      Public Property BoundText() As String
         Get
            ' No selection, or an index beyond Codes, reads as "".
            Return If(SelectedIndex >= 0 AndAlso SelectedIndex < Codes.Count, Codes(SelectedIndex), "")
         End Get
         Set(ByVal value As String)
            ' Nothing is taken as "", which picks the blank entry when EmptyAllowed and clears the
            ' selection otherwise.
            SelectedIndex = Codes.IndexOf(If(value, ""))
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
            ' Builds a new Font with the same family and style, since a Font's size can't be
            ' changed in place.
            Font = New Drawing.Font(Font.FontFamily, value, Font.Style)
         End Set
      End Property

      ''' <summary>Ends the use of the list's source; the message file is read at each fill, so nothing stays open.</summary>
      Public Sub GConnectClose()
      End Sub

      Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
         MyBase.OnSelectedIndexChanged(e)
         ' Raised after the base handling, so handlers already see the new SelectedIndex and
         ' BoundText.
         RaiseEvent Change(Me, EventArgs.Empty)
      End Sub

      ''' <summary>The designer's initialisation brackets; the control needs nothing done there.</summary>
      Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
      End Sub
   End Class
End Namespace

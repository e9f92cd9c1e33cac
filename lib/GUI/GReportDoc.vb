Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' A report to show: its file, connection, parameters ("Name;Value;TRUE"), formulas ("Name='text'") and titles.
''' Setting Action to 1 runs it into a window.
''' </summary>
Public Class GReportDoc
   Public ReportFileName As String = ""
   Public Connect As String = ""
   Public ReportTitle As String = ""
   Public WindowTitle As String = ""
   Public WindowState As FormWindowState = FormWindowState.Normal
   Public Destination As GReportViewer.DestinationEnum
   ''' <summary>
   ''' Only the values of both dictionaries are used, in enumeration order; the integer keys just
   ''' let callers replace an entry.
   ''' </summary>
   Public FFormulas As New Dictionary(Of Integer, String)
   Public ParameterFields As New Dictionary(Of Integer, String)

   Public Sub Reset()
      FFormulas.Clear()
      ParameterFields.Clear()
      ReportTitle = ""
      WindowTitle = ""
   End Sub

   ''' <summary>
   ''' Only the value 1 does anything; any other value is ignored.
   ''' </summary>
   Public WriteOnly Property Action() As Integer
      Set(ByVal value As Integer)
         If value = 1 Then Run()
      End Set
   End Property

   Private Sub Run()
      Dim doc As New ReportDocument
      Dim header As New Text.StringBuilder
      Dim rows As DataTable
      Try
         ' Backslashes become the platform separator, so paths written with '\' also load where
         ' '/' is the separator.
         doc.Load(ReportFileName.Replace("\"c, IO.Path.DirectorySeparatorChar))
         For Each p As String In ParameterFields.Values
            ' Only the name and value parts are used, so a trailing ";TRUE" is ignored; an entry
            ' without ';' fails here and is reported by the catch below.
            Dim parts() As String = p.Split(";"c)
            doc.SetParameterValue(parts(0), parts(1))
         Next
         For Each f As String In FFormulas.Values
            ' The text after the first '=' loses its outer quotes and doubled quotes collapse:
            ' "Title='It''s'" gives formula Title the text It's.
            Dim eq As Integer = f.IndexOf("="c)
            doc.DataDefinition.FormulaFields(f.Substring(0, eq)).Text = f.Substring(eq + 1).Trim("'"c).Replace("''", "'")
         Next
         doc.SummaryInfo.ReportTitle = ReportTitle
         rows = doc.GetRows(Connect)
      Catch ex As Exception
         ' Any failure from loading to fetching rows is shown with the window title as caption,
         ' and no window opens.
         MsgBox(ex.Message, MsgBoxStyle.Exclamation, WindowTitle)
         Return
      End Try
      header.AppendLine(ReportTitle)
      For Each f As FormulaFieldDefinition In doc.DataDefinition.FormulaFields
         ' The header is the report title followed by the text of every formula named FRHNow… or
         ' FRHEdit…, in the report's formula order.
         If f.Name.StartsWith("FRHNow") OrElse f.Name.StartsWith("FRHEdit") Then header.AppendLine(f.Text)
      Next
      Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .DataSource = rows, .AllowUserToAddRows = False}
      ' A column named after a formula takes the formula's text as its heading.
      AddHandler grid.DataBindingComplete, Sub()
                                              ' This runs after binding has created the columns;
                                              ' names match regardless of case.
                                              For Each c As DataGridViewColumn In grid.Columns
                                                 For Each f As FormulaFieldDefinition In doc.DataDefinition.FormulaFields
                                                    If String.Equals(f.Name, c.Name, StringComparison.OrdinalIgnoreCase) Then c.HeaderText = f.Text
                                                 Next
                                              Next
                                           End Sub
      Dim title As New Label With {.Dock = DockStyle.Top, .Height = 60, .Text = header.ToString()}
      Dim f2 As New Form With {.Text = WindowTitle, .WindowState = WindowState, .Size = New Drawing.Size(800, 500)}
      f2.Controls.Add(grid)
      ' The grid is added before the title: docking places the later-added title at the top first,
      ' and the grid fills what remains.
      f2.Controls.Add(title)
      ' The window is modal, so Run returns only once the user closes it.
      f2.ShowDialog()
   End Sub
End Class

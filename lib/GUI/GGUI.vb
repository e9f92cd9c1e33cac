Imports System.Windows.Forms

''' <summary>Helpers of the user interface shared by the programs.</summary>
Public Class GGUI
   ''' <summary>The icon embedded in the assembly as a resource whose name ends with IconName.</summary>
   Public Shared Function LoadIconFromAssembly(ByVal IconName As String, ByVal Source As System.Reflection.Assembly) As System.Drawing.Icon
      For Each name As String In Source.GetManifestResourceNames()
         If name.EndsWith(IconName, StringComparison.OrdinalIgnoreCase) Then
            Using s As IO.Stream = Source.GetManifestResourceStream(name)
               Return New System.Drawing.Icon(s)
            End Using
         End If
      Next
      Return Nothing
   End Function

   Public Translator As New GTranslator
   ''' <summary>Ready once the common words (GUI.msg) can be read.</summary>
   Public Function Init() As Boolean
      Return Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.OK) <> ""
   End Function

   ''' <summary>Marks the label of a field red while its value is not valid; returns the validity.</summary>
   Public Function IsFieldValid(ByVal Valid As Boolean, ByVal Label As Control) As Boolean
      If Label IsNot Nothing Then Label.ForeColor = If(Valid, Drawing.SystemColors.ControlText, Drawing.Color.Red)
      Return Valid
   End Function

   ''' <summary>True when the text is a full date (dd/mm/yyyy in the current culture).</summary>
   Public Function IsDateFieldValid(ByVal Text As String) As Boolean
      Dim d As Date
      Return Date.TryParse(Text, d)
   End Function

   ''' <summary>Enables a field and shows it greyed when disabled.</summary>
   Public Sub SetEnabled(ByVal Field As Control, ByVal Enabled As Boolean)
      Field.Enabled = Enabled
      Field.BackColor = If(Enabled, Drawing.SystemColors.Window, Drawing.SystemColors.Control)
   End Sub

   Public Sub SetFocus(ByVal Field As Control)
      If Field.CanFocus Then Field.Focus()
   End Sub

   ''' <summary>Shows the last error (if any) and ends the error handling of a screen's event.</summary>
   Public Sub EndError(ByVal Level As Integer)
      If Err.Number <> 0 Then
         MsgBox(Err.Description, MsgBoxStyle.Exclamation)
         Err.Clear()
      End If
   End Sub

   ''' <summary>Asks for a day between StartDate and EndDate; Canceled tells whether the user gave up.</summary>
   Public Sub ShowDay(ByVal StartDate As Object, ByVal EndDate As Object, ByRef Day As GBasic.GBDate, ByRef Canceled As GBasic.GBBoolean)
      Using f As New Form, cal As New MonthCalendar, ok As New Button, cancel As New Button
         Dim first As New GBasic.GBDate, last As New GBasic.GBDate
         first.Value = If(TypeOf StartDate Is GBasic.GBDate, CType(StartDate, GBasic.GBDate).Value, CDate(StartDate))
         last.Value = If(TypeOf EndDate Is GBasic.GBDate, CType(EndDate, GBasic.GBDate).Value, CDate(EndDate))
         If first.Value <> Date.MinValue Then cal.MinDate = first.Value
         If last.Value <> Date.MinValue AndAlso last.Value >= cal.MinDate Then cal.MaxDate = last.Value
         cal.MaxSelectionCount = 1
         ok.Text = Translator.GetCleanMessage(Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EMsgOK))
         cancel.Text = Translator.GetCleanMessage(Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EMsgCancel))
         ok.DialogResult = DialogResult.OK
         cancel.DialogResult = DialogResult.Cancel
         ok.SetBounds(10, 175, 80, 25)
         cancel.SetBounds(100, 175, 80, 25)
         f.Controls.AddRange(New Control() {cal, ok, cancel})
         f.AcceptButton = ok
         f.CancelButton = cancel
         f.FormBorderStyle = FormBorderStyle.FixedDialog
         f.StartPosition = FormStartPosition.CenterParent
         f.ClientSize = New Drawing.Size(Math.Max(cal.Width, 190), 210)
         Canceled.Value = (f.ShowDialog() <> DialogResult.OK)
         If Not Canceled.Value Then Day.Value = cal.SelectionStart.Date
      End Using
   End Sub

   ''' <summary>
   ''' Lists what still uses the object (the texts of Items). With nothing listed, or when EnableDelete allows it,
   ''' the user confirms the delete (OK); otherwise the list is only shown and the answer is Cancel.
   ''' </summary>
   Public Function ShowDeleteList(ByVal List As GDeleteList, ByVal Items As Collection) As DialogResult
      If Items Is Nothing OrElse Items.Count = 0 Then Return DialogResult.OK
      Using f As New Form, lst As New ListBox, ok As New Button, cancel As New Button
         For Each s As Object In Items
            lst.Items.Add(CStr(s))
         Next
         f.Text = List.ObjectCode
         lst.SetBounds(10, 10, 380, 200)
         ok.Text = Translator.GetCleanMessage(Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGDelete))
         cancel.Text = Translator.GetCleanMessage(Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EMsgCancel))
         ok.DialogResult = DialogResult.OK
         cancel.DialogResult = DialogResult.Cancel
         ok.Enabled = List.EnableDelete
         ok.SetBounds(230, 220, 75, 25)
         cancel.SetBounds(315, 220, 75, 25)
         f.Controls.AddRange(New Control() {lst, ok, cancel})
         f.CancelButton = cancel
         f.FormBorderStyle = FormBorderStyle.FixedDialog
         f.StartPosition = FormStartPosition.CenterParent
         f.ClientSize = New Drawing.Size(400, 255)
         Return f.ShowDialog()
      End Using
   End Function

   ''' <summary>Asks for a folder, starting at Path; "" when the user gives up.</summary>
   Public Shared Function ShowFolders(ByVal Path As String, Optional ByVal Owner As Object = Nothing) As String
      Using d As New FolderBrowserDialog
         d.SelectedPath = Path
         If d.ShowDialog() <> DialogResult.OK Then Return ""
         Return d.SelectedPath
      End Using
   End Function
End Class

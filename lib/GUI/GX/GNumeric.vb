Imports System.Windows.Forms

Namespace Global.GXNumeric
   ''' <summary>A number field: digits only (a leading minus when Negative), empty only when GAllowEmpty.</summary>
   Public Class GNumeric
      Inherits TextBox
      Implements System.ComponentModel.ISupportInitialize

      ''' <summary>
      ''' Carries the text as it was when the change was raised.
      ''' </summary>
      Public Class ChangeEventArgs
         Inherits EventArgs
         Public Text As String
      End Class

      Public Shadows Event Change(ByVal sender As Object, ByVal e As ChangeEventArgs)
      Public Negative As Boolean
      Public GAllowEmpty As Boolean
      Public ViewFormat As String = ""

      Public Sub New()
         TextAlign = HorizontalAlignment.Right
         ' Starts at "0" so a new field is never empty.
         Text = "0"
      End Sub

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
            Font = New Drawing.Font(Font.FontFamily, value, Font.Style)
         End Set
      End Property

      Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
         ' The current culture's decimal separator, such as "." or ",".
         Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
         ' Keeps control keys, digits, a minus typed at the start when Negative, and one decimal
         ' separator; any other key is dropped.
         If Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse (Negative AndAlso e.KeyChar = "-"c AndAlso SelectionStart = 0) OrElse (e.KeyChar.ToString() = sep AndAlso Not Text.Contains(sep))) Then e.Handled = True
         MyBase.OnKeyPress(e)
      End Sub

      Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
         MyBase.OnTextChanged(e)
         ' A new ChangeEventArgs is built for each change and holds the current text.
         RaiseEvent Change(Me, New ChangeEventArgs With {.Text = Text})
      End Sub

      Protected Overrides Sub OnLeave(ByVal e As EventArgs)
         ' An empty field becomes "0" on leaving unless GAllowEmpty is set; this raises Change
         ' like any other edit.
         If Text = "" AndAlso Not GAllowEmpty Then Text = "0"
         MyBase.OnLeave(e)
      End Sub

      ''' <summary>The designer's initialisation brackets; the control needs nothing done there.</summary>
      Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
      End Sub
   End Class
End Namespace

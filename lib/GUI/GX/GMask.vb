Imports System.Windows.Forms

Namespace Global.GXMask
   ''' <summary>A text field with an input mask (# digit, A letter or digit...), upper case when UpperLower.</summary>
   Public Class GMask
      Inherits MaskedTextBox

      Public Shadows Event Change(ByVal sender As Object, ByVal e As EventArgs)
      Public UpperLower As Boolean

      Public Sub New()
         TextMaskFormat = MaskFormat.IncludeLiterals
         PromptChar = " "c
      End Sub

      Public Property GEnabled() As Boolean
         Get
            Return Enabled
         End Get
         Set(ByVal value As Boolean)
            Enabled = value
         End Set
      End Property

      Public Shadows Property Mask() As String
         Get
            Return MyBase.Mask
         End Get
         Set(ByVal value As String)
            MyBase.Mask = If(value, "")
         End Set
      End Property

      Public Property PromptInclude() As Boolean
         Get
            Return TextMaskFormat = MaskFormat.IncludePromptAndLiterals
         End Get
         Set(ByVal value As Boolean)
            TextMaskFormat = If(value, MaskFormat.IncludePromptAndLiterals, MaskFormat.IncludeLiterals)
         End Set
      End Property

      Public Shadows Property PasswordChar() As String
         Get
            Return If(MyBase.PasswordChar = ChrW(0), "", CStr(MyBase.PasswordChar))
         End Get
         Set(ByVal value As String)
            MyBase.PasswordChar = If(String.IsNullOrEmpty(value), ChrW(0), value(0))
         End Set
      End Property

      Public Shadows Property BorderStyle() As Short
         Get
            Return If(MyBase.BorderStyle = Windows.Forms.BorderStyle.None, 0S, 1S)
         End Get
         Set(ByVal value As Short)
            MyBase.BorderStyle = If(value = 0, Windows.Forms.BorderStyle.None, Windows.Forms.BorderStyle.Fixed3D)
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

      Public Property FontBold() As Boolean
         Get
            Return Font.Bold
         End Get
         Set(ByVal value As Boolean)
            Font = New Drawing.Font(Font, If(value, Drawing.FontStyle.Bold, Drawing.FontStyle.Regular))
         End Set
      End Property

      ''' <summary>The text typed, without the blanks the mask leaves.</summary>
      Public Overrides Property Text() As String
         Get
            Return MyBase.Text.TrimEnd()
         End Get
         Set(ByVal value As String)
            MyBase.Text = value
         End Set
      End Property

      Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
         If UpperLower Then e.KeyChar = Char.ToUpper(e.KeyChar)
         MyBase.OnKeyPress(e)
      End Sub

      Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
         MyBase.OnTextChanged(e)
         RaiseEvent Change(Me, EventArgs.Empty)
      End Sub
   End Class
End Namespace

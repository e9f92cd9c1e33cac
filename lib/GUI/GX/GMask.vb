Imports System.Windows.Forms

Namespace Global.GXMask
   ''' <summary>
   ''' A text field with an input mask: # a digit, A or a a letter or digit, ? a letter, &amp; or C any character;
   ''' other mask characters are literals, written as the user reaches them. Upper case when UpperLower.
   ''' </summary>
   Public Class GMask
      Inherits TextBox
      Implements System.ComponentModel.ISupportInitialize

      Public Shadows Event Change(ByVal sender As Object, ByVal e As EventArgs)
      Public UpperLower As Boolean
      Public PromptInclude As Boolean
      Private mMask As String = ""

      Public Property GEnabled() As Boolean
         Get
            Return Enabled
         End Get
         Set(ByVal value As Boolean)
            Enabled = value
         End Set
      End Property

      Public Property Mask() As String
         Get
            Return mMask
         End Get
         Set(ByVal value As String)
            ' Nothing becomes "". A mask also sets MaxLength to its length; clearing the mask
            ' leaves MaxLength as it was.
            mMask = If(value, "")
            If mMask <> "" Then MyBase.MaxLength = mMask.Length
         End Set
      End Property

      ''' <summary>The most characters typed; 0 is no limit but the mask's.</summary>
      Public Shadows Property MaxLength() As Integer
         Get
            Return MyBase.MaxLength
         End Get
         Set(ByVal value As Integer)
            ' 0 or less falls back to the mask's length, or to 32767 without a mask; for example,
            ' mask "##-##" with 0 gives 5.
            MyBase.MaxLength = If(value > 0, value, If(mMask <> "", mMask.Length, 32767))
         End Set
      End Property

      Public Shadows Property PasswordChar() As String
         Get
            ' ChrW(0) is the base's "no password character", shown here as "". The setter keeps
            ' only the first character, so "*x" gives '*'.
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
            ' 0 means no border and any other number means Fixed3D, so the getter reports every
            ' bordered style as 1.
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
            ' The whole style becomes Bold or Regular, so italic or underline is dropped.
            Font = New Drawing.Font(Font, If(value, Drawing.FontStyle.Bold, Drawing.FontStyle.Regular))
         End Set
      End Property

      Private Shared Function Fits(ByVal m As Char, ByVal c As Char) As Boolean
         Select Case m
            Case "#"c : Return Char.IsDigit(c)
            Case "A"c, "a"c : Return Char.IsLetterOrDigit(c)
            Case "?"c : Return Char.IsLetter(c)
            ' & and C, as well as any literal, accept any character.
            Case Else : Return True
         End Select
      End Function

      Private Shared Function IsPlaceholder(ByVal m As Char) As Boolean
         ' These are the placeholders; every other mask character is a literal.
         Return "#Aa?&C".IndexOf(m) >= 0
      End Function

      Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
         ' Upper-cased before the mask check, so ? and A test the converted character.
         If UpperLower Then e.KeyChar = Char.ToUpper(e.KeyChar)
         ' Control keys such as backspace pass untouched, as every key does when there is no mask.
         If mMask <> "" AndAlso Not Char.IsControl(e.KeyChar) Then
            ' The caret's position is used as the mask position, so the text before the caret must
            ' already follow the mask.
            Dim p As Integer = SelectionStart
            ' Writes each literal from the caret on, stopping at a placeholder or at a literal
            ' equal to the typed key. Example: mask "##-##", text "12", caret 2, key '3' inserts
            ' "-", p becomes 3, and '#' accepts '3', giving "12-3".
            While p < mMask.Length AndAlso Not IsPlaceholder(mMask(p)) AndAlso e.KeyChar <> mMask(p)
               ' SelectedText inserts at the caret and moves the caret past the literal.
               SelectedText = mMask(p)
               p += 1
            End While
            ' A key past the mask's end, or one that doesn't fit its placeholder, is dropped;
            ' literals already written stay.
            If p >= mMask.Length OrElse Not Fits(mMask(p), e.KeyChar) Then e.Handled = True
         End If
         MyBase.OnKeyPress(e)
      End Sub

      Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
         MyBase.OnTextChanged(e)
         ' Raised on every text change, including each literal that OnKeyPress inserts.
         RaiseEvent Change(Me, EventArgs.Empty)
      End Sub

      ''' <summary>The designer's initialisation brackets; the control needs nothing done there.</summary>
      Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
      End Sub
   End Class
End Namespace

' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library is not to be had here;
' Mono does not ship it): only the members that 006_GGImport calls, with the VB6 meaning of their arguments.
Option Strict Off
Imports System.Text
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        ''' <summary>
        ''' Fixed at 15 twips per pixel, which is the value at 96 DPI. The real VB6 compatibility
        ''' library works out twips per pixel from the screen's resolution, so the four conversions
        ''' below give different results from it on screens with other DPI settings.
        ''' </summary>
        Private Const TwipsPerPixel As Single = 15

        ''' <summary>VB6 Format: "n" is minutes and "m" is months except next to hours or seconds; numbers as in VB.</summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If Style = "" Then Return CStr(Expression)
            If Text.RegularExpressions.Regex.IsMatch(Style, "[yYdDhHnNsS]|[mM]{1,2}") AndAlso Not Text.RegularExpressions.Regex.IsMatch(Style, "^[0#.,]+$") Then
                Dim d As Date
                If TypeOf Expression Is Date Then
                    d = Expression
                ElseIf IsNumeric(Expression) Then
                    d = Date.FromOADate(CDbl(Expression))
                Else
                    d = CDate(Expression)
                End If
                Return d.ToString(DateStyle(Style))
            End If
            If TypeOf Expression Is String AndAlso IsNumeric(Expression) Then Expression = CDbl(Expression)
            Return Strings.Format(Expression, Style)
        End Function

        Private Function DateStyle(ByVal Style As String) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            Dim lastWasHour As Boolean = False
            While i < Style.Length
                Dim c As Char = Char.ToLower(Style(i))
                Dim n As Integer = 1
                While i + n < Style.Length AndAlso Char.ToLower(Style(i + n)) = c
                    n += 1
                End While
                Select Case c
                    Case "y"c : sb.Append(New String("y"c, n)) : lastWasHour = False
                    Case "d"c : sb.Append(New String("d"c, n)) : lastWasHour = False
                    Case "h"c : sb.Append(New String("H"c, n)) : lastWasHour = True
                    Case "n"c : sb.Append(New String("m"c, n)) : lastWasHour = False
                    Case "s"c : sb.Append(New String("s"c, n)) : lastWasHour = False
                    Case "m"c
                        Dim rest As String = Style.Substring(i + n).TrimStart(":"c, " "c)
                        If lastWasHour OrElse rest.StartsWith("s", StringComparison.OrdinalIgnoreCase) Then
                            sb.Append(New String("m"c, n))
                        Else
                            sb.Append(New String("M"c, n))
                        End If
                        lastWasHour = False
                    Case Else
                        If Char.IsLetter(c) Then sb.Append("'"c).Append(Style, i, n).Append("'"c) Else sb.Append("\"c).Append(Style(i)) : n = 1
                End Select
                i += n
            End While
            Return sb.ToString()
        End Function

        ''' <summary>Makes the button the default (Enter) button of its form.</summary>
        Public Sub SetDefault(ByVal btn As Button, ByVal Value As Boolean)
            Dim f As Form = btn.FindForm()
            If f Is Nothing Then Return
            If Value Then
                f.AcceptButton = btn
            ElseIf f.AcceptButton Is btn Then
                f.AcceptButton = Nothing
            End If
        End Sub

        Public Function TwipsToPixelsX(ByVal X As Double) As Single
            Return CSng(X / TwipsPerPixel)
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Single
            Return CSng(Y / TwipsPerPixel)
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Single
            Return CSng(X * TwipsPerPixel)
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Single
            Return CSng(Y * TwipsPerPixel)
        End Function

        ''' <summary>Text of the item at Index of a ListBox or ComboBox.</summary>
        Public Function GetItemString(ByVal LB As Object, ByVal Index As Integer) As String
            Return LB.GetItemText(LB.Items(Index))
        End Function
    End Module
End Namespace

''' <summary>A number value and its reading from text written in a given culture.</summary>
Public Class GBDouble
   Public Value As Double

   ''' <summary>The number in s, read with the culture's separators (the current culture when empty).</summary>
   Public Shared Function StringToDouble(ByVal s As String, ByVal CultureName As String) As Double
      Dim c As Globalization.CultureInfo = If(String.IsNullOrEmpty(CultureName), Globalization.CultureInfo.CurrentCulture, New Globalization.CultureInfo(CultureName))
      Return Double.Parse(s.Trim(), Globalization.NumberStyles.Any, c)
   End Function
End Class

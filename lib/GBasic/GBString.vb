''' <summary>A string value with its SQL literal forms; an empty value is NULL in SQL.</summary>
Public Class GBString
   Public Value As String

   Public Sub New()
   End Sub

   Public Sub New(ByVal Value As String)
      Me.Value = Value
   End Sub

   Public Shared Function VBtoSQL(ByVal Value As String) As String
      If String.IsNullOrEmpty(Value) Then Return "NULL"
      Return "'" & Value.Replace("'", "''") & "'"
   End Function

   Public Function VBtoSQL() As String
      Return VBtoSQL(Value)
   End Function

   ''' <summary>The comparison with this value for a WHERE clause: "='x'", or " IS NULL" when empty.</summary>
   Public Function VBtoSQLEgal() As String
      If String.IsNullOrEmpty(Value) Then Return " IS NULL"
      Return "=" & VBtoSQL(Value)
   End Function

   ''' <summary>The comparison that excludes this value: "<>'x'", or " IS NOT NULL" when empty.</summary>
   Public Function VBtoSQLDiff() As String
      If String.IsNullOrEmpty(Value) Then Return " IS NOT NULL"
      Return "<>" & VBtoSQL(Value)
   End Function

   ''' <summary>Reads a text column (trailing blanks of fixed-width columns removed); NULL is "".</summary>
   Public Sub SQLToVB(ByVal Column As Object, Optional ByVal BaseType As EBaseType = EBaseType.SQLServer)
      Value = If(Column Is Nothing OrElse IsDBNull(Column), "", RTrim(CStr(Column)))
   End Sub

   ''' <summary>
   ''' Splits the value at the first Separator: Before gets the text before it, After the text after it. Without
   ''' the separator, Before gets the whole value and After "".
   ''' </summary>
   Public Sub Separate(ByVal Separator As String, ByRef Before As String, ByRef After As String, Optional ByVal Compare As CompareMethod = CompareMethod.Binary)
      Dim i As Integer = If(String.IsNullOrEmpty(Separator), 0, InStr(1, Value, Separator, Compare))
      If i = 0 Then
         Before = Value
         After = ""
      Else
         Before = Left(Value, i - 1)
         After = Mid(Value, i + Len(Separator))
      End If
   End Sub

   ''' <summary>Splits the value after Length characters: Before gets them, After the rest.</summary>
   Public Sub Cut(ByVal Length As Integer, ByRef Before As String, ByRef After As String)
      Before = Left(Value, Length)
      After = If(Len(Value) > Length, Mid(Value, Length + 1), "")
   End Sub

   ''' <summary>Replaces every Find in the value by ReplaceWith.</summary>
   Public Sub Replace(ByVal Find As String, ByVal ReplaceWith As String, Optional ByVal Compare As CompareMethod = CompareMethod.Binary)
      If Not String.IsNullOrEmpty(Value) AndAlso Not String.IsNullOrEmpty(Find) Then Value = Strings.Replace(Value, Find, ReplaceWith, 1, -1, Compare)
   End Sub

   ''' <summary>The value written into a report formula between single quotes.</summary>
   Public Function VBtoCR() As String
      Return If(Value, "").Replace("'", "''")
   End Function

   Public Overrides Function ToString() As String
      Return Value
   End Function
End Class

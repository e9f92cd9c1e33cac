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
End Class

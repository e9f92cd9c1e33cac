''' <summary>A date value with its SQL literal forms; an unset date (Date.MinValue) is NULL in SQL.</summary>
Public Class GBDate
   Public Value As Date

   Public Sub New()
   End Sub

   Public Sub New(ByVal Value As Date)
      Me.Value = Value
   End Sub

   Private Function Literal(ByVal BaseType As EBaseType, ByVal SqlServerFormat As String, ByVal IsoFormat As String) As String
      If Value = Date.MinValue Then Return "NULL"
      Return "'" & Value.ToString(If(BaseType = EBaseType.SQLServer, SqlServerFormat, IsoFormat), Globalization.CultureInfo.InvariantCulture) & "'"
   End Function

   Public Function DateVBtoSQL(ByVal BaseType As EBaseType) As String
      Return Literal(BaseType, "yyyyMMdd", "yyyy-MM-dd")
   End Function

   Public Function DateTimeVBtoSQL(ByVal BaseType As EBaseType) As String
      Return Literal(BaseType, "yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss")
   End Function
End Class

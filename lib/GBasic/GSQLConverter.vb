''' <summary>SQL expressions written for the database behind a connection.</summary>
Public Class GSQLConverter
   ''' <summary>The expression converting a column to text.</summary>
   Public Function GCStr(ByVal BaseType As EBaseType, ByVal Column As String) As String
      If BaseType = EBaseType.PostgreSQL Then Return "CAST(" & Column & " AS varchar)"
      Return "CONVERT(varchar, " & Column & ")"
   End Function
End Class

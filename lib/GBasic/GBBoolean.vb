''' <summary>A boolean value with its SQL literal (1 or 0) and its reading from a column.</summary>
Public Class GBBoolean
   Public Value As Boolean

   Public Function VBtoSQL(Optional ByVal BaseType As EBaseType = EBaseType.SQLServer) As String
      Return If(Value, "1", "0")
   End Function

   ''' <summary>Reads a bit, boolean, number or text column; NULL is False.</summary>
   Public Sub SQLToVB(ByVal Column As Object, Optional ByVal BaseType As EBaseType = EBaseType.SQLServer)
      If Column Is Nothing OrElse IsDBNull(Column) Then
         Value = False
      ElseIf TypeOf Column Is String Then
         Dim s As String = CStr(Column).Trim().ToLowerInvariant()
         Value = (s = "1" OrElse s = "true" OrElse s = "t" OrElse s = "-1")
      Else
         Value = CBool(Column)
      End If
   End Sub
End Class

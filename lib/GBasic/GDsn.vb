''' <summary>
''' An ODBC data source, saved into the odbc.ini file that the ODBCINI environment variable names. The
''' driver and port of a new DSN are those of the file's first DSN.
''' </summary>
Public Class GDsn
   Private Name As String
   Private Server As String
   Private Database As String

   Public Sub InitSQLServer(ByVal Name As String, ByVal Server As String, ByVal Database As String)
      Me.Name = Name
      Me.Server = Server
      Me.Database = Database
   End Sub

   Public Function Save(ByVal bSystem As Boolean) As Boolean
      Dim ini As New GConfig
      Dim path As String = Environment.GetEnvironmentVariable("ODBCINI")
      If String.IsNullOrEmpty(path) OrElse ini.Init(path) = False Then
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEFile, "ODBCINI does not name the odbc.ini file")
         Return False
      End If
      Dim count As Short, names() As String = Nothing, values() As String = Nothing, first As String = Nothing
      For Each line As String In File.ReadAllLines(path)
         If line.Trim().StartsWith("[") Then first = line.Trim().Trim("["c, "]"c) : Exit For
      Next
      If first IsNot Nothing AndAlso ini.ReadSection(Name, count, names, values) = False Then
         ini.ReadSection(first, count, names, values)
         For i As Integer = 0 To count - 1
            If ini.WriteString(Name, names(i), values(i)) = False Then Return False
         Next
      End If
      Return ini.WriteString(Name, "Servername", Server) AndAlso ini.WriteString(Name, "Database", Database)
   End Function
End Class

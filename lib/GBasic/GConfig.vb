''' <summary>
''' Reads and writes an ini file: [Section] headers, Key=Value lines, ';' comments. Names are found whatever
''' their case. A Read* call returns False and leaves the default in the value when the key is missing.
''' </summary>
Public Class GConfig
   Private FileName As String = ""
   Private Lines As New List(Of String)

   Public Function Init(ByVal strFileName As String) As Boolean
      FileName = strFileName
      Lines.Clear()
      If Not File.Exists(FileName) Then
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEFile, "Ini file not found: " & FileName)
         Return False
      End If
      Lines.AddRange(File.ReadAllLines(FileName))
      Return True
   End Function

   Private Shared Function SectionOf(ByVal line As String) As String
      line = line.Trim()
      If line.StartsWith("[") AndAlso line.EndsWith("]") Then Return line.Substring(1, line.Length - 2).Trim()
      Return Nothing
   End Function

   ''' <summary>Index of the section's header line, or -1.</summary>
   Private Function FindSection(ByVal Section As String) As Integer
      For i As Integer = 0 To Lines.Count - 1
         If String.Equals(SectionOf(Lines(i)), Section, StringComparison.OrdinalIgnoreCase) Then Return i
      Next
      Return -1
   End Function

   ''' <summary>The Key=Value lines of a section, as (line index, key, value).</summary>
   Private Iterator Function Entries(ByVal Section As String) As IEnumerable(Of Tuple(Of Integer, String, String))
      Dim start As Integer = FindSection(Section)
      If start < 0 Then Return
      For i As Integer = start + 1 To Lines.Count - 1
         If SectionOf(Lines(i)) IsNot Nothing Then Return
         Dim line As String = Lines(i).Trim()
         Dim eq As Integer = line.IndexOf("="c)
         If line.StartsWith(";") OrElse eq <= 0 Then Continue For
         Yield Tuple.Create(i, line.Substring(0, eq).Trim(), line.Substring(eq + 1).Trim())
      Next
   End Function

   Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByRef Value As String) As Boolean
      For Each e In Entries(Section)
         If String.Equals(e.Item2, Key, StringComparison.OrdinalIgnoreCase) Then
            Value = e.Item3
            Return True
         End If
      Next
      Value = DefaultValue
      Return False
   End Function

   Public Function ReadInteger(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Short, ByRef Value As Short) As Boolean
      Dim s As String = Nothing
      Value = DefaultValue
      If ReadString(Section, Key, "", s) = False OrElse Not Short.TryParse(s, Value) Then
         Value = DefaultValue
         Return False
      End If
      Return True
   End Function

   Public Function ReadLong(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Integer, ByRef Value As Integer) As Boolean
      Dim s As String = Nothing
      If ReadString(Section, Key, "", s) = False OrElse Not Integer.TryParse(s, Value) Then
         Value = DefaultValue
         Return False
      End If
      Return True
   End Function

   ''' <summary>True, Yes, On or a non-zero number read as True; False, No, Off or 0 as False.</summary>
   Public Function ReadBoolean(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Boolean, ByRef Value As Boolean) As Boolean
      Dim s As String = Nothing
      Value = DefaultValue
      If ReadString(Section, Key, "", s) = False Then Return False
      Select Case s.ToLowerInvariant()
         Case "true", "yes", "on" : Value = True
         Case "false", "no", "off" : Value = False
         Case Else
            Dim n As Integer
            If Not Integer.TryParse(s, n) Then Return False
            Value = (n <> 0)
      End Select
      Return True
   End Function

   ''' <summary>All the keys and values of a section, in file order; False when the section is missing.</summary>
   Public Function ReadSection(ByVal Section As String, ByRef Count As Short, ByRef Keys() As String, ByRef Values() As String) As Boolean
      If FindSection(Section) < 0 Then
         Count = 0
         Return False
      End If
      Dim k As New List(Of String), v As New List(Of String)
      For Each e In Entries(Section)
         k.Add(e.Item2)
         v.Add(e.Item3)
      Next
      Count = CShort(k.Count)
      Keys = k.ToArray()
      Values = v.ToArray()
      Return True
   End Function

   ''' <summary>Sets Key=Value in the section (added when missing) and saves the file.</summary>
   Public Function WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
      Dim line As String = Key & "=" & Value
      Dim last As Integer = FindSection(Section)
      If last < 0 Then
         Lines.Add("[" & Section & "]")
         Lines.Add(line)
      Else
         Dim found As Boolean = False
         For Each e In Entries(Section)
            last = e.Item1
            If String.Equals(e.Item2, Key, StringComparison.OrdinalIgnoreCase) Then
               Lines(e.Item1) = line
               found = True
               Exit For
            End If
         Next
         If Not found Then Lines.Insert(last + 1, line)
      End If
      Try
         File.WriteAllLines(FileName, Lines)
      Catch ex As Exception
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function

   ''' <summary>ReadString that, with bWarn False, reports nothing more than its result.</summary>
   Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByRef Value As String, ByVal bWarn As Boolean) As Boolean
      Return ReadString(Section, Key, DefaultValue, Value)
   End Function

   Public Sub New()
   End Sub

   ''' <summary>Opens the ini file; with bCreate a missing file starts empty and the first Write creates it.</summary>
   Public Sub New(ByVal strFileName As String, ByVal bCreate As Boolean)
      If bCreate AndAlso Not File.Exists(strFileName) Then
         FileName = strFileName
      Else
         Init(strFileName)
      End If
   End Sub

   ''' <summary>Writes the version of the program that writes the file, [Version] Version=.</summary>
   Public Function WriteCurrentVersion() As Boolean
      Return WriteString("Version", "Version", GetType(GConfig).Assembly.GetName().Version.ToString())
   End Function

   Public Function WriteBoolean(ByVal Section As String, ByVal Key As String, ByRef Value As Boolean) As Boolean
      Return WriteString(Section, Key, If(Value, "1", "0"))
   End Function
End Class

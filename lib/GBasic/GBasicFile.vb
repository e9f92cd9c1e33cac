''' <summary>A file named by Path: its name, prefix (name without extension), copy and delete.</summary>
Public Class GBasicFile
   Public Path As String = ""

   ''' <summary>
   ''' Backslashes become slashes first, so a path with either separator gives its name, e.g.
   ''' "dir\a.txt" gives "a.txt" and prefix "a".
   ''' </summary>
   Public Function GetName() As String
      Return IO.Path.GetFileName(Path.Replace("\"c, "/"c))
   End Function

   Public Function GetPrefix() As String
      Return IO.Path.GetFileNameWithoutExtension(Path.Replace("\"c, "/"c))
   End Function

   ''' <summary>True when the file can be read; otherwise the error tells why.</summary>
   Public Function IsAccessible() As Boolean
      Try
         ' Opening and closing at once tests read access without keeping the file open; any
         ' failure goes into the shared error of GBGlobal.GB and gives False.
         File.OpenRead(GGBasic.LocalPath(Path)).Dispose()
      Catch ex As Exception
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function

   Public Function Copy(ByVal Destination As String, ByVal Overwrite As Boolean) As Boolean
      Try
         File.Copy(GGBasic.LocalPath(Path), GGBasic.LocalPath(Destination), Overwrite)
      Catch ex As Exception
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function

   Public Function Delete() As Boolean
      Try
         ' A missing file counts as deleted and returns True; only a failing delete sets the
         ' error.
         If File.Exists(GGBasic.LocalPath(Path)) Then File.Delete(GGBasic.LocalPath(Path))
      Catch ex As Exception
         GBGlobal.GB.Error.SetError(ErrEnumeration.gDEFile, ex.Message)
         Return False
      End Try
      Return True
   End Function
End Class

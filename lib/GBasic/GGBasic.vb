''' <summary>
''' Paths and the last error shared by the GBasic objects. The paths come from the environment variable
''' SUITE_RUNTIME, the folder holding ini\ and the message files.
''' </summary>
Public Class GGBasic
   Public GPath As String = ""
   Public G7Path As String = ""
   Public GLocalPath As String = ""
   Public [Error] As New GError

   Public Function Init(ByVal bWithPath As Boolean) As Boolean
      Dim root As String = Environment.GetEnvironmentVariable("SUITE_RUNTIME")
      If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then
         [Error].SetError(ErrEnumeration.gDEFile, "SUITE_RUNTIME does not name the runtime folder")
         Return False
      End If
      root = root.TrimEnd("/"c, "\"c)
      GPath = root
      G7Path = root
      GLocalPath = root
      Return True
   End Function

   ''' <summary>Splits a full path into its folder (without the last separator) and its file name.</summary>
   Public Sub AnalyzePath(ByVal Path As String, ByRef FilePath As String, ByRef FileName As String)
      Dim i As Integer = Math.Max(Path.LastIndexOf("\"c), Path.LastIndexOf("/"c))
      FilePath = If(i >= 0, Path.Substring(0, i), "")
      FileName = Path.Substring(i + 1)
   End Sub
End Class

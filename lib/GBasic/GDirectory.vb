''' <summary>Lists the files or sub-folders of the folder Root, one by one (FindFirst..., then FindNext...).</summary>
Public Class GDirectory
   Public Root As String = ""
   ''' <summary>
   ''' Holds the bare names, sorted, of the last FindFirst call; Position is the next index handed
   ''' out. Files and sub-folders share them, so a new FindFirst of either kind restarts the walk.
   ''' </summary>
   Private Found As String()
   Private Position As Integer

   Private Function NextOne(ByRef Name As String) As Boolean
      ' Before any FindFirst call Found is Nothing, so a FindNext then ends at once instead of
      ' failing.
      If Found Is Nothing OrElse Position >= Found.Length Then
         Name = ""
         Return False
      End If
      Name = Found(Position)
      Position += 1
      Return True
   End Function

   ''' <summary>The first file matching Pattern; Nothing when there is none.</summary>
   Public Function FindFirstFile(ByVal Pattern As String) As GBasicFile
      ' A missing Root gives an empty list, so the result is then Nothing rather than an
      ' exception.
      Found = If(Directory.Exists(GGBasic.LocalPath(Root)), Directory.GetFiles(GGBasic.LocalPath(Root), Pattern), New String() {})
      Array.Sort(Found)
      For i As Integer = 0 To Found.Length - 1
         Found(i) = IO.Path.GetFileName(Found(i))
      Next
      Position = 0
      Return FindNextFile()
   End Function

   Public Function FindNextFile() As GBasicFile
      Dim n As String = ""
      If Not NextOne(n) Then Return Nothing
      ' The path joins Root and the name with '\', as Root is written.
      Return New GBasicFile With {.Path = Root & "\" & n}
   End Function

   Public Function FindFirstSubDirectoryWithoutPath(ByRef Name As String) As Boolean
      Found = If(Directory.Exists(GGBasic.LocalPath(Root)), Directory.GetDirectories(GGBasic.LocalPath(Root)), New String() {})
      Array.Sort(Found)
      For i As Integer = 0 To Found.Length - 1
         Found(i) = IO.Path.GetFileName(Found(i))
      Next
      Position = 0
      Return NextOne(Name)
   End Function

   Public Function FindNextSubDirectoryWithoutPath(ByRef Name As String) As Boolean
      Return NextOne(Name)
   End Function
End Class

''' <summary>Helpers of the user interface shared by the programs.</summary>
Public Class GGUI
   ''' <summary>The icon embedded in the assembly as a resource whose name ends with IconName.</summary>
   Public Shared Function LoadIconFromAssembly(ByVal IconName As String, ByVal Source As System.Reflection.Assembly) As System.Drawing.Icon
      For Each name As String In Source.GetManifestResourceNames()
         If name.EndsWith(IconName, StringComparison.OrdinalIgnoreCase) Then
            Using s As IO.Stream = Source.GetManifestResourceStream(name)
               Return New System.Drawing.Icon(s)
            End Using
         End If
      Next
      Return Nothing
   End Function

   ''' <summary>Asks for a folder, starting at Path; "" when the user gives up.</summary>
   Public Shared Function ShowFolders(ByVal Path As String, Optional ByVal Owner As Object = Nothing) As String
      Using d As New System.Windows.Forms.FolderBrowserDialog
         d.SelectedPath = Path
         If d.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return ""
         Return d.SelectedPath
      End Using
   End Function
End Class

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
End Class

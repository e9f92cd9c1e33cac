''' <summary>
''' The texts of an application: a plain text file of [group] sections holding id=text lines, both numbers.
''' </summary>
Public Class GMMessage
   Private Messages As New GConfig

   Public Function Init(ByVal strFileName As String) As Boolean
      Return Messages.Init(strFileName)
   End Function

   ''' <summary>The text of the id in the group, or "" when the file holds none.</summary>
   Public Function FindMessage(ByVal Group As Integer, ByVal Id As Integer) As String
      Dim text As String = Nothing
      Messages.ReadString(CStr(Group), CStr(Id), "", text)
      Return text
   End Function
End Class

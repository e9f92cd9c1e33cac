''' <summary>
''' The texts of an application: a plain text file of [group] sections holding id=text lines, both numbers.
''' </summary>
Public Class GMMessage
   Private Messages As New GConfig

   Public Function Init(ByVal strFileName As String) As Boolean
      Source = strFileName
      Return Messages.Init(strFileName)
   End Function

   ''' <summary>The text of the id in the group, or "" when the file holds none.</summary>
   Public Function FindMessage(ByVal Group As Integer, ByVal Id As Integer) As String
      Dim text As String = Nothing
      Messages.ReadString(CStr(Group), CStr(Id), "", text)
      Return text
   End Function

   ''' <summary>The message file read.</summary>
   Public Source As String = ""
   Private Ids() As String
   Private Texts() As String
   Private Position As Integer

   ''' <summary>The first text of a group (in file order) into Message; False when the group holds none.</summary>
   Public Function FindFirstMessage(ByVal Group As Integer, ByRef Message As GMessage) As Boolean
      Dim n As Short
      Ids = Nothing
      Texts = Nothing
      Position = 0
      If Not Messages.ReadSection(CStr(Group), n, Ids, Texts) OrElse n = 0 Then Ids = New String() {}
      Return FindNextMessage(Message)
   End Function

   Public Function FindNextMessage(ByRef Message As GMessage) As Boolean
      If Ids Is Nothing OrElse Position >= Ids.Length Then Return False
      If Message Is Nothing Then Message = New GMessage
      Message.Code = CInt(Ids(Position))
      Message.Message = Texts(Position)
      Position += 1
      Return True
   End Function
End Class

''' <summary>One text of a message file: its id and text, as FindFirstMessage/FindNextMessage give them.</summary>
Public Class GMessage
   Public Code As Integer
   Public Message As String = ""

   ''' <summary>Groups of texts that several applications' message files hold under the same number.</summary>
   Public Enum EMessageType
      EMTDayType = 40
   End Enum
End Class

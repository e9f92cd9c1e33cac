''' <summary>Enumerations of the user interface library.</summary>
Public Class GDeclaration
   ''' <summary>Ids of the global texts in group 1 of msg\GUI.msg.</summary>
   Public Enum EGGUIDglobalMessages
      OK
      Cancel
      CmdClear
      Success
      Failed
   End Enum
End Class

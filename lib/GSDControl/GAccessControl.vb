''' <summary>The access-control systems a cash desk works with.</summary>
Public Class GAccessControl
   Public Enum AccessControlTypeEnum
      AccessNone = 0
      AccessNAC = 1
      Access370 = 2
      AccessHSH2 = 3
   End Enum
End Class

''' <summary>The access-control systems a cash desk works with.</summary>
Public Class GAccessControl
   Public Enum AccessControlTypeEnum
      AccessNone = 0
      AccessNAC = 1
      Access370 = 2
      AccessHSH2 = 3
   End Enum

   ''' <summary>The flags with which the Bll RF reader reads a data carrier's directory.</summary>
   Public Shared Function GetBllReadFlags() As TorvoZo.Oss.Devices.Bll4.ReadFlags
      Return TorvoZo.Oss.Devices.Bll4.ReadFlags.NoOptionSelected
   End Function
End Class

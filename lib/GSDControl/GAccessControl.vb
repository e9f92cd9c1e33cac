''' <summary>What the access-control components ask of the ticket devices.</summary>
Public Class GAccessControl
   ''' <summary>The flags with which the Bll RF reader reads a data carrier's directory.</summary>
   Public Shared Function GetBllReadFlags() As TorvoZo.Oss.Devices.Bll4.ReadFlags
      Return TorvoZo.Oss.Devices.Bll4.ReadFlags.NoOptionSelected
   End Function
End Class

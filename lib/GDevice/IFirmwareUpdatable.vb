''' <summary>
''' A device driver that can load a firmware file into its device.
''' </summary>
Public Interface IFirmwareUpdatable
    Function UpdateFirmware(ByVal firmware As GFirmwareUpdate) As Boolean
End Interface

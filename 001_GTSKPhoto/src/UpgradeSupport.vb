''' <summary>
''' Holds shared default instances of GBGlobal and GGPLApplication used throughout the program.
''' </summary>
Friend Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication
End Module

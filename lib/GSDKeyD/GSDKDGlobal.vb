''' <summary>
''' Global references of the SIPASS desk-device library.
''' </summary>
Public Class GSDKDGlobal
    Public GSDKD As New GGSDKeyD()
End Class

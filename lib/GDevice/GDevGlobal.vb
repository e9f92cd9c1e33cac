''' <summary>
''' Global references of the device library.
''' </summary>
Public Class GDevGlobal
    Public GDev As New GGDevice()
End Class

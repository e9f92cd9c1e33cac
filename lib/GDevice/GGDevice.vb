''' <summary>
''' The device library's root object.
''' </summary>
Public Class GGDevice
End Class

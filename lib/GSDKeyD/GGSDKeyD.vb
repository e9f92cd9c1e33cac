''' <summary>
''' The SIPASS desk-device library's root object.
''' </summary>
Public Class GGSDKeyD
End Class

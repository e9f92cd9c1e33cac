''' <summary>
''' A firmware file to load into a device; its name without extension is the firmware version.
''' </summary>
Public Class GFirmwareUpdate
    Public ReadOnly FileName As String
    Public ReadOnly Version As String
    Public ReadOnly Image As Byte()

    Public Sub New(ByVal fileName As String)
        Me.FileName = fileName
        Version = IO.Path.GetFileNameWithoutExtension(fileName)
        Image = IO.File.ReadAllBytes(fileName)
    End Sub
End Class

Public Class GPrinterType
    Public ReadOnly Code As GDeclaration.EPrinterType
    Public ReadOnly Label As String

    Public Sub New(ByVal code As GDeclaration.EPrinterType, ByVal label As String)
        Me.Code = code
        Me.Label = label
    End Sub

    ''' <summary>
    ''' Folder holding the firmware files of this printer type.
    ''' </summary>
    Public Function GetFirmwareUpdateDirectory() As String
        Return IO.Path.Combine(IO.Path.Combine(GBasic.GBGlobal.GB.GPath, "firmware"), Code.ToString())
    End Function
End Class

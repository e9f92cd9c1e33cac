''' <summary>The model of a ticket printer.</summary>
Public Class GPrinterType
  Public Code As GDeclaration.EPrinterType
  Public Label As String = ""

  Public Sub New(ByVal Code As GDeclaration.EPrinterType, ByVal Label As String)
    Me.Code = Code
    Me.Label = Label
  End Sub

  ''' <summary>Folder holding the firmware files of this printer type.</summary>
  Public Function GetFirmwareUpdateDirectory() As String
    Return IO.Path.Combine(IO.Path.Combine(GBasic.GBGlobal.GB.GPath, "firmware"), Code.ToString())
  End Function
End Class

''' <summary>The model of a ticket printer.</summary>
Public Class GPrinterType
  Public Code As GDeclaration.EPrinterType
  Public Label As String = ""

  Public Sub New(ByVal Code As GDeclaration.EPrinterType, ByVal Label As String)
    Me.Code = Code
    Me.Label = Label
  End Sub
End Class

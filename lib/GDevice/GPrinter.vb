''' <summary>A ticket printer of the cash desk, found by its local code.</summary>
Public Class GPrinter
  Private Shared ReadOnly Printers As New Dictionary(Of String, GPrinter)

  Public Code As String
  Public PrinterType As GPrinterType

  ''' <summary>Creates the printer and makes it known under its code.</summary>
  Public Sub New(ByVal Code As String, ByVal PrinterType As GPrinterType)
    Me.Code = Code
    Me.PrinterType = PrinterType
    Printers(Code) = Me
  End Sub

  Public Shared Function GetPrinter(ByVal Code As String) As GPrinter
    Dim Printer As GPrinter = Nothing
    If Code IsNot Nothing Then Printers.TryGetValue(Code, Printer)
    Return Printer
  End Function

  Public ReadOnly Property PrinterTypeCode() As GDeclaration.EPrinterType
    Get
      Return PrinterType.Code
    End Get
  End Property
End Class

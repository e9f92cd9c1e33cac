Public Class GPrinter
    Public ReadOnly PrinterType As GPrinterType

    Public Sub New(ByVal printerType As GPrinterType)
        Me.PrinterType = printerType
    End Sub

    Public ReadOnly Property PrinterTypeCode() As GDeclaration.EPrinterType
        Get
            Return PrinterType.Code
        End Get
    End Property
End Class

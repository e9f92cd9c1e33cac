Namespace GDTAPersist
    ''' <summary>A printed barcode.</summary>
    Public Class BarcodeIdentification
        Inherits AbstractIdentification

        Public ReadOnly Property Identificator As String
        Public ReadOnly Property Symbology As BarcodeSymbologyEnum

        ''' <summary>
        ''' Both values are set only here, as the properties are read-only, so a different barcode
        ''' needs a new instance.
        ''' </summary>
        Public Sub New(identificator As String, symbology As BarcodeSymbologyEnum)
            Me.Identificator = identificator
            Me.Symbology = symbology
        End Sub
    End Class
End Namespace

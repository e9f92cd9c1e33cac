''' <summary>
''' A barcode identification: its text and the symbology it is printed in.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class BarcodeIdentification
    Inherits Identification

    Public Property Identificator As String
    Public Property Symbology As BarcodeSymbologyEnum

    ''' <summary>
    ''' Gives the bare identifier, without the symbology.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Identificator
    End Function
End Class

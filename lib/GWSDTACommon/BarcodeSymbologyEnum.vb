''' <summary>
''' The kinds of code a BarcodeIdentification may carry, serialized by these names.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Enum BarcodeSymbologyEnum
    BarCode
    NonuniqueReservationIdentifier
    QRCode
End Enum

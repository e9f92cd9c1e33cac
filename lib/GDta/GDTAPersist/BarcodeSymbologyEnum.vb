Namespace GDTAPersist
    ''' <summary>
    ''' The way an identificator of a BarcodeIdentification is read.
    ''' </summary>
    Public Enum BarcodeSymbologyEnum
        BarCode = 0
        UniqueReservationIdentifier = 1
    End Enum
End Namespace

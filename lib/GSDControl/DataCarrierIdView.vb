''' <summary>
''' The id of a data carrier: its chip type and serial number, written "chiptype-serial"
''' (for example "1-4711" for a keycard, "12-003000001500" for a paper ticket's barcode).
''' </summary>
<Serializable()>
Public Class DataCarrierIdView
   Public ChipType As GDevice.GDeclaration.EChipType
   Public SerialNumber As String = ""

   Public Sub New(ByVal ChipType As GDevice.GDeclaration.EChipType, ByVal SerialNumber As String)
      Me.ChipType = ChipType
      Me.SerialNumber = SerialNumber
   End Sub

   Public Sub New(ByVal Descriptor As GKDLibCS.RFDataCarrierDescriptor)
      Me.New(CType(Descriptor.ChipId, GDevice.GDeclaration.EChipType), Descriptor.SerialNumber.ToString)
   End Sub

   Public Sub New(ByVal DataCarrierId As String)
      GHandShake.GGlobal.SplitDataCarrierId(DataCarrierId, ChipType, SerialNumber)
   End Sub

   Public Function ToHandshakeUTID() As String
      Return GHandShake.GGlobal.MakeUTID(ChipType, SerialNumber)
   End Function

   Public Overrides Function ToString() As String
      Return CInt(ChipType).ToString & "-" & SerialNumber
   End Function
End Class

''' <summary>The outcome of making a paper ticket's barcode permissions: status, barcode field and UTID.</summary>
Public Class CreateBarcodePermissionsView
   Public Status As CreateBarcodePermissionsStatusEnum
   Public Field As GDevice.GRField
   Public UTID As String = ""

   Public Sub New(ByVal Status As CreateBarcodePermissionsStatusEnum)
      Me.Status = Status
   End Sub

   Public Sub New(ByVal Status As CreateBarcodePermissionsStatusEnum, ByVal Field As GDevice.GRField, ByVal UTID As String)
      Me.Status = Status
      Me.Field = Field
      Me.UTID = UTID
   End Sub
End Class

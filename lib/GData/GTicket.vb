''' <summary>A ticket (product) of the price list (table Ticket).</summary>
Public Class GTicket
   Inherits GDataObject

   Public Code As New GBasic.GBString
   Public Label As New GBasic.GBString
   Public MinUnit As Short
   Public TaxCode As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public Usage As Short
   Public Price As Double
   Public PriceGroup_Code As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "Ticket"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         Return New String() {"CompanyCode", "Code", "Usage"}
      End Get
   End Property
   Public ValidityDays As Short

   ''' <summary>The last valid day of the ticket bought in the price group for Usage units from StartDate.</summary>
   Public Function CalculateStopValidityDateInPG(ByVal PriceGroup As GPriceGroup, ByVal StartDate As GBasic.GBDate, ByVal Usage As Short, ByRef EndDate As GBasic.GBDate) As Boolean
      Dim days As Integer = Math.Max(1, CInt(ValidityDays)) * Math.Max(1, CInt(Usage))
      EndDate.Value = StartDate.Value.Date.AddDays(days - 1)
      Return True
   End Function

End Class

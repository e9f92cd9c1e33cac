''' <summary>
''' A print/encode request of the cash desk: who sells (company, cash desk, control number), what
''' (tickets, price group, customers, more-info values), on which medium (paper source, serial
''' number of the data carrier) and, after processing, its status.
''' </summary>
Public Class GRequest
  Public CompanyCode As New GBasic.GBString
  Public CashDeskCode As New GBasic.GBString
  Public ControlNumber As Integer
  Public TicketCode As New GBasic.GBString
  Public PriceGroupCode As New GBasic.GBString
  Public ContractCustomerCode As New GBasic.GBString
  Public ClientCode As New GBasic.GBString
  Public SerialNumber As New GBasic.GBString
  Public SerialNumberToCheck As New GBasic.GBString
  Public LocalPrinterCode As String = ""
  Public PaperSource As GDeclaration.EPaperSource
  Public IsPaper As Boolean
  Public IsSpecimen As Boolean
  Public IsDeposit As Boolean
  Public Duplicate As Boolean
  Public RTicketsCodes As New List(Of GRTicketCode)
  Public RMoreInfos As New List(Of GRMoreInfo)
  Public Status As GDeclaration.ERequestStatus = GDeclaration.ERequestStatus.SCS00_COMPLETED
  Public StatusText As String = ""

  Public Function IsDuplicate() As Boolean
    Return Duplicate
  End Function

  Public Function GetControlNumber() As Integer
    Return ControlNumber
  End Function
End Class

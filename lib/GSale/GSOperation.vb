''' <summary>An operation (sale, payment, cancel, closing) of a cash state (table SOperation).</summary>
Public Class GSOperation
   Inherits GData.GDataObject

   ''' <summary>
   ''' Amount is what GGSale adds up per cash state: for sale or cancel types it counts as sold, for
   ''' the payment type as paid, and the signature sums it for all rows.
   ''' </summary>
   Public Amount As New GBasic.GBDouble
   Public Amountlabel As New GBasic.GBString
   Public ClientCode As New GBasic.GBString
   Public ClientCompanyCode As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public ContractCustomerCode As New GBasic.GBString
   Public CurrencyAmount As New GBasic.GBDouble
   Public CurrencyCode As New GBasic.GBString
   Public Deposit As New GBasic.GBBoolean
   Public Difference As New GBasic.GBDouble
   Public EndValidityDate As New GBasic.GBDate
   Public ExternalRef As New GBasic.GBString
   ''' <summary>
   ''' This is a plain Long, not a wrapped value. It is the last key field, the value the two
   ''' more-info methods copy into their line, and the value GGSale takes the maximum of to find the
   ''' last operation.
   ''' </summary>
   Public InternalRef As Long
   Public Label As New GBasic.GBString
   Public LinkQuantity As Short
   Public NumFirstTicket As Integer
   Public OperationDate As New GBasic.GBDate
   ''' <summary>
   ''' GGSale tests this against the EOperation ranges to classify the row as sale, cancel or
   ''' payment, and writes it into the journal line.
   ''' </summary>
   Public OperationType As Integer
   Public OrderCode As New GBasic.GBString
   Public OrderCompanyCode As New GBasic.GBString
   Public PaymentTypeCode As New GBasic.GBString
   Public PriceGroupCode As New GBasic.GBString
   Public Quantity As Short
   ''' <summary>
   ''' GGSale.AddNewUpdateSOperation overwrites this with the connected cash state's reference
   ''' before each save, so the caller need not set it.
   ''' </summary>
   Public SCashState_InternalRef As New GBasic.GBString
   Public StartValidityDate As New GBasic.GBDate
   Public TaxRate As Double
   Public TicketCode As New GBasic.GBString
   Public TicketCompanyCode As New GBasic.GBString
   Public TicketLabel As New GBasic.GBString
   Public TicketMinUnit As Short
   Public TicketPrice As New GBasic.GBDouble
   Public TransactionCode As Integer
   Public Usage As Short
   Public Voucher As New GBasic.GBString

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "SOperation"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         ' A row is identified by company, cash state and internal reference together, so the same
         ' InternalRef may exist under another cash state.
         Return New String() {"CompanyCode", "SCashState_InternalRef", "InternalRef"}
      End Get
   End Property
   ''' <summary>Saves a more-info line of this sale operation.</summary>
   Public Function AddNewSSaleMoreInfo(ByVal Info As GSSaleMoreInfo, ByVal GCommit As Boolean) As Boolean
      ' CompanyCode of Info is left as the caller set it, although it is the first key field of
      ' SSaleMoreInfo.
      Info.SOperation_InternalRef = InternalRef
      Info.SCashState_InternalRef.Value = SCashState_InternalRef.Value
      ' GCommit is passed on unchanged, so the line joins whatever transaction the operation's
      ' save used; the result is AddNew's.
      Return Info.AddNew(GCommit)
   End Function

   ''' <summary>Saves a more-info line of this payment operation.</summary>
   Public Function AddNewSPaymentMoreInfo(ByVal Info As GSPaymentMoreInfo, ByVal GCommit As Boolean) As Boolean
      Info.SOperation_InternalRef = InternalRef
      ' Unlike the sale line, the payment line also takes the operation's company, so its key
      ' matches the operation's.
      Info.CompanyCode.Value = CompanyCode.Value
      Info.SCashState_InternalRef.Value = SCashState_InternalRef.Value
      Return Info.AddNew(GCommit)
   End Function

End Class

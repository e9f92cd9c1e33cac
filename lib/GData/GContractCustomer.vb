''' <summary>A contract customer (table ContractCustomer).</summary>
Public Class GContractCustomer
   Inherits GDataObject

   ''' <summary>
   ''' Each public field is the ContractCustomer column of the same name, read and written by the
   ''' base through reflection; an empty GBString is written as NULL, so a blank address or code
   ''' cannot be told from a missing one in the table.
   ''' </summary>
   Public AccountCode As New GBasic.GBString
   Public AccountCompanyCode As New GBasic.GBString
   Public ActCalendar_Code As New GBasic.GBString
   Public ActCalendar_CompanyCode As New GBasic.GBString
   Public ActCalendar_Type As New GBasic.GBString
   Public ActivityCode As New GBasic.GBString
   Public Address1 As New GBasic.GBString
   Public Address2 As New GBasic.GBString
   Public Address3 As New GBasic.GBString
   Public BAddress1 As New GBasic.GBString
   Public BAddress2 As New GBasic.GBString
   Public BAddress3 As New GBasic.GBString
   Public BContactName As New GBasic.GBString
   Public BCountry As New GBasic.GBString
   Public BFaxNumber As New GBasic.GBString
   Public BMail As New GBasic.GBString
   Public BPostCode As New GBasic.GBString
   Public BTelephonNumber As New GBasic.GBString
   Public BTown As New GBasic.GBString
   ''' <summary>
   ''' Plain Integer and Short fields such as this one are written as they are, zero included; when
   ''' FindBy reads NULL for such a column the field keeps the value it held before.
   ''' </summary>
   Public BigDeliveryNote As Integer
   Public BillingPeriod As New GBasic.GBString
   Public BillingPeriod_CompanyCode As New GBasic.GBString
   Public CashDeskPayment As New GBasic.GBString
   ''' <summary>
   ''' With CompanyCode below, Code forms the default key: Update and Delete address the row these
   ''' two hold when called, so changing either first makes them act on another row.
   ''' </summary>
   Public Code As New GBasic.GBString
   Public Comment As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public ContactJob As New GBasic.GBString
   Public ContactName As New GBasic.GBString
   Public ContactSurName As New GBasic.GBString
   Public ContractType As Integer
   Public Contract_Code As New GBasic.GBString
   Public Contract_CompanyCode As New GBasic.GBString
   Public Country As New GBasic.GBString
   Public CustomerType As New GBasic.GBString
   Public CustomerType_CompanyCode As New GBasic.GBString
   Public DateOfPayment As New GBasic.GBString
   Public DateOfPaymentType As New GBasic.GBString
   Public DateOfPaymentType_CompanyCode As New GBasic.GBString
   Public DateOfPayment_CompanyCode As New GBasic.GBString
   Public DefaultPayment As New GBasic.GBString
   Public DefaultPayment_CompanyCode As New GBasic.GBString
   Public DeliveryNoteCopyQuantity As Short
   Public DeliveryNoteValid As New GBasic.GBString
   Public DunningDate_Code As New GBasic.GBString
   Public DunningDate_CompanyCode As New GBasic.GBString
   Public ExternalRef As New GBasic.GBString
   Public FaxNumber As New GBasic.GBString
   Public Group_Code As New GBasic.GBString
   Public Group_CompanyCode As New GBasic.GBString
   Public Group_Type As New GBasic.GBString
   ''' <summary>
   ''' A GBDate left at Date.MinValue is written as NULL, and a NULL read back sets it to
   ''' Date.MinValue again.
   ''' </summary>
   Public InsertDate As New GBasic.GBDate
   Public InvoicingWithGroup As New GBasic.GBString
   Public LegalStatus As New GBasic.GBString
   Public Mail As New GBasic.GBString
   Public Name As New GBasic.GBString
   Public Nationality As New GBasic.GBString
   Public Nationality_CompanyCode As New GBasic.GBString
   Public NumberOfVoucher As New GBasic.GBString
   Public OrderEntry As New GBasic.GBString
   Public PaymentGroup_Code As New GBasic.GBString
   Public PaymentGroup_CompanyCode As New GBasic.GBString
   Public PaymentGroup_Type As New GBasic.GBString
   Public PostCode As New GBasic.GBString
   Public SmallDeliveryNote As Integer
   Public SortOrder As Short
   Public TaxID As New GBasic.GBString
   Public TelephonNumber As New GBasic.GBString
   Public Town As New GBasic.GBString
   Public UpdateDate As New GBasic.GBDate
   ''' <summary>
   ''' Written as the number 1 or 0, not as text.
   ''' </summary>
   Public Valid As New GBasic.GBBoolean

   ''' <summary>
   ''' AddNew first looks for a row with the same CompanyCode and Code and fails with gDEDuplicate
   ''' when one exists.
   ''' </summary>
   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "ContractCustomer"
      End Get
   End Property
End Class

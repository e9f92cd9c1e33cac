''' <summary>A client (table Client).</summary>
Public Class GClient
   Inherits GData.GDataObject

   Public Address1 As New GBasic.GBString
   Public Address2 As New GBasic.GBString
   Public Address3 As New GBasic.GBString
   Public Address4 As New GBasic.GBString
   Public BirthDate As New GBasic.GBDate
   ''' <summary>
   ''' The external reference that FindClientFromRef searches by.
   ''' </summary>
   Public CExternalRef As New GBasic.GBString
   Public ClientType As New GBasic.GBString
   ''' <summary>
   ''' FindLastClientCodeInDB takes the number after a leading cash desk code in this column; codes
   ''' that do not fit are skipped.
   ''' </summary>
   Public Code As New GBasic.GBString
   Public Comment As New GBasic.GBString
   Public CommercialMailing As New GBasic.GBBoolean
   ''' <summary>
   ''' Together with Code, identifies the client in FindClient.
   ''' </summary>
   Public CompanyCode As New GBasic.GBString
   Public ContractCustomer_Code As New GBasic.GBString
   Public ContractCustomer_CompanyCode As New GBasic.GBString
   Public Country_ListCode As New GBasic.GBString
   Public FaxNumber As New GBasic.GBString
   Public Heading_ListCode As New GBasic.GBString
   Public IdentityNum As New GBasic.GBString
   Public Identity_ListCode As New GBasic.GBString
   Public InsertDate As New GBasic.GBDate
   Public Mail As New GBasic.GBString
   Public Mailing As New GBasic.GBBoolean
   Public MobilNumber As New GBasic.GBString
   Public NPAI As New GBasic.GBBoolean
   Public Name As New GBasic.GBString
   Public Nationality_ListCode As New GBasic.GBString
   Public PostCode As New GBasic.GBString
   Public Sex As New GBasic.GBString
   Public SurName As New GBasic.GBString
   Public TelephonNumber As New GBasic.GBString
   Public ThirdPartMailing As New GBasic.GBBoolean
   Public Town As New GBasic.GBString
   Public UpdateDate As New GBasic.GBDate
   Public Valid As New GBasic.GBBoolean

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "Client"
      End Get
   End Property
End Class

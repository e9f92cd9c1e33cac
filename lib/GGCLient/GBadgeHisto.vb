''' <summary>A badge given to a client, with its history (table BadgeHisto).</summary>
Public Class GBadgeHisto
   Inherits GData.GDataObject

   Public CardSystemCode As Short
   Public CardType As Short
   Public CashState_InternalRef As New GBasic.GBString
   Public CauseDate As New GBasic.GBDate
   Public Cause_ListCode As New GBasic.GBString
   ''' <summary>
   ''' The code of the client holding the badge; FindClientFromSerialNumber returns it.
   ''' </summary>
   Public Client_Code As New GBasic.GBString
   Public CompanyCode As New GBasic.GBString
   Public ContractCode As New GBasic.GBString
   Public DeliveryDate As New GBasic.GBDate
   Public EndValidityDate As New GBasic.GBDate
   Public InternalRef As New GBasic.GBString
   Public Manual As New GBasic.GBString
   Public NumBadge As New GBasic.GBString
   ''' <summary>
   ''' GGClient matches a valid badge by comparing this column with the Short 1.
   ''' </summary>
   Public Valid As New GBasic.GBBoolean

   Protected Overrides ReadOnly Property TableName() As String
      Get
         Return "BadgeHisto"
      End Get
   End Property

   Protected Overrides ReadOnly Property KeyFields() As String()
      Get
         ' A badge row is keyed by company and InternalRef; NumBadge is not part of the key.
         Return New String() {"CompanyCode", "InternalRef"}
      End Get
   End Property
End Class

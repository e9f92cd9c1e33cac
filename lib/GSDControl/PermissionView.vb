''' <summary>
''' A permission held on a data carrier, as the cash desk shows it: the ticket it comes from,
''' validity, customers, use and the rules (refund, reload, cancel, pay later) of its
''' access-control system.
''' </summary>
<Serializable()>
Public MustInherit Class PermissionView
   ''' <summary>
   ''' Set once by the constructor.
   ''' </summary>
   Public DataCarrierId As DataCarrierIdView
   Public Id As String = ""
   Public AccessControlPermId As String = ""
   Public Label As String = ""
   Public InfoDetail As String = ""
   Public IsCapableLastUse As Boolean
   Public IsValidityDateAndHour As Boolean
   ''' <summary>
   ''' IsValid checks StartValididityDate only when this flag is set.
   ''' </summary>
   Public IsKnownStartValididityDate As Boolean
   Public StartValididityDate As Date
   Public EndValidityDate As Date
   Public IssuerG7CompanyCode As String = ""
   Public IssuerCompanyLabel As String = ""
   Public IssuerControlId As Integer
   Public TicketNumber As Integer
   Public CashDeskCode As String = ""
   Public OSS As String = ""
   Public TicketCompanyCode As String = ""
   Public TicketCode As String = ""
   Public TicketUsage As Short
   Public PriceGroupCompanyCode As String = ""
   Public PriceGroupCode As String = ""
   Public IsKnownB2BCustomer As Boolean
   Public B2BCustomerCompanyCode As String = ""
   Public B2BCustomerCode As String = ""
   Public IsKnownB2CCustomer As Boolean
   Public B2CCustomerCompanyCode As String = ""
   Public B2CCustomerCode As String = ""
   Public IsAlreadyUsed As Boolean
   Public LastUseDate As Date

   <Serializable()>
   Public Class DisplayProperty
      Public Label As String
      Public Value As String

      Public Sub New(ByVal Label As String, ByVal Value As String)
         Me.Label = Label
         Me.Value = Value
      End Sub
   End Class

   <Serializable()>
   Public Class MoreInfoProperty
      Public CompanyCode As String
      Public Code As String
      Public Value As String
   End Class

   ''' <summary>
   ''' Only subclasses can construct this, one per access-control system, and each supplies the
   ''' carrier the permission belongs to.
   ''' </summary>
   Protected Sub New(ByVal DataCarrierId As DataCarrierIdView)
      Me.DataCarrierId = DataCarrierId
   End Sub

   ''' <summary>
   ''' Each subclass answers these according to its own access-control system, including which
   ''' actions the cash desk may offer.
   ''' </summary>
   Public MustOverride ReadOnly Property AccessControlType() As GAccessControl.AccessControlTypeEnum
   Public MustOverride ReadOnly Property TicketPermissionType() As GData.GDeclaration.ETicketPermissionType
   Public MustOverride ReadOnly Property RemainingCredit() As Integer
   Public MustOverride Function IsRefundable() As Boolean
   Public MustOverride Function IsReloadable() As Boolean
   Public MustOverride Function FindReloadTickets(ByVal CompanyCode As String, ByVal CashDeskModelCode As String, ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup, ByVal B2BCustomer As GData.GContractCustomer) As GBasic.GItemList
   Public MustOverride Function IsCancelable() As Boolean
   Public MustOverride Function IsPaylaterAble() As Boolean
   Public MustOverride Function FindPaylaterData(ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup) As PaylaterView
   Public MustOverride Function GetDisplayProperties() As DisplayProperty()
   Public MustOverride Function GetMoreInfoProperties() As MoreInfoProperty()

   ''' <summary>True once the validity has ended.</summary>
   Public Function IsOutdated(ByVal CurrentDateHour As Date) As Boolean
      ' The comparison is strict, so at exactly EndValidityDate the permission is not yet
      ' outdated.
      Return EndValidityDate < CurrentDateHour
   End Function

   ''' <summary>Valid from its start (when known) until its end.</summary>
   Public Overridable Function IsValid(ByVal CurrentDateHour As Date) As Boolean
      ' Example: a known start of 10:00 with a current time of 9:00 gives False. With an unknown
      ' start, only the end date decides.
      If IsKnownStartValididityDate AndAlso StartValididityDate > CurrentDateHour Then Return False
      Return Not IsOutdated(CurrentDateHour)
   End Function
End Class

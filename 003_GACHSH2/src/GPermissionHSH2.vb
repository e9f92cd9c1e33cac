''' <summary>
''' Represents a serializable permission read from a data carrier for this access-control type. It
''' extends the base permission view with a permission type and with purchased and used credit
''' counts, which are set through Friend members. Remaining credit, the difference between those
''' counts, drives the refund, validity, cancellation and display decisions for refund, point and
''' time-ticket permissions. All other permission types are never refundable, reloadable or
''' pay-later, and they stay valid whenever the base check passes. Cancellation looks up the
''' matching ticket, first within the price group and then without it, and compares that ticket's
''' configured units with the remaining credit.
''' </summary>
<Serializable> _
Public Class GPermissionHSH2
   Inherits GSDControl.PermissionView


  Public UTID As String

  Public coding As GHandShake.GGlobal.EACHS2Coding

  ''' <summary>
  ''' Values start at 1 and are passed, together with the constant 1, to
  ''' GGlobal.MMessage.FindMessage, so their order fixes which message each label shows.
  ''' </summary>
  Private Enum ELabel
    ELRemainingTimeCredit = 1
    ELRemainingDays
    ELRemainingPoints
  End Enum

  Private Shared Function FindMsg(ByVal num As ELabel) As String
    FindMsg = GGlobal.MMessage.FindMessage(1, num)
  End Function

  Public Sub New(ByVal dataCarrierId As GSDControl.DataCarrierIdView)
    MyBase.New(dataCarrierId)
  End Sub


  Public Overrides ReadOnly Property AccessControlType() As GSDControl.GAccessControl.AccessControlTypeEnum
    Get
      Return GSDControl.GAccessControl.AccessControlTypeEnum.AccessHSH2
    End Get
  End Property

  ''' <summary>
  ''' Starts as ETPermissionNone, so until SetPermissionType is called every credit-based check
  ''' below takes its default branch.
  ''' </summary>
  Private m_PermissionType As GData.GDeclaration.ETicketPermissionType = GData.GDeclaration.ETicketPermissionType.ETPermissionNone
  Public Overrides ReadOnly Property TicketPermissionType() As GData.GDeclaration.ETicketPermissionType
    Get
      Return m_PermissionType
    End Get
  End Property

  Friend Sub SetPermissionType(value As GData.GDeclaration.ETicketPermissionType)
    m_PermissionType = value
  End Sub

  Private m_CreditPurchased As Integer
  Public Property CreditPurchased As Integer
    Get
      Return m_CreditPurchased
    End Get
    Friend Set(value As Integer)
      m_CreditPurchased = value
    End Set
  End Property

  Private m_CreditUsed As Integer
  Public Property CreditUsed As Integer
    Get
      Return m_CreditUsed
    End Get
    Friend Set(value As Integer)
      m_CreditUsed = value
    End Set
  End Property

  ''' <summary>
  ''' Nothing clamps the result: 10 purchased and 4 used give 6, while 4 purchased and 6 used give
  ''' -2.
  ''' </summary>
  Public Overrides ReadOnly Property RemainingCredit() As Integer
    Get
      Return CreditPurchased - CreditUsed
    End Get
  End Property

  ''' <summary>
  ''' Credit-based permissions are refundable only while some credit remains, so a remaining credit
  ''' of 0 returns False.
  ''' </summary>
  Public Overrides Function IsRefundable() As Boolean
    Select Case TicketPermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds,
        GData.GDeclaration.ETicketPermissionType.ETPermissionPoints,
        GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        Return RemainingCredit > 0
      Case Else
        Return False
    End Select
  End Function
  ''' <summary>
  ''' Reloadability ignores the remaining credit and depends only on the base class's expiry test at
  ''' the current time.
  ''' </summary>
  Public Overrides Function IsReloadable() As Boolean
    Select Case TicketPermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds,
        GData.GDeclaration.ETicketPermissionType.ETPermissionPoints,
        GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        Return Not MyBase.IsOutdated(Date.Now)
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Reload candidates come from the given ticket, based on the price group and the cash desk
  ''' model.
  ''' </summary>
  Public Overrides Function FindReloadTickets(CompanyCode As String, CashDeskModelCode As String, Ticket As GData.GTicket, PriceGroup As GData.GPriceGroup, B2BCustomer As GData.GContractCustomer) As GBasic.GItemList
    Return Ticket.GetReloadTicketsHSH2(PriceGroup, CashDeskModelCode)
  End Function

  Public Overrides Function IsCancelable() As Boolean
    ' A permission that has already been used can never be cancelled.
    If IsAlreadyUsed Then
      Return False
    End If

    Dim AchTicket As New GData.GTicket
    Dim ACHTFound As Boolean = False

    ' The price-group lookup runs only when a price group code is set. If it finds nothing, the
    ' plain lookup is tried, and a ticket found by neither makes the permission non-cancelable.
    If PriceGroupCode <> "" Then
      ACHTFound = GGlobal.GD.FindTicketWithoutKeyInPG(New GBasic.GBString(PriceGroupCompanyCode),
                                              New GBasic.GBString(PriceGroupCode),
                                              New GBasic.GBString(TicketCompanyCode),
                                              New GBasic.GBString(TicketCode),
                                              TicketUsage,
                                              AchTicket)
    End If

    If Not ACHTFound Then
      ACHTFound = GGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(TicketCompanyCode),
                                              New GBasic.GBString(TicketCode),
                                              TicketUsage,
                                              AchTicket)
    End If

    If Not ACHTFound Then
      Return False
    End If

    ' Credit-based types also need the remaining credit to equal the ticket's configured units, so
    ' 5 remaining against 5 units passes while 4 fails; other types pass once the ticket is found.
    Select Case TicketPermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds,
         GData.GDeclaration.ETicketPermissionType.ETPermissionPoints,
         GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        If Me.RemainingCredit <> AchTicket.PermissionNumberOfUnits.Value Then
          Return False
        End If
    End Select

    Return True
  End Function

  ''' <summary>
  ''' Only time tickets qualify, and only after they have been used and before they expire.
  ''' </summary>
  Public Overrides Function IsPaylaterAble() As Boolean
    Select Case TicketPermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        Return IsAlreadyUsed And Not MyBase.IsOutdated(Date.Now)
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Returns Nothing for a missing ticket, for a permission that does not qualify, or when the
  ''' ticket yields no usage. Otherwise GetPaylaterDataHSH2 fills the unit count and amount from the
  ''' remaining credit.
  ''' </summary>
  Public Overrides Function FindPaylaterData(Ticket As GData.GTicket, PriceGroup As GData.GPriceGroup) As GSDControl.PaylaterView
    Dim PaylaterData As GSDControl.PaylaterView = Nothing
    Dim TicketCodeUsage As GBasic.GTicketCodeUsage

    If Ticket Is Nothing OrElse Not IsPaylaterAble() Then
      Return Nothing
    End If

    Dim NumberOfUnits As Integer = 0
    Dim Amount As New GBasic.GBDouble
    TicketCodeUsage = Ticket.GetPaylaterDataHSH2(PriceGroup, RemainingCredit, NumberOfUnits, Amount)
    If Not TicketCodeUsage Is Nothing Then
      PaylaterData = New GSDControl.PaylaterView
      PaylaterData.TicketCodeUsage = TicketCodeUsage
      PaylaterData.PermissionNumberOfUnits = NumberOfUnits
      PaylaterData.Amount = Amount.Value
    End If

    Return PaylaterData
  End Function
  ''' <summary>
  ''' Returns at most one property, labelled by permission type and showing remaining over purchased
  ''' credit, such as "6 / 10"; other permission types give an empty array.
  ''' </summary>
  Public Overrides Function GetDisplayProperties() As GSDControl.PermissionView.DisplayProperty()
    Dim Properties As New List(Of GSDControl.PermissionView.DisplayProperty)
    Dim ValueDisplayed As Boolean = True
    Dim MsgLabel As ELabel

    Select Case TicketPermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds
        MsgLabel = ELabel.ELRemainingDays
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        MsgLabel = ELabel.ELRemainingTimeCredit
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionPoints
        MsgLabel = ELabel.ELRemainingPoints
      Case Else
        ValueDisplayed = False
    End Select

    If ValueDisplayed Then
      Properties.Add(New GSDControl.PermissionView.DisplayProperty(FindMsg(MsgLabel), RemainingCredit.ToString & " / " & CreditPurchased.ToString))
    End If

    Return Properties.ToArray
  End Function

  ''' <summary>
  ''' Returned as it stands, so it remains Nothing until it is assigned within the assembly.
  ''' </summary>
  Friend MoreInfoProperties() As GSDControl.PermissionView.MoreInfoProperty
  Public Overrides Function GetMoreInfoProperties() As GSDControl.PermissionView.MoreInfoProperty()
    Return MoreInfoProperties
  End Function

  ''' <summary>
  ''' The base validity check must pass first; credit-based types then also need a remaining credit
  ''' above zero.
  ''' </summary>
  Public Overrides Function IsValid(currentDateHour As Date) As Boolean
    If Not MyBase.IsValid(currentDateHour) Then
      Return False
    End If
    Select Case TicketPermissionType
      Case GData.GDeclaration.ETicketPermissionType.ETPermissionPoints,
                      GData.GDeclaration.ETicketPermissionType.ETPermissionRefunds,
                      GData.GDeclaration.ETicketPermissionType.ETPermissionTimeTickets
        Return RemainingCredit > 0
      Case Else
        Return True
    End Select
  End Function
End Class

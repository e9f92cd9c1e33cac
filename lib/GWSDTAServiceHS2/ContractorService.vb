''' <summary>
''' The DTA service of a company whose access control is HS2, reached through GSDControl: each booked ticket
''' becomes an HS2 permission on its data carrier. The ticket's access-control number is
''' "&lt;data carrier id&gt;/&lt;UPId&gt;", the data carrier id as GHandShake reads it ("chiptype-serial").
''' </summary>
Public Class ContractorService
    Inherits GWSDTAService.ContractorService

    ''' <summary>
    ''' One GGSDHS2 helper per service instance handles cancel, block, unblock and usage calls,
    ''' while bookings and inquiries each build a new GHS2Request.
    ''' </summary>
    Private ReadOnly _hs2 As New GSDControl.GGSDHS2

    Public Sub New(session As Session, proxy As IApplicationProxy)
        MyBase.New(session, proxy)
    End Sub

    ''' <summary>
    ''' Every HS2 request and helper call is scoped to this company code, and the code also appears
    ''' inside each booked UPId.
    ''' </summary>
    Private ReadOnly Property CompanyCode As String
        Get
            Return Session.Partner.CompanyCode.Value
        End Get
    End Property

    ''' <summary>
    ''' Each ticket is sent as its own whitelist INSERT request, so a failure on one ticket does not
    ''' stop the others. Tickets whose product has no published ticket get PublishedTicketNotFound
    ''' without HS2 being contacted.
    ''' </summary>
    Protected Overrides Sub BookTicketOrderItems_Implementation(requestId As String, orderId As String, sellerId As String, orderItems As List(Of GDTAPersist.TicketOrderItem))
        For Each item In orderItems
            Dim published = _proxy.GetPublishedTicket(item, Session.Catalog, Session.Database, Session.Logger)
            ' When ValidFrom is not specified, the ticket is valid from today.
            Dim validFrom = If(item.ValidFromSpecified, item.ValidFrom, Today)
            For Each ticket In item.TicketItems
                If published Is Nothing Then
                    SetConfirmation(ticket, GetErrorInfo(ErrorCodeEnum.PublishedTicketNotFound, item.ProductId))
                    Continue For
                End If
                ' The carrier id supplies both the coding and the UTID of the whitelist record,
                ' and also the first half of the stored access-control number.
                Dim carrier = DataCarrierId(ticket.Identification)
                ' The UPId is built from the company, the cash desk and the ticket id; for
                ' example, company ABC, desk 7 and ticket 42 give DTA-ABC-7-42.
                Dim permission As New GPermission With {.UPId = $"DTA-{CompanyCode}-{Session.Partner.CashDeskCode.Value}-{ticket.Id}"}
                permission.AddTSProperty(New GTSProperty("Product", published.ACProductCode))
                ' Validity covers the whole start day, from midnight to one second before the next
                ' midnight: 3 May 00:00:00 to 3 May 23:59:59.
                permission.AddTSProperty(New GTSProperty("VALIDITY", "") With {.From = New GBasic.GBDate(validFrom.Date), .TTo = New GBasic.GBDate(validFrom.Date.AddDays(1).AddSeconds(-1))})
                Dim record As New GWhiteListRecord With {.Action = GGlobal.EACHS2Action.INSERT}
                record.SetCodingAndUTID(GGlobal.MakeCoding(carrier), GGlobal.MakeUTID(carrier))
                record.AddPermission(permission)
                Dim request As New GSDControl.GHS2Request(CompanyCode)
                request.AddWhitelistRecord(record)
                ' This overload of Send returns the response view, whose Status and ErrorText
                ' decide the confirmation.
                Dim response = request.Send(False)
                If response.Status = GResponseView.StatusEnum.OK Then
                    ' The number is stored as "<carrier>/<UPId>", for example "A1B2/DTA-ABC-7-42".
                    ' Carrier takes the text before the first slash and UPId the text after the
                    ' last one, so neither part may contain a slash.
                    ticket.ACPermissionSerialNumber = $"{carrier}/{permission.UPId}"
                    SetConfirmation(ticket, GetErrorInfo(ErrorCodeEnum.OK), ticket.ACPermissionSerialNumber)
                Else
                    ' HS2's error text goes into an UndefinedError confirmation.
                    SetConfirmation(ticket, GetErrorInfo(ErrorCodeEnum.UndefinedError, response.ErrorText))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Withdraws each ticket's permission from its carrier. Any status other than SCS00_COMPLETED
    ''' is reported as TicketItemAlreadyCancelled, so an empty array means every cancel completed.
    ''' </summary>
    Protected Overrides Function CancelTicketOrderItem_Implementation(requestId As String, ticketOrderItem As GDTAPersist.TicketOrderItem) As CancelationError()
        Return ticketOrderItem.TicketItems.Where(Function(t) _hs2.CancelHandshake2Control(CompanyCode, Carrier(t.ACReservationNumber), New GDevice.GRTicketCode With {.PermissionUPID = UPId(t.ACReservationNumber)}) <> GDevice.GDeclaration.ERequestStatus.SCS00_COMPLETED) _
            .Select(Function(t) New CancelationError(t.Id, t.ReservationNumber, GetErrorInfo(ErrorCodeEnum.TicketItemAlreadyCancelled))).ToArray()
    End Function

    Protected Overrides Function GetPermission_Implementation(requestId As String, PermissionSerialNumber As String) As Permission
        ' The database maps the DTA serial number to the stored "<carrier>/<UPId>" text.
        Dim number = Session.Database.RetrieveACPermissionSerialNumber(PermissionSerialNumber)
        ' Without a mapping there is no permission, and HS2 is not asked.
        If String.IsNullOrEmpty(number) Then Return Nothing
        ' Inquires about the whole carrier and picks the permission with the matching UPId; the
        ' result is Nothing when HS2 does not answer or holds no such UPId.
        Return CarrierPermissions(Carrier(number)).FirstOrDefault(Function(p) p.UPId = UPId(number))?.ToPermission(PermissionSerialNumber)
    End Function

    ''' <summary>
    ''' The date filters test for overlap: a permission passes when it ends on or after StartDate
    ''' and starts on or before EndDate. For example, a permission valid 1–10 May passes for
    ''' StartDate 5 May and fails for StartDate 11 May.
    ''' </summary>
    Protected Overrides Function GetPermissions_Implementation(requestId As String, Identification As Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission()
        Dim carrierId = DataCarrierId(Identification)
        ' Each permission's DTA serial number is looked up from the rebuilt "<carrier>/<UPId>"
        ' text.
        Return CarrierPermissions(carrierId) _
            .Select(Function(p) p.ToPermission(Session.Database.RetrievePermissionSerialNumber($"{carrierId}/{p.UPId}"))) _
            .Where(Function(p) (Not StartDateSpecified OrElse p.ValidTo >= StartDate) AndAlso (Not EndDateSpecified OrElse p.ValidFrom <= EndDate) AndAlso
                               (Not OnlyValidOnes OrElse p.Status = PermissionStatusEnum.Valid)).ToArray()
    End Function

    Protected Overrides Function BlockIdentifications_Implementation(requestId As String, BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
        ' The carrier id is derived once for the coding and once for the UTID. Items whose block
        ' HS2 rejects become NoItemFoundWithId errors; today is passed as the blocking date along
        ' with the item's reason.
        Return BlockIdentificationCallItems.Where(Function(item) Not _hs2.BlockTicket(CompanyCode, GGlobal.MakeCoding(DataCarrierId(item.Identification)), GGlobal.MakeUTID(DataCarrierId(item.Identification)), GGlobal.EACHS2BlockingReason.eirNone, item.Reason, Today, Nothing)) _
            .Select(Function(item) New IdentificationError(item.Identification, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, item.Identification.ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' Lifts the carrier block; rejections are reported the same way as for blocking.
    ''' </summary>
    Protected Overrides Function UnblockIdentifications_Implementation(requestId As String, Identifications() As Identification) As IdentificationError()
        Return Identifications.Where(Function(identification) Not _hs2.UnBlockTicket(CompanyCode, GGlobal.MakeCoding(DataCarrierId(identification)), GGlobal.MakeUTID(DataCarrierId(identification)))) _
            .Select(Function(identification) New IdentificationError(identification, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, identification.ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' The item's Reason is forwarded to HS2 with each permission block.
    ''' </summary>
    Protected Overrides Function BlockPermissions_Implementation(requestId As String, BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError()
        Return BlockPermissionCallItems.Where(Function(item) Not SetPermissionBlocked(item.PermissionSerialNumber, True, item.Reason)) _
            .Select(Function(item) New PermissionError(item.PermissionSerialNumber, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithPermissionId, item.PermissionSerialNumber))).ToArray()
    End Function

    ''' <summary>
    ''' Unblocking passes no reason; serial numbers that have no mapping, or that HS2 rejects, are
    ''' reported as errors.
    ''' </summary>
    Protected Overrides Function UnblockPermissions_Implementation(requestId As String, PermissionSerialNumbers() As String) As PermissionError()
        Return PermissionSerialNumbers.Where(Function(number) Not SetPermissionBlocked(number, False, Nothing)) _
            .Select(Function(number) New PermissionError(number, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithPermissionId, number))).ToArray()
    End Function

    ''' <summary>
    ''' One carrier inquiry is made per identifier, even when several identifiers share a carrier.
    ''' Identifiers without a matching permission are left out of the result instead of being
    ''' reported.
    ''' </summary>
    Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(requestId As String, identifiers As List(Of GDTAPersist.ConsumptionIdentifier)) As ConsumptionItem()
        Dim result As New List(Of ConsumptionItem)
        For Each identifier In identifiers
            Dim permission = CarrierPermissions(Carrier(identifier.ACReservationId)).FirstOrDefault(Function(p) p.UPId = UPId(identifier.ACReservationId))
            ' Only the status is needed, so no serial number is passed.
            If permission IsNot Nothing Then result.Add(New ConsumptionItem(identifier.TicketItemId, identifier.ReservationId, permission.ToPermission(Nothing).Status))
        Next
        Return result.ToArray()
    End Function

    ''' <summary>The HS2 locations whose counters the server answers; one offline item when it does not answer.</summary>
    Protected Overrides Function CheckOnlineStatus_Implementation(requestId As String) As AccessLocationItem()
        ' Asks HS2 for its counters; each counter that comes back becomes an online location under
        ' its own name.
        Dim request As New GSDControl.GHS2Request(CompanyCode)
        request.AddInquiryCounter(GGlobal.EACHS2InquiryOption.eiocounter)
        If Not request.Send() Then Return {New AccessLocationItem("HS2", False)}
        Return request.GetAnswer().GetCounters().Select(Function(c) New AccessLocationItem(c.Name, True)).ToArray()
    End Function

    ''' <summary>
    ''' Returns False, and so produces an error upstream, when the serial number has no
    ''' access-control mapping; otherwise it returns HS2's own success flag for the block or
    ''' unblock.
    ''' </summary>
    Private Function SetPermissionBlocked(permissionSerialNumber As String, blocked As Boolean, reason As String) As Boolean
        Dim number = Session.Database.RetrieveACPermissionSerialNumber(permissionSerialNumber)
        If String.IsNullOrEmpty(number) Then Return False
        Dim carrierId = Carrier(number)
        If blocked Then
            ' The block targets the one UPId on the carrier and carries the reason and today's
            ' date.
            Return _hs2.BlockPermission(CompanyCode, GGlobal.MakeCoding(carrierId), GGlobal.MakeUTID(carrierId), UPId(number), GGlobal.EACHS2BlockingReason.eirNone, reason, Today, Nothing)
        End If
        Return _hs2.UnBlockPermission(CompanyCode, GGlobal.MakeCoding(carrierId), GGlobal.MakeUTID(carrierId), UPId(number))
    End Function

    ''' <summary>The permissions that HS2 holds on the data carrier, with their usage and the carrier's block.</summary>
    Private Function CarrierPermissions(carrierId As String) As List(Of HS2Permission)
        ' The coding and the UTID both derive from the same carrier id text.
        Dim coding = GGlobal.MakeCoding(carrierId), utid = GGlobal.MakeUTID(carrierId)
        Dim request As New GSDControl.GHS2Request(CompanyCode)
        ' Tickets and their permissions are requested in a single inquiry by combining the two
        ' options with Or.
        request.AddInquiryPermissions(coding, utid, GGlobal.EACHS2InquiryOption.eioticket Or GGlobal.EACHS2InquiryOption.eiopermissions, Nothing)
        ' A failed send is treated as a carrier with no permissions, so callers get Nothing or an
        ' empty result rather than an error.
        If Not request.Send() Then Return New List(Of HS2Permission)
        ' Flattens every inquiry's tickets into their permissions, tagging each with its ticket's
        ' blocked flag so that ToPermission can report the carrier block.
        Dim result = request.GetAnswer().Inquiries.SelectMany(Function(i) i.Tickets) _
            .SelectMany(Function(t) t.Permissions.Select(Function(p) New HS2Permission(p, t.Blocked))).ToList()
        ' GetPermissionUsage is called for each permission, against the same carrier, before the
        ' list is returned.
        For Each item In result
            _hs2.GetPermissionUsage(CompanyCode, coding, utid, item.Permission)
        Next
        Return result
    End Function

    ''' <summary>The data carrier as GHandShake reads it: a keycard by its serial, a barcode as a SWISSPASS paper ticket.</summary>
    Private Shared Function DataCarrierId(identification As Object) As String
        Select Case True
            ' Both the persisted and the GWSDTACommon descriptor types are accepted, so bookings
            ' and permission queries arrive at the same carrier id.
            Case TypeOf identification Is GDTAPersist.DataCarrierDescriptor : Return DirectCast(identification, GDTAPersist.DataCarrierDescriptor).SerialNumber
            Case TypeOf identification Is DataCarrierDescriptor : Return DirectCast(identification, DataCarrierDescriptor).SerialNumber
            ' A barcode is prefixed with the chip type's integer value and a hyphen, making the id
            ' "<number>-<identificator>".
            Case TypeOf identification Is GDTAPersist.BarcodeIdentification : Return $"{CInt(GDevice.GDeclaration.EChipType.SWISSPASS)}-{DirectCast(identification, GDTAPersist.BarcodeIdentification).Identificator}"
            Case TypeOf identification Is BarcodeIdentification : Return $"{CInt(GDevice.GDeclaration.EChipType.SWISSPASS)}-{DirectCast(identification, BarcodeIdentification).Identificator}"
        End Select
        ' Any other type, including Nothing, gives the empty string, which is then what the HS2
        ' calls receive as the carrier.
        Return ""
    End Function

    Private Shared Function Carrier(acNumber As String) As String
        ' The text before the first slash; Nothing gives the empty string, and a number without a
        ' slash gives the whole number.
        Return If(acNumber, "").Split("/"c)(0)
    End Function

    Private Shared Function UPId(acNumber As String) As String
        ' The text after the last slash, so "A1B2/DTA-ABC-7-42" gives "DTA-ABC-7-42"; a number
        ' without a slash gives the whole text.
        Return If(acNumber, "").Split("/"c).Last()
    End Function

    ''' <summary>An HS2 permission as the DTA service answers it: blocked when it or its data carrier is.</summary>
    Private Class HS2Permission
        ''' <summary>
        ''' The HS2 permission exactly as the inquiry returned it.
        ''' </summary>
        Public ReadOnly Permission As GPermission
        ''' <summary>
        ''' The blocked flag of the ticket, that is the carrier, under which the permission was
        ''' found.
        ''' </summary>
        Public ReadOnly CarrierBlocked As Boolean

        Public Sub New(permission As GPermission, carrierBlocked As Boolean)
            Me.Permission = permission
            Me.CarrierBlocked = carrierBlocked
        End Sub

        Public ReadOnly Property UPId As String
            Get
                Return Permission.UPId
            End Get
        End Property

        ''' <summary>
        ''' The serial number may be Nothing when the caller needs only the status.
        ''' </summary>
        Public Function ToPermission(permissionSerialNumber As String) As Permission
            Dim result As New Permission With {.PermissionSerialNumber = permissionSerialNumber, .ProductId = Permission.GetG7TicketCode()}
            Permission.GetG7Validity(result.ValidFrom, result.ValidTo)
            ' Blocking outranks use, so a blocked permission that was used reads Blocked.
            ' Otherwise a used permission reads Consumed and any other reads Valid; Invalidated is
            ' never produced here.
            result.Status = If(Permission.Blocked OrElse CarrierBlocked, PermissionStatusEnum.Blocked, If(Permission.PermissionUsed, PermissionStatusEnum.Consumed, PermissionStatusEnum.Valid))
            Return result
        End Function
    End Class

End Class

''' <summary>
''' The DTA service of a company whose access control is a T370 server: each booked ticket becomes a T370
''' permission, whose number is the ticket's access-control reservation and permission number.
''' </summary>
Public Class ContractorService
    Inherits GWSDTAService.ContractorService

    Public Sub New(session As Session, proxy As IApplicationProxy)
        MyBase.New(session, proxy)
    End Sub

    ''' <summary>
    ''' Each ticket is confirmed either with PublishedTicketNotFound, when its product has no
    ''' published ticket, or with OK after T370 has booked it; the start of validity passed to T370
    ''' is the item's ValidFrom.
    ''' </summary>
    Protected Overrides Sub BookTicketOrderItems_Implementation(requestId As String, orderId As String, sellerId As String, orderItems As List(Of GDTAPersist.TicketOrderItem))
        For Each item In orderItems
            ' The published ticket is looked up once per order item, so all of the item's tickets
            ' share the same outcome.
            Dim published = _proxy.GetPublishedTicket(item, Session.Catalog, Session.Database, Session.Logger)
            For Each ticket In item.TicketItems
                If published Is Nothing Then
                    SetConfirmation(ticket, GetErrorInfo(ErrorCodeEnum.PublishedTicketNotFound, item.ProductId))
                Else
                    ' The number that Book returns becomes the ticket's access-control serial
                    ' number and is then handed to the confirmation.
                    ticket.ACPermissionSerialNumber = T370Server.T370Server.Book(Session.Partner.CompanyCode.Value, published.ACProductCode, IdentificationText(ticket.Identification), item.ValidFrom)
                    SetConfirmation(ticket, GetErrorInfo(ErrorCodeEnum.OK), ticket.ACPermissionSerialNumber)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Cancels each ticket by its access-control reservation number. Any ticket that T370 refuses
    ''' to cancel is reported as already cancelled, so an empty array means every cancel succeeded;
    ''' for example, with three tickets and the second refused, the result is one error carrying
    ''' that ticket's Id and ReservationNumber.
    ''' </summary>
    Protected Overrides Function CancelTicketOrderItem_Implementation(requestId As String, ticketOrderItem As GDTAPersist.TicketOrderItem) As CancelationError()
        Return ticketOrderItem.TicketItems.Where(Function(t) Not T370Server.T370Server.Cancel(t.ACReservationNumber)) _
            .Select(Function(t) New CancelationError(t.Id, t.ReservationNumber, GetErrorInfo(ErrorCodeEnum.TicketItemAlreadyCancelled))).ToArray()
    End Function

    Protected Overrides Function GetPermission_Implementation(requestId As String, PermissionSerialNumber As String) As Permission
        ' The database maps the DTA serial number to the T370 number, and T370 is then asked for
        ' that permission; the result is Nothing when T370 finds none.
        Dim permission = T370Server.T370Server.Find(Session.Database.RetrieveACPermissionSerialNumber(PermissionSerialNumber))
        ' The answer keeps the caller's serial number, not the T370 number.
        Return If(permission Is Nothing, Nothing, ToPermission(PermissionSerialNumber, permission))
    End Function

    ''' <summary>
    ''' T370 is searched by the identification's text form. Both date bounds test ValidFrom: with
    ''' StartDate 1 May and EndDate 31 May, a permission starting 10 May is kept and one starting 2
    ''' June is dropped. OnlyValidOnes is applied after mapping, so it sees the computed status.
    ''' </summary>
    Protected Overrides Function GetPermissions_Implementation(requestId As String, Identification As Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission()
        Return T370Server.T370Server.FindByIdentification(Identification.ToString()) _
            .Where(Function(p) (Not StartDateSpecified OrElse p.ValidFrom >= StartDate) AndAlso (Not EndDateSpecified OrElse p.ValidFrom <= EndDate)) _
            .Select(Function(p) ToPermission(Session.Database.RetrievePermissionSerialNumber(p.Number), p)) _
            .Where(Function(p) Not OnlyValidOnes OrElse p.Status = PermissionStatusEnum.Valid).ToArray()
    End Function

    ''' <summary>
    ''' Identifications whose block T370 rejects come back as NoItemFoundWithId errors, so an empty
    ''' array means all of them were blocked.
    ''' </summary>
    Protected Overrides Function BlockIdentifications_Implementation(requestId As String, BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
        Return BlockIdentificationCallItems.Where(Function(item) Not T370Server.T370Server.SetIdentificationBlocked(item.Identification.ToString(), True)) _
            .Select(Function(item) New IdentificationError(item.Identification, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, item.Identification.ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' The same call as blocking, with the flag False; rejections are reported the same way.
    ''' </summary>
    Protected Overrides Function UnblockIdentifications_Implementation(requestId As String, Identifications() As Identification) As IdentificationError()
        Return Identifications.Where(Function(identification) Not T370Server.T370Server.SetIdentificationBlocked(identification.ToString(), False)) _
            .Select(Function(identification) New IdentificationError(identification, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, identification.ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' Blocking and unblocking share SetPermissionsBlocked and differ only in the flag.
    ''' </summary>
    Protected Overrides Function BlockPermissions_Implementation(requestId As String, BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError()
        Return SetPermissionsBlocked(BlockPermissionCallItems.Select(Function(item) item.PermissionSerialNumber), True)
    End Function

    Protected Overrides Function UnblockPermissions_Implementation(requestId As String, PermissionSerialNumbers() As String) As PermissionError()
        Return SetPermissionsBlocked(PermissionSerialNumbers, False)
    End Function

    ''' <summary>
    ''' Each identifier is looked up by its access-control reservation id. Identifiers that T370
    ''' does not know are dropped rather than reported, so the result can be shorter than the input.
    ''' </summary>
    Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(requestId As String, identifiers As List(Of GDTAPersist.ConsumptionIdentifier)) As ConsumptionItem()
        Return identifiers.Select(Function(i) New With {i, .Permission = T370Server.T370Server.Find(i.ACReservationId)}).Where(Function(x) x.Permission IsNot Nothing) _
            .Select(Function(x) New ConsumptionItem(x.i.TicketItemId, x.i.ReservationId, Status(x.Permission))).ToArray()
    End Function

    ''' <summary>The T370 server is the one access location, online when it answers so.</summary>
    Protected Overrides Function CheckOnlineStatus_Implementation(requestId As String) As AccessLocationItem()
        Return {New AccessLocationItem("T370", T370Server.T370Server.IsOnline())}
    End Function

    ''' <summary>
    ''' Each DTA serial number is turned into its T370 number before the block flag is set; numbers
    ''' that T370 rejects become NoItemFoundWithPermissionId errors carrying the caller's number.
    ''' </summary>
    Private Function SetPermissionsBlocked(permissionSerialNumbers As IEnumerable(Of String), blocked As Boolean) As PermissionError()
        Return permissionSerialNumbers.Where(Function(number) Not T370Server.T370Server.SetPermissionBlocked(Session.Database.RetrieveACPermissionSerialNumber(number), blocked)) _
            .Select(Function(number) New PermissionError(number, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithPermissionId, number))).ToArray()
    End Function

    Private Function ToPermission(permissionSerialNumber As String, permission As T370Permission) As Permission
        Return New Permission With {.PermissionSerialNumber = permissionSerialNumber, .ProductId = permission.ProductCode,
            .ValidFrom = permission.ValidFrom, .Status = Status(permission)}
    End Function

    ''' <summary>
    ''' Cancellation outranks blocking, so a permission that is both cancelled and blocked reads
    ''' Invalidated. Otherwise it is Blocked when either it or its identification is blocked, and
    ''' Valid if neither is; Consumed is never produced here.
    ''' </summary>
    Private Shared Function Status(permission As T370Permission) As PermissionStatusEnum
        If permission.IsCancelled Then Return PermissionStatusEnum.Invalidated
        If permission.IsBlocked OrElse T370Server.T370Server.IsIdentificationBlocked(permission.Identification) Then Return PermissionStatusEnum.Blocked
        Return PermissionStatusEnum.Valid
    End Function

    ''' <summary>The identification as the access-control system knows it, as GWSDTACommon writes it.</summary>
    Private Shared Function IdentificationText(identification As GDTAPersist.AbstractIdentification) As String
        ' Copies the chip id, serial and Luhn number into the GWSDTACommon descriptor, so that
        ' type's ToString gives the text.
        If TypeOf identification Is GDTAPersist.DataCarrierDescriptor Then
            With DirectCast(identification, GDTAPersist.DataCarrierDescriptor)
                Return New DataCarrierDescriptor With {.ChipId = .ChipId, .SerialNumber = .SerialNumber, .LuhnNumber = .LuhnNumber}.ToString()
            End With
        End If
        ' A barcode yields its identificator; any other identification type, or Nothing, yields
        ' Nothing.
        Return TryCast(identification, GDTAPersist.BarcodeIdentification)?.Identificator
    End Function

End Class

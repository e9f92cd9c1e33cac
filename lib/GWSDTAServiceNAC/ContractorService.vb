''' <summary>
''' The DTA service of a company without an access-control system: orders are booked and cancelled in the DTA
''' database alone, permissions are those of the booked tickets, and there is nothing to block or to check online.
''' </summary>
Public Class ContractorService
    Inherits GWSDTAService.ContractorService

    Public Sub New(session As Session, proxy As IApplicationProxy)
        MyBase.New(session, proxy)
    End Sub

    Protected Overrides Sub BookTicketOrderItems_Implementation(requestId As String, orderId As String, sellerId As String, orderItems As List(Of GDTAPersist.TicketOrderItem))
        For Each ticketItem In orderItems.SelectMany(Function(item) item.TicketItems)
            SetConfirmation(ticketItem, GetErrorInfo(ErrorCodeEnum.OK))
        Next
    End Sub

    ''' <summary>No ticket holds an access-control reservation here, so nothing is left to cancel.</summary>
    Protected Overrides Function CancelTicketOrderItem_Implementation(requestId As String, ticketOrderItem As GDTAPersist.TicketOrderItem) As CancelationError()
        Return {}
    End Function

    ''' <summary>The permission of the booked ticket with this serial number: valid, or invalidated once cancelled.</summary>
    Protected Overrides Function GetPermission_Implementation(requestId As String, PermissionSerialNumber As String) As Permission
        Dim item = TryCast(Session.Database.RetrieveOrderItemOfPermission(Session.Partner, PermissionSerialNumber, EOperationType.CREATE_PRODUCT, GDTAPersist.PersistenceDepthEnum.Shallow), GDTAPersist.TicketOrderItem)
        Dim ticket = item?.TicketItems.FirstOrDefault(Function(t) t.PermissionSerialNumber = PermissionSerialNumber)
        If ticket Is Nothing Then Return Nothing
        Return New Permission With {
            .PermissionSerialNumber = ticket.PermissionSerialNumber, .ProductId = item.ProductId, .ValidFrom = item.ValidFrom,
            .Status = If(ticket.IsCanceled, PermissionStatusEnum.Invalidated, PermissionStatusEnum.Valid)}
    End Function

    ''' <summary>The permissions of the booked tickets on the identification whose validity starts within the dates given.</summary>
    Protected Overrides Function GetPermissions_Implementation(requestId As String, Identification As Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission()
        Return Session.Database.RetrievePermissionSerialNumbers(Session.Partner, GetPersistIdentification(Identification)) _
            .Select(Function(number) GetPermission_Implementation(requestId, number)) _
            .Where(Function(p) (Not StartDateSpecified OrElse p.ValidFrom >= StartDate) AndAlso (Not EndDateSpecified OrElse p.ValidFrom <= EndDate) AndAlso
                               (Not OnlyValidOnes OrElse p.Status = PermissionStatusEnum.Valid)).ToArray()
    End Function

    Protected Overrides Function BlockIdentifications_Implementation(requestId As String, BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
        Return BlockIdentificationCallItems.Select(Function(item) New IdentificationError(item.Identification, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature))).ToArray()
    End Function

    Protected Overrides Function UnblockIdentifications_Implementation(requestId As String, Identifications() As Identification) As IdentificationError()
        Return Identifications.Select(Function(identification) New IdentificationError(identification, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature))).ToArray()
    End Function

    Protected Overrides Function BlockPermissions_Implementation(requestId As String, BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError()
        Return BlockPermissionCallItems.Select(Function(item) New PermissionError(item.PermissionSerialNumber, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature))).ToArray()
    End Function

    Protected Overrides Function UnblockPermissions_Implementation(requestId As String, PermissionSerialNumbers() As String) As PermissionError()
        Return PermissionSerialNumbers.Select(Function(number) New PermissionError(number, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature))).ToArray()
    End Function

    Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(requestId As String, identifiers As List(Of GDTAPersist.ConsumptionIdentifier)) As ConsumptionItem()
        Return {}
    End Function

    ''' <summary>No access location: the empty list.</summary>
    Protected Overrides Function CheckOnlineStatus_Implementation(requestId As String) As AccessLocationItem()
        Return {}
    End Function

End Class

' Lists the operations of the contractor web service. They cover the product catalog and
' contractor data, booking and cancelling orders, blocking and unblocking identifications, and
' checking consumption and online status. They also cover cancelling ticket items, reading,
' blocking and unblocking permissions, and reporting the version. Most batch calls take an array
' of items and return an array of per-item errors or results.
Imports GWSDTACommon

Public Interface IContractorService

    Function GetProductCatalog() As Catalog
    Function GetContractorData() As Contractor
    Function BookOrders(OrderInformations() As OrderInformation) As OrderConfirmation()
    Function CancelItems(ItemIdentifiers() As ItemIdentifier) As CancelationError()
    Function BlockIdentifications(BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()
    Function UnblockIdentifications(Identifications() As Identification) As IdentificationError()
    Function CheckOrderConsumptionStatus(ConsumptionIdentifierList As ConsumptionIdentifier()) As GWSDTACommon.ConsumptionItem()
    Function CheckOnlineStatus() As AccessLocationItem()

#Region "Ticket item cancellation and permissions"
    Function CancelTicketItems(TicketItemIdentifiers() As TicketItemIdentifier) As CancelationError()
    Function GetPermission(PermissionSerialNumber As String) As Permission
    Function GetPermissions(Identification As Identification, _
        StartDate As Date, StartDateSpecified As Boolean, _
        EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission()
    Function BlockPermissions(BlockPermissionCallItems As BlockPermissionCallItem()) As PermissionError()
    Function UnblockPermissions(PermissionSerialNumbers As String()) As PermissionError()
#End Region

    Function GetVersion() As GWSDTACommon.Version

End Interface

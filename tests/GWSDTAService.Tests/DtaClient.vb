''' <summary>
''' A SOAP client of ContractorService.asmx: the operations as the service declares them, sent over HTTP.
''' </summary>
<WebServiceBinding(Name:="ContractorServiceSoap", Namespace:=DtaClient.Service)>
Public Class DtaClient
    Inherits SoapHttpClientProtocol

    ''' <summary>
    ''' Service is the binding namespace and the prefix of every SOAPAction; Messages holds the
    ''' request and response wrappers; Sales, Common and Perm hold array items.
    ''' </summary>
    Public Const Service = "http://www.torvozo.com/contractor/dtaservice/v9/contractorservice"
    Public Const Messages = "http://www.torvozo.com/contractor/dtaservice/v9/contractormessages"
    Public Const Sales = "http://www.torvozo.com/contractor/dtaservice/v9/sales"
    Public Const Common = "http://www.torvozo.com/contractor/dtaservice/v9/common"
    Public Const Perm = "http://www.torvozo.com/contractor/dtaservice/v9/permission"

    ''' <summary>
    ''' The name must match the string in each SoapHeader attribute, because the protocol finds the
    ''' member by that name and writes its value into the SOAP header of every call.
    ''' </summary>
    Public AuthenticationHeaderValue As AuthenticationHeader

    ''' <summary>
    ''' The endpoint is only set here, so every instance needs an explicit URL.
    ''' </summary>
    Public Sub New(url As String, header As AuthenticationHeader)
        Me.Url = url
        AuthenticationHeaderValue = header
    End Sub

    ''' <summary>
    ''' The action is Service plus "/GetProductCatalog", and the body is wrapped in
    ''' GetProductCatalogRequest in the Messages namespace as document/literal.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/GetProductCatalog", RequestElementName:="GetProductCatalogRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetProductCatalog() As <XmlElement("Catalog")> Catalog
        ' Invoke finds this method's metadata by the name string, so the string must equal the
        ' method name; element 0 of the returned array is the response value.
        Return Invoke("GetProductCatalog", New Object() {})(0)
    End Function

    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/GetContractorData", RequestElementName:="GetContractorDataRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetContractorData() As <XmlElement("Contractor")> Contractor
        Return Invoke("GetContractorData", New Object() {})(0)
    End Function

    ''' <summary>
    ''' Orders are serialized as OrderInformationItem elements in Sales; IsNullable False leaves out
    ''' Nothing entries instead of writing them as nil.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/BookOrders", RequestElementName:="BookOrdersRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function BookOrders(<XmlArrayItem("OrderInformationItem", Namespace:=Sales, IsNullable:=False)> OrderInformations As OrderInformation()) As <XmlArray("OrderConfirmations"), XmlArrayItem(Namespace:=Sales, IsNullable:=False)> OrderConfirmation()
        ' The arguments array must list the parameters in declaration order.
        Return Invoke("BookOrders", New Object() {OrderInformations})(0)
    End Function

    ''' <summary>
    ''' The response is read from CancelationErrorList, with items in Common.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/CancelItems", RequestElementName:="CancelItemsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function CancelItems(<XmlArrayItem(IsNullable:=False)> ItemIdentifiers As ItemIdentifier()) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:=Common, IsNullable:=False)> CancelationError()
        Return Invoke("CancelItems", New Object() {ItemIdentifiers})(0)
    End Function

    ''' <summary>
    ''' Same response shape as CancelItems, for ticket items.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/CancelTicketItems", RequestElementName:="CancelTicketItemsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function CancelTicketItems(<XmlArrayItem(IsNullable:=False)> TicketItemIdentifiers As TicketItemIdentifier()) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:=Common, IsNullable:=False)> CancelationError()
        Return Invoke("CancelTicketItems", New Object() {TicketItemIdentifiers})(0)
    End Function

    ''' <summary>
    ''' Blocking takes call items; unblocking below takes plain Identification values, and both
    ''' return IdentificationErrorList.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/BlockIdentifications", RequestElementName:="BlockIdentificationsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function BlockIdentifications(<XmlArrayItem(IsNullable:=False)> BlockIdentificationCallItems As BlockIdentificationCallItem()) As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:=Common, IsNullable:=False)> IdentificationError()
        Return Invoke("BlockIdentifications", New Object() {BlockIdentificationCallItems})(0)
    End Function

    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/UnblockIdentifications", RequestElementName:="UnblockIdentificationsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function UnblockIdentifications(<XmlArrayItem(Namespace:=Common, IsNullable:=False)> Identifications As Identification()) As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:=Common, IsNullable:=False)> IdentificationError()
        Return Invoke("UnblockIdentifications", New Object() {Identifications})(0)
    End Function

    ''' <summary>
    ''' Both the request list items and the response list items are in Sales.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/CheckOrderConsumptionStatus", RequestElementName:="CheckOrderConsumptionStatusRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function CheckOrderConsumptionStatus(<XmlArrayItem(Namespace:=Sales, IsNullable:=False)> ConsumptionIdentifierList As ConsumptionIdentifier()) As <XmlArray("ConsumptionList"), XmlArrayItem(Namespace:=Sales, IsNullable:=False)> ConsumptionItem()
        Return Invoke("CheckOrderConsumptionStatus", New Object() {ConsumptionIdentifierList})(0)
    End Function

    ''' <summary>
    ''' The item namespace is written inline rather than taken from one of the constants.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/CheckOnlineStatus", RequestElementName:="CheckOnlineStatusRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function CheckOnlineStatus() As <XmlArray("SystemAvailabilities"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor", IsNullable:=False)> AccessLocationItem()
        Return Invoke("CheckOnlineStatus", New Object() {})(0)
    End Function

    ''' <summary>
    ''' Sends one serial number as a simple element and gets back a single Permission element.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/GetPermission", RequestElementName:="GetPermissionRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetPermission(PermissionSerialNumber As String) As <XmlElement("Permission")> Permission
        Return Invoke("GetPermission", New Object() {PermissionSerialNumber})(0)
    End Function

    ''' <summary>
    ''' StartDateSpecified and EndDateSpecified are not sent themselves; with XmlSerializer's
    ''' Specified rule a False value leaves StartDate or EndDate out of the request.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/GetPermissions", RequestElementName:="GetPermissionsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetPermissions(Identification As Identification, StartDate As Date, <XmlIgnore> StartDateSpecified As Boolean, EndDate As Date, <XmlIgnore> EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As <XmlArray("Permissions"), XmlArrayItem(Namespace:=Perm, IsNullable:=False)> Permission()
        ' The Specified flags sit in their declared positions in the arguments array so that they
        ' line up with their dates.
        Return Invoke("GetPermissions", New Object() {Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes})(0)
    End Function

    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/BlockPermissions", RequestElementName:="BlockPermissionsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function BlockPermissions(<XmlArrayItem(Namespace:=Perm, IsNullable:=False)> BlockPermissionCallItems As BlockPermissionCallItem()) As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:=Common, IsNullable:=False)> PermissionError()
        Return Invoke("BlockPermissions", New Object() {BlockPermissionCallItems})(0)
    End Function

    ''' <summary>
    ''' Each plain string is written as a PermissionSerialNumber element in Perm.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/UnblockPermissions", RequestElementName:="UnblockPermissionsRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function UnblockPermissions(<XmlArrayItem("PermissionSerialNumber", Namespace:=Perm, IsNullable:=False)> PermissionSerialNumbers As String()) As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:=Common, IsNullable:=False)> PermissionError()
        Return Invoke("UnblockPermissions", New Object() {PermissionSerialNumbers})(0)
    End Function

    ''' <summary>
    ''' The return type is qualified with GWSDTACommon, so Version names the service's type.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue"), SoapDocumentMethod(Service & "/GetVersion", RequestElementName:="GetVersionRequest", RequestNamespace:=Messages, ResponseNamespace:=Messages, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetVersion() As <XmlElement("Version")> GWSDTACommon.Version
        Return Invoke("GetVersion", New Object() {})(0)
    End Function
End Class

' Exposes contractor operations (catalog and contractor data, order booking, cancellation,
' blocking and unblocking of identifications and permissions, consumption and availability checks,
' version) as a SOAP web service, and passes each call on to a service object. Every web method
' follows the same order: create a session with GGlobal.CreateSession, open it with its own
' EContractorService value and, except in GetVersion, the authentication header, fetch the service
' for that session with GGlobal.GetService, and return its result. Failures are traced through the
' session's logger before they leave the method, and the session is closed in a Finally block
' whether the call succeeds or not. The only state the methods share is the
' AuthenticationHeaderValue property, which the SOAP framework fills from the request header named
' in each method's SoapHeader attribute.
Imports GDta.GDeclaration
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization
Imports GDta
Imports vb = Microsoft.VisualBasic
Imports GWSDTACommon
Imports GWSDTAService

Namespace GWSDTA
  ''' <summary>
  ''' Declares a document/literal SOAP service that claims WS-I Basic Profile 1.1 conformance. All
  ''' operations use wrapped parameters, with request and response elements in one shared messages
  ''' namespace, so the element names in the attributes below are part of the wire contract.
  ''' </summary>
  <WebService(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractorservice"),
  WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1),
  Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
  Public Class ContractorService
    Inherits System.Web.Services.WebService
    Implements IContractorService

#Region "Implemented Interface methods"

    ''' <summary>
    ''' Returns the product catalog as a single Catalog element. It takes no arguments beyond the
    ''' authentication header.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetProductCatalog",
                             RequestElementName:="GetProductCatalogRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function GetProductCatalog() As <XmlElement(ElementName:="Catalog")> Catalog _
        Implements IContractorService.GetProductCatalog

      ' Starts as Nothing. The Return after the Try block runs only when no exception escaped, so
      ' callers never receive this initial value through a failure path.
      Dim result As Catalog = Nothing
      ' Created before Try so that both the Catch block (for its logger) and the Finally block
      ' (for Close) can reach it. If CreateSession itself throws, there is no session to log to or
      ' close, and the exception leaves unchanged.
      Dim session As ISession = GGlobal.CreateSession()

      Try
        ' Open sits inside Try, so if it throws, the exception is still logged and the session is
        ' still closed. The enum value tells the session which operation is running.
        session.Open(EContractorService.GetProductCatalog, Me.AuthenticationHeaderValue)

        ' GetService is given the session only after Open has run. Every method below keeps this
        ' order.
        result = GGlobal.GetService(session).GetProductCatalog

      Catch ex As Exception
        ' Traced at error level. BookOrders is the only method that uses a lower level.
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        ' A bare Throw rethrows the same exception object with its original stack trace, so the
        ' SOAP layer turns it into a fault itself.
        Throw
      Finally
        ' Runs on success and on failure, after the Catch block has logged, so the logger is used
        ' before the session is closed.
        session.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Returns the data of the contractor the request is made for, as one Contractor element. It
    ''' has the same structure as GetProductCatalog.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetContractorData",
                             RequestElementName:="GetContractorDataRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function GetContractorData() As <XmlElement(ElementName:="Contractor")> Contractor _
        Implements IContractorService.GetContractorData

      Dim result As Contractor = Nothing
      Dim session As ISession = GGlobal.CreateSession()

      Try
        session.Open(EContractorService.GetContractorData, Me.AuthenticationHeaderValue)

        ' Takes no argument. Whatever selects the contractor comes from the session opened with
        ' the authentication header.
        result = GGlobal.GetService(session).GetContractorData

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Books a batch of orders and returns one confirmation array. Incoming items are read as
    ''' OrderInformationItem elements in the sales namespace, and Nothing entries are not allowed in
    ''' either array. Error handling differs from the other methods.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue")>
    <SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BookOrders",
                    RequestElementName:="BookOrdersRequest",
                    RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                    ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                    Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                      ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function BookOrders(<XmlArrayItem("OrderInformationItem", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> _
     ByVal OrderInformations() As GWSDTACommon.OrderInformation) _
    As <XmlArray("OrderConfirmations"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> GWSDTACommon.OrderConfirmation() Implements IContractorService.BookOrders

      ' The session is created outside Try here too. A failure in CreateSession therefore is not
      ' converted by CreateSoapException.
      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.BookOrders, Me.AuthenticationHeaderValue)

        ' Returns from inside Try, and the Finally block still closes the session before the array
        ' leaves the method. No local result variable is needed.
        Return GGlobal.GetService(session).BookOrders(OrderInformations)

      Catch ex As Exception
        ' Logged at Warning level, not ErrorLevel, so booking failures appear with a lower
        ' severity in the trace than failures of the other operations.
        session.Logger.TraceException(GWSDTAService.LogLevel.Warning, ex)
        ' Replaces the original exception with a new SoapException built from its message and its
        ' first inner message. The client sees that text, but the original exception type and
        ' stack trace are not passed on.
        Throw CreateSoapException(ex)
      Finally
        session.Close()
      End Try

    End Function

    ''' <summary>
    ''' Cancels the given items. It returns a list of cancellation errors in the common namespace,
    ''' wrapped as CancelationErrorList.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelItems",
                             RequestElementName:="CancelItemsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function CancelItems(<XmlArrayItem(IsNullable:=False)> _
     ByVal ItemIdentifiers() As GWSDTACommon.ItemIdentifier) _
        As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.CancelationError() _
        Implements IContractorService.CancelItems

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.CancelItems, Me.AuthenticationHeaderValue)

        ' The array is passed on as received. Whatever an empty or missing list means is decided
        ' by the service, not here.
        Return GGlobal.GetService(session).CancelItems(ItemIdentifiers)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Same as CancelItems, but takes ticket item identifiers. The error list uses the same
    ''' CancelationErrorList element name and item type.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelTicketItems",
                             RequestElementName:="CancelTicketItemsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function CancelTicketItems(<XmlArrayItem(IsNullable:=False)> _
        ByVal TicketItemIdentifiers() As GWSDTACommon.TicketItemIdentifier) _
        As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.CancelationError() _
        Implements IContractorService.CancelTicketItems

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.CancelTicketItems, Me.AuthenticationHeaderValue)

        ' Any exception from the service is logged and rethrown unchanged; it is not wrapped like
        ' the exceptions in BookOrders.
        Return GGlobal.GetService(session).CancelTicketItems(TicketItemIdentifiers)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Blocks identifications. Each call item is one element of the input array, and problems come
    ''' back as IdentificationErrorList entries.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockIdentifications",
                             RequestElementName:="BlockIdentificationsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function BlockIdentifications(<XmlArrayItem(IsNullable:=False)> _
        ByVal BlockIdentificationCallItems() As GWSDTACommon.BlockIdentificationCallItem) _
        As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.IdentificationError() _
        Implements IContractorService.BlockIdentifications

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.BlockIdentifications, Me.AuthenticationHeaderValue)

        ' The result is passed through as is; this method does not add or filter error entries.
        Return GGlobal.GetService(session).BlockIdentifications(BlockIdentificationCallItems)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Reverses a block. It takes plain Identification values (not call items like
    ''' BlockIdentifications) and reports problems in the same IdentificationErrorList format.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockIdentifications",
                             RequestElementName:="UnblockIdentificationsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function UnblockIdentifications(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> _
        ByVal Identifications() As GWSDTACommon.Identification) _
        As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.IdentificationError() _
        Implements IContractorService.UnblockIdentifications

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.UnblockIdentifications, Me.AuthenticationHeaderValue)

        ' Uses the same session pattern as BlockIdentifications, but with its own
        ' EContractorService value, so the two operations are told apart when the session is
        ' opened.
        Return GGlobal.GetService(session).UnblockIdentifications(Identifications)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try

    End Function


    ''' <summary>
    ''' Looks up the consumption state of orders. Both the identifier list and the resulting
    ''' ConsumptionList use the sales namespace.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOrderConsumptionStatus",
                             RequestElementName:="CheckOrderConsumptionStatusRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function CheckOrderConsumptionStatus(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> _
        ByVal ConsumptionIdentifierList() As GWSDTACommon.ConsumptionIdentifier) _
        As <XmlArray("ConsumptionList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> GWSDTACommon.ConsumptionItem() _
        Implements IContractorService.CheckOrderConsumptionStatus

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.CheckOrderConsumptionStatus, Me.AuthenticationHeaderValue)

        ' Returns one array for the whole list of identifiers, which is passed on in a single
        ' call.
        Return GGlobal.GetService(session).CheckOrderConsumptionStatus(ConsumptionIdentifierList)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Reports system availability as AccessLocationItem entries wrapped in SystemAvailabilities.
    ''' The only input is the authentication header.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOnlineStatus",
                             RequestElementName:="CheckOnlineStatusRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function CheckOnlineStatus() _
        As <XmlArray("SystemAvailabilities"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor", IsNullable:=False)> GWSDTACommon.AccessLocationItem() _
        Implements IContractorService.CheckOnlineStatus

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.CheckOnlineStatus, Me.AuthenticationHeaderValue)

        ' The call has empty parentheses because the operation takes no request data; the session
        ' carries the caller context.
        Return GGlobal.GetService(session).CheckOnlineStatus()

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Fetches one permission by its serial number. The string is passed on unchecked, so an empty
    ''' or Nothing value reaches the service as is.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermission",
                             RequestElementName:="GetPermissionRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function GetPermission(ByVal PermissionSerialNumber As String _
                       ) As <XmlElement(ElementName:="Permission")> GWSDTACommon.Permission _
                      Implements IContractorService.GetPermission

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.GetPermission, Me.AuthenticationHeaderValue)

        Return GGlobal.GetService(session).GetPermission(PermissionSerialNumber)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Lists permissions for one identification, optionally limited to a date range and to valid
    ''' permissions only. The two Boolean Specified flags are marked XmlIgnore, so they are not
    ''' elements of their own in the message.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermissions",
                             RequestElementName:="GetPermissionsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function GetPermissions(ByVal Identification As GWSDTACommon.Identification,
                       ByVal StartDate As Date,
                       <System.Xml.Serialization.XmlIgnore()> ByVal StartDateSpecified As Boolean,
                       ByVal EndDate As Date,
                       <System.Xml.Serialization.XmlIgnore()> ByVal EndDateSpecified As Boolean,
                       ByVal OnlyValidOnes As Boolean) _
                      As <XmlArray("Permissions"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> GWSDTACommon.Permission() _
                      Implements IContractorService.GetPermissions

      ' Date is a value type, so an omitted StartDate or EndDate still arrives as a Date value.
      ' The Specified flags forwarded below are the only signal here of whether each date was
      ' given.
      Dim session As ISession = GGlobal.CreateSession()

      Try
        session.Open(EContractorService.GetPermissions, Me.AuthenticationHeaderValue)

        ' All six arguments are forwarded in declaration order. Each Specified flag sits directly
        ' after its date, and reordering them would pair a flag with the wrong date.
        Return GGlobal.GetService(session).GetPermissions(Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Blocks permissions described by call items in the permission namespace. Problems come back
    ''' as PermissionErrorList entries in the common namespace.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockPermissions",
                             RequestElementName:="BlockPermissionsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function BlockPermissions(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal BlockPermissionCallItems() As GWSDTACommon.BlockPermissionCallItem) _
        As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.PermissionError() _
        Implements IContractorService.BlockPermissions

      Dim session As ISession = GGlobal.CreateSession()

      Try

        session.Open(EContractorService.BlockPermissions, Me.AuthenticationHeaderValue)

        ' The result is passed through unchanged. Any exception is logged at error level and
        ' rethrown.
        Return GGlobal.GetService(session).BlockPermissions(BlockPermissionCallItems)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function

    ''' <summary>
    ''' Unblocks permissions given only by serial number. Each string arrives as a
    ''' PermissionSerialNumber element, and Nothing entries are not allowed.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockPermissions",
                             RequestElementName:="UnblockPermissionsRequest",
                             RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                             Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function UnblockPermissions(<XmlArrayItem("PermissionSerialNumber", IsNullable:=False, Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission")> ByVal PermissionSerialNumbers() As String) _
        As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.PermissionError() _
        Implements IContractorService.UnblockPermissions

      Dim session As ISession = GGlobal.CreateSession()

      Try
        session.Open(EContractorService.UnblockPermissions, Me.AuthenticationHeaderValue)

        ' Produces the same PermissionErrorList shape as BlockPermissions, so clients can handle
        ' both results alike.
        Return GGlobal.GetService(session).UnblockPermissions(PermissionSerialNumbers)

      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try
    End Function


    ''' <summary>
    ''' Returns the service version as one Version element. Unlike every other method, it does not
    ''' pass the authentication header on when opening the session.
    ''' </summary>
    <WebMethod(), SoapHeader("AuthenticationHeaderValue"),
        SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetVersion",
                      RequestElementName:="GetVersionRequest",
                      RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                      ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages",
                      Use:=System.Web.Services.Description.SoapBindingUse.Literal,
                      ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Overridable Function GetVersion() As <XmlElement(ElementName:="Version")> GWSDTACommon.Version _
        Implements IContractorService.GetVersion
      ' Kept in a local variable and returned after Try, as in GetProductCatalog and
      ' GetContractorData.
      Dim result As GWSDTACommon.Version = Nothing
      Dim session As ISession = GGlobal.CreateSession()

      Try
        ' Open is called with only the operation value. The header property is still declared in
        ' the SoapHeader attribute, but its value is not given to the session.
        session.Open(EContractorService.GetVersion)

        result = GGlobal.GetService(session).GetVersion()
      Catch ex As Exception
        session.Logger.TraceException(GWSDTAService.LogLevel.ErrorLevel, ex)
        Throw
      Finally
        session.Close()
      End Try

      Return result
    End Function

#End Region

#Region "Private declarations"

    ''' <summary>
    ''' Receives the SOAP authentication header. Each web method names this property in its
    ''' SoapHeader attribute, so the framework assigns it from the request before the method body
    ''' runs.
    ''' </summary>
    <XmlElement(ElementName:="AuthenticationHeaderValue")>
    Public Property AuthenticationHeaderValue() As GWSDTACommon.AuthenticationHeader
      Get
        Return _authenticationHeaderValue
      End Get
      Set(ByVal value As GWSDTACommon.AuthenticationHeader)
        ' Rejects Nothing with ArgumentNullException. Together with the initialized field, this
        ' means the getter never returns Nothing.
        If value Is Nothing Then
          Throw New ArgumentNullException("AuthenticationHeaderValue")
        Else
          _authenticationHeaderValue = value
        End If
      End Set
    End Property
    ''' <summary>
    ''' Starts as a new, empty header object, so the getter has a value even before any assignment.
    ''' </summary>
    Private _authenticationHeaderValue As New GWSDTACommon.AuthenticationHeader

    ''' <summary>
    ''' Builds the fault that BookOrders throws. The message is the exception's message, followed by
    ''' the first inner exception's message when there is one; deeper inner exceptions are not
    ''' included.
    ''' </summary>
    Private Function CreateSoapException(ByVal ex As Exception) As System.Web.Services.Protocols.SoapException
      ' Seeded with the outer message. With no inner exception, the fault text is exactly
      ' ex.Message.
      Dim builder As New Text.StringBuilder(ex.Message)

      If ex.InnerException IsNot Nothing Then
        ' The first AppendLine ends the outer message line. The second adds the inner message plus
        ' another line terminator. For example, "Booking failed" with inner "Timeout" gives
        ' "Booking failed", a newline, "Timeout" and a newline.
        builder.AppendLine().AppendLine(ex.InnerException.Message)
      End If

      ' The fault code is a qualified name made of the local name "serverFaultCode" with an empty
      ' namespace. The built text becomes the fault's message.
      Return New System.Web.Services.Protocols.SoapException(builder.ToString(),
                                                           New XmlQualifiedName("serverFaultCode"))

    End Function

#End Region
  End Class

End Namespace

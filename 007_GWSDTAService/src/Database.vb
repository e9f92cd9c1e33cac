Imports GWSDTACommon

Public Class Database
    Implements IDisposable

    ''' <summary>
    ''' The one connection object, created in the constructor and owned by this instance. Every
    ''' query and write uses it, and Dispose releases it, so concurrent use of one Database shares
    ''' one connection.
    ''' </summary>
    Private ReadOnly _mdb As GBasic.GMDB
    ''' <summary>
    ''' Gates BeginTransaction and EndTransaction. When it is False, both methods return at once,
    ''' without touching _mdb and without writing a log entry.
    ''' </summary>
    Private ReadOnly _useSqlTransaction As Boolean
    ''' <summary>
    ''' May be Nothing. Every trace call uses ?., so without a logger the database work still runs
    ''' and only the debug output is skipped.
    ''' </summary>
    Private ReadOnly _logger As ILogger

    ''' <summary>
    ''' Both arguments are optional, so New Database() enables SQL transactions and logs nothing.
    ''' </summary>
    Public Sub New(Optional useSqlTransaction As Boolean = True, Optional logger As ILogger = Nothing)
        _mdb = New GBasic.GMDB
        _useSqlTransaction = useSqlTransaction
        _logger = logger
    End Sub

    ''' <summary>
    ''' Returns whatever ConnectDB reports for the held connection. This method neither logs nor
    ''' catches, so its failures reach the caller directly.
    ''' </summary>
    Public Function Connect() As Boolean
        Return GDta.GGDta.ConnectDB(_mdb)
    End Function

    Public Function GetAllConfigs() As IEnumerable(Of GDta.GConfig)
        ' The header is built before the call so that the failure path still has context to log.
        Dim sb As New MessageBuilder("Database: Search all configs")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = GDta.GGDta.GetAllConfigs(_mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            ' A bare Throw rethrows the original exception with its stack trace, after the message
            ' has been marked as failed.
            Throw
        Finally
            ' The Finally block runs on success and on failure alike, so each call produces
            ' exactly one debug entry that includes the elapsed time.
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveConfig(companyCode As String) As GDta.GDTAPersist.Config
        Dim sb As New MessageBuilder($"Database: Search config for company '{companyCode}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The company code is passed as a plain String here, while other lookups wrap codes in
            ' GBasic.GBString first.
            Dim result = GDta.GDTAPersist.Config.Retrieve(companyCode, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrievePartners(companyCode As String) As List(Of GDta.GPartner)
        Dim sb As New MessageBuilder($"Database: Search partners for company '{companyCode}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The code is wrapped in a GBString because GetPartners takes that type rather than a
            ' plain String.
            Dim result = GDta.GGDta.GetPartners(New GBasic.GBString(companyCode), _mdb)
            ' Counts are worded here rather than through AppendSearchResult. Nothing and an empty
            ' list both log "no item found", one partner logs "1 item found" and three log "3
            ' items found". A Nothing result is returned as is, so callers must handle it.
            If result Is Nothing OrElse result.Count = 0 Then
                sb.Append("no item found")
            ElseIf result.Count = 1 Then
                sb.Append("1 item found")
            Else
                sb.Append($"{result.Count} items found")
            End If
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrievePartner(catalog As GDta.GDTAPersist.CatalogDefinition) As GDta.GPartner
        Dim sb As New MessageBuilder($"Database: Search partner '{catalog.PartnerCompanyCode}-{catalog.PartnerCode}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Find fills a fresh instance and reports success as a Boolean.
            Dim result As New GDta.GPartner
            If Not result.Find(New GBasic.GBString(catalog.PartnerCompanyCode), New GBasic.GBString(catalog.PartnerCode), _mdb) Then
                ' When no partner matches, Nothing is returned rather than the empty,
                ' half-initialised instance, so callers test for Nothing.
                result = Nothing
            End If
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveCatalogDefinition(ahv As AuthenticationHeader) As GDta.GDTAPersist.CatalogDefinition
        ' Only the ClientId appears in the log line. The user name and password are passed to Find
        ' but are never written to the trace.
        Dim sb As New MessageBuilder($"Database: Search catalog definition for clientId '{ahv.ClientId}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = GDta.GDTAPersist.CatalogDefinition.Find(ahv.ClientId, ahv.UserName, ahv.Password, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    ''' <summary>
    ''' The stopwatch starts before the builder here, but the timing covers the same call.
    ''' </summary>
    Public Sub AddNewAuditLog(auditlog As GDta.GAuditLog)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim sb As New MessageBuilder("Database: Add new auditlog")
        Try
            ' The audit log is always added with True for the second argument, whatever
            ' transaction the caller opened. As a Sub, it logs no result, only a failure marker
            ' when one occurs and the elapsed time.
            auditlog.AddNew(_mdb, True)
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Sub

    Public Function RetrievePartnerB2B(partner As GDta.GPartner, ticketSellerId As String) As GDta.GPartnerB2B
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim sb As New MessageBuilder($"Database: Search PartnerB2B with ticketSellerId '{ticketSellerId}'")
        Try
            Dim result As New GDta.GPartnerB2B
            ' The partner's CompanyCode and Code are passed as they stand. Only the ticket seller
            ' id is wrapped in a GBString, and a failed Find turns the result into Nothing.
            If Not result.Find(partner.CompanyCode, partner.Code, New GBasic.GBString(ticketSellerId), _mdb) Then
                result = Nothing
            End If
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveOrderItemOfPermission(partner As GDta.GPartner, permissionSerialNumber As String, operationType As GDta.GDeclaration.EOperationType, depth As GDta.GDTAPersist.PersistenceDepthEnum) As GDta.GDTAPersist.AbstractOrderItem
        Dim sb As New MessageBuilder($"Database: Search OrderItem of permission '{permissionSerialNumber}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The operation type and the persistence depth are forwarded unchanged, so the depth
            ' decides how much of the order item graph is loaded.
            Dim result = GDta.GDTAPersist.AbstractOrderItem.RetrieveFromPermission(partner, permissionSerialNumber, operationType, depth, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    ''' <summary>
    ''' The header names no identifiers, and the result list is reported through AppendSearchResult.
    ''' </summary>
    Public Function RetrievePermissionSerialNumbers(partner As GDta.GPartner, identification As GDta.GDTAPersist.AbstractIdentification) As List(Of String)
        Dim sb As New MessageBuilder("Database: Search permissions of identification")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = GDta.GDTAPersist.TicketItem.RetrievePermissionSerialNumbers(partner, identification, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveACPermissionSerialNumber(permissionSerialNumber As String) As String
        Dim sb As New MessageBuilder($"Database: Search access control permission number for permission '{permissionSerialNumber}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The result starts as String.Empty because it receives the library's output argument.
            Dim result As String = String.Empty
            If Not GDta.GGDta.GetACPermissionSerialNumber(New GBasic.GBString(permissionSerialNumber), _mdb, result) Then
                ' A False return forces Nothing. A True return with an empty value also logs "not
                ' found", but an empty string is returned, so callers should test with
                ' IsNullOrEmpty rather than against Nothing.
                result = Nothing
            End If
            If String.IsNullOrEmpty(result) Then
                sb.Append("not found")
            Else
                sb.Append($"found='{result}'")
            End If
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    ''' <summary>
    ''' This is the reverse lookup of RetrieveACPermissionSerialNumber, mapping an access control
    ''' permission number back to the permission number. Its not-found handling is identical.
    ''' </summary>
    Public Function RetrievePermissionSerialNumber(acPermissionSerialNumber As String) As String
        Dim sb = New MessageBuilder($"Database: Search permission number for access control permission '{acPermissionSerialNumber}'")
        Dim sw = Stopwatch.StartNew()
        Try
            Dim result = String.Empty
            If Not GDta.GGDta.GetPermissionSerialNumber(New GBasic.GBString(acPermissionSerialNumber), _mdb, result) Then
                ' As in the forward lookup, a False return yields Nothing, while a True return
                ' with an empty value yields String.Empty.
                result = Nothing
            End If
            If String.IsNullOrEmpty(result) Then
                sb.Append("not found")
            Else
                sb.Append($"found='{result}'")
            End If
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveVersion() As String
        Dim sb As New MessageBuilder("Database: Search version")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The version string is logged through AppendSearchResult, like the other single-value
            ' lookups.
            Dim result = GDta.GGDta.GetVersion(_mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveCounter(key As String) As GDta.GCounter
        Dim sb As New MessageBuilder($"Database: Search counter with key '{key}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The same fill-then-check pattern as the partner lookups applies: an unmatched key
            ' returns Nothing, not an empty counter.
            Dim result As New GDta.GCounter
            If Not result.Find(New GBasic.GBString(key), _mdb) Then
                result = Nothing
            End If
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    ''' <summary>
    ''' The commit flag is passed through unchanged. AppendProcessResult logs the Boolean the
    ''' library returns, and that Boolean is also handed back to the caller.
    ''' </summary>
    Public Function AddNewCounter(counter As GDta.GCounter, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder("Database: Add new counter")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = counter.AddNew(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function UpdateCounter(counter As GDta.GCounter, commit As Boolean) As Boolean
        ' The counter's CKey is read to build the header before the update runs, so a Nothing
        ' counter fails here, before any database work.
        Dim sb As New MessageBuilder($"Database: Update counter with key '{counter.CKey}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = counter.Update(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveConsumptionIdentifier(partner As GDta.GPartner, ticketItemId As String) As GDta.GDTAPersist.ConsumptionIdentifier
        Dim sb As New MessageBuilder("Database: Search consumption identifier")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The partner and ticket item id go straight to the library, and the found identifier
            ' or Nothing is returned.
            Dim result = GDta.GDTAPersist.ConsumptionIdentifier.Retrieve(partner, ticketItemId, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveCatalogData(catalog As GDta.GDTAPersist.CatalogDefinition) As String
        Dim sb As New MessageBuilder("Database: Search catalog data")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Catalog data is keyed on four codes: the partner company and partner, then the
            ' contract company and contract.
            Dim catalogData = GDta.GDTAPersist.CatalogData.Find(catalog.PartnerCompanyCode, catalog.PartnerCode, catalog.ContractCompanyCode, catalog.ContractCode, _mdb)
            ' The ?. operator makes the result Nothing when no catalog data row exists. Otherwise
            ' the method returns the stored Xml string.
            Dim result = catalogData?.Xml
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveContractorData(catalog As GDta.GDTAPersist.CatalogDefinition) As String
        Dim sb As New MessageBuilder("Database: Search contractor data")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Uses the same four-part key as RetrieveCatalogData, but against contractor data.
            Dim contractorData = GDta.GDTAPersist.ContractorData.Find(catalog.PartnerCompanyCode, catalog.PartnerCode, catalog.ContractCompanyCode, catalog.ContractCode, _mdb)
            ' When Find returns Nothing, Xml is not read and Nothing is returned.
            Dim result = contractorData?.Xml
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    ''' <summary>
    ''' Pairs with EndTransaction, and both methods check the same flag. No stopwatch is used here,
    ''' so the log line carries no elapsed time.
    ''' </summary>
    Public Sub BeginTransaction()
        If _useSqlTransaction Then
            Dim sb As New MessageBuilder("Database: Begin transaction")
            Try
                _mdb.BeginTransaction()
            Catch ex As Exception
                sb.AppendFailure()
                Throw
            Finally
                _logger?.Trace(LogLevel.Debug, sb)
            End Try
        End If
    End Sub

    Public Sub EndTransaction(commit As Boolean)
        If _useSqlTransaction Then
            Dim sb = New MessageBuilder("Database: End transaction")
            Try
                ' The intended outcome is appended before EndTransaction runs, so the log shows
                ' "commit" or "rollback" even when the call throws.
                sb.Append(IIf(commit, "commit", "rollback"))
                _mdb.EndTransaction(commit)
            Catch ex As Exception
                sb.AppendFailure()
                Throw
            Finally
                _logger?.Trace(LogLevel.Debug, sb)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This method and the contact and address methods after it all forward the commit flag.
    ''' Several writes can therefore run with commit False and be settled together by
    ''' EndTransaction.
    ''' </summary>
    Public Function AddNewContact(contact As GDta.GContact, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder("Database: Add new contact")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = contact.AddNew(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function UpdateContactData(contact As GDta.GContact, commit As Boolean) As Boolean
        ' The ContactID is read into the header, so the contact must be set before the call.
        Dim sb As New MessageBuilder($"Database: Update contact with id '{contact.ContactID}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = contact.UpdateContactData(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function DeleteContactAddresses(contact As GDta.GContact, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder($"Database: Delete addresses for contact '{contact.ContactID}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' All addresses of the contact are removed in one library call. The Boolean that call
            ' returns is both logged and returned.
            Dim result = contact.DeleteAllAddresses(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function DeletContactAttributes(contact As GDta.GContact, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder($"Database: Delete attributes for contact '{contact.ContactID}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Like DeleteContactAddresses, this removes every attribute of the contact in one call
            ' and returns the library's Boolean.
            Dim result = contact.DeleteAllAttributes(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function AddNewAddress(address As GDta.GAddress, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder("Database: Add new address")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The address is inserted through its own AddNew, and the commit flag decides whether
            ' the write is committed immediately.
            Dim result = address.AddNew(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function AddNewContactAttribute(attribute As GDta.GContactAttribute, commit As Boolean) As Boolean
        ' The header names the owning contact through Contact_ContactID, not an id of the
        ' attribute.
        Dim sb As New MessageBuilder($"Database: Add new attribute for contact '{attribute.Contact_ContactID}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = attribute.AddNew(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveFirstOrderById(catalog As GDta.GDTAPersist.CatalogDefinition, orderId As String, depth As GDta.GDTAPersist.PersistenceDepthEnum) As GDta.GDTAPersist.Order
        Dim sb As New MessageBuilder($"Database: Search order with id '{orderId}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Returns the first order the library finds for the id within the catalog. The depth
            ' decides how much of the order is loaded.
            Dim result = GDta.GDTAPersist.Order.RetrieveFirstOrderById(catalog, orderId, depth, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveOrderOfItem(catalog As GDta.GDTAPersist.CatalogDefinition, orderItem As GDta.GDTAPersist.AbstractOrderItem, depth As GDta.GDTAPersist.PersistenceDepthEnum) As GDta.GDTAPersist.Order
        Dim sb As New MessageBuilder($"Database: Search order of item '{orderItem.Id}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Only the partner codes of the catalog and the item's Id reach the query; the
            ' catalog's contract codes are not used.
            Dim result = GDta.GDTAPersist.Order.RetrieveOrderOfItem(catalog.PartnerCompanyCode, catalog.PartnerCode, orderItem.Id, depth, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function AddNewOrder(partner As GDta.GPartner, catalog As GDta.GDTAPersist.CatalogDefinition, order As GDta.GDTAPersist.Order, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder($"Database: Add new order with confirmation number '{order.ConfirmationNumber}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The static AddNew receives the partner and catalog together with the order. The
            ' confirmation number is read for the header before the call.
            Dim result = GDta.GDTAPersist.Order.AddNew(partner, catalog, order, _mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function IsPublicationRunning(catalog As GDta.GDTAPersist.CatalogDefinition) As Boolean
        Dim sb As New MessageBuilder("Database: Check whether a catalog is being published")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' A new lock object is created only to run this query, with the four catalog codes
            ' wrapped in GBStrings. A True result means a publication lock exists.
            Dim result = New GDta.GpartnerContractLock().IsPublicationRunning(New GBasic.GBString(catalog.PartnerCompanyCode), New GBasic.GBString(catalog.PartnerCode), New GBasic.GBString(catalog.ContractCompanyCode), New GBasic.GBString(catalog.ContractCode), _mdb)
            ' The Boolean is logged as "lock found" or "no lock found" instead of through
            ' AppendProcessResult.
            sb.Append(IIf(result, "lock found", "no lock found"))
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetieveContact(companyCode As String, contactId As String) As GDta.GContact
        Dim sb As New MessageBuilder($"Database: Search contact with id '{contactId}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Both codes are wrapped in GBStrings. The contact, or whatever GetContact returns
            ' when none matches, is passed back unchanged.
            Dim result As GDta.GContact = GDta.GContact.GetContact(New GBasic.GBString(companyCode), New GBasic.GBString(contactId), _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    ''' <summary>
    ''' The codes arrive already as GBStrings and are not wrapped again. The Int64 is logged as a
    ''' number, so this wrapper does not tell a found id apart from a default value.
    ''' </summary>
    Public Function GetLastContactId(companyCode As GBasic.GBString, cashDeskCode As GBasic.GBString) As Int64
        Dim sb As New MessageBuilder($"Database: Search last contactId for cashdesk '{cashDeskCode}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result As Int64 = GDta.GGDta.GetLastContactID(companyCode, cashDeskCode, _mdb)
            sb.Append($"contactId={result}")
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function UpdateAnonymousContact(partner As GDta.GPartner, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder("Database: Update anonymous contact")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The update runs on the partner object itself, using the shared connection and the
            ' caller's commit flag.
            Dim result = partner.UpdateAnonymousContact(_mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrieveOrderItem(partner As GDta.GPartner, orderItemId As String, depth As GDta.GDTAPersist.PersistenceDepthEnum) As GDta.GDTAPersist.AbstractOrderItem
        Dim sb As New MessageBuilder($"Database: Search order item with id '{orderItemId}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' The item is looked up by id within the partner, and the depth controls how much of
            ' it is loaded.
            Dim result = GDta.GDTAPersist.AbstractOrderItem.Retrieve(partner, orderItemId, depth, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function UpdateOrderItemCancelationData(partner As GDta.GPartner, orderItemId As String, quantity As Integer, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder($"Database: Update cancelation data for orderItem with id '{orderItemId}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = GDta.GDTAPersist.OrderItem.UpdateCancelationData(partner, orderItemId, quantity, _mdb, commit)
            sb.AppendProcessResult(result)
            ' The quantity is appended after the result whatever that result is. Cancelling 2 logs
            ' "canceledQuantity+=2" even when the update returns False.
            sb.Append($"canceledQuantity+={quantity}")
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function UpdateTicketItemCancelationData(partner As GDta.GPartner, ticketItemId As String, commit As Boolean) As Boolean
        Dim sb As New MessageBuilder($"Database: Update cancelation data for ticketItem with id '{ticketItemId}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            ' Unlike the order item update, no quantity is passed, so the cancellation applies to
            ' the ticket item as a whole.
            Dim result = GDta.GDTAPersist.TicketItem.UpdateCancelationData(partner, ticketItemId, _mdb, commit)
            sb.AppendProcessResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Function RetrievePublishedTickets(catalog As GDta.GDTAPersist.CatalogDefinition) As IEnumerable(Of GDta.GDTAPersist.PublishedTicket)
        ' The header shows the contract codes of the catalog, while the whole catalog is passed to
        ' RetrieveAll.
        Dim sb As New MessageBuilder($"Database: Search published tickets for catalog '{catalog.ContractCompanyCode}-{catalog.ContractCode}'")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            Dim result = GDta.GDTAPersist.PublishedTicket.RetrieveAll(catalog, _mdb)
            sb.AppendSearchResult(result)
            Return result
        Catch ex As Exception
            sb.AppendFailure()
            Throw
        Finally
            sb.AppendElapsed(sw)
            _logger?.Trace(LogLevel.Debug, sb)
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The shared connection is released here. Every other method uses that same _mdb, so the
        ' instance should not be used after Dispose.
        _mdb?.Dispose()
    End Sub
End Class

' Holds the state of one service call: its ID, database connection, authenticated catalog and
' partner, control type and flow logger. Open(service) starts timing and connects to the database.
' The overload with an authentication header then resolves catalog, partner and config, throwing
' on any mismatch. Close flushes the session logger, which buffers messages until Catalog is
' known, and then disposes the connection. LockTransaction and UnlockTransaction guard a request
' ID through Synchronizer and need Partner to be set.
Imports System.Diagnostics
Imports GBasic
Imports GDta
Imports GWSDTACommon

Public Class Session
    Implements ISession

    Private _controlType As GDta.GDeclaration.EControlType

    Private _Id As String
    Private _catalog As CatalogDefinition
    Private _partner As GPartner
    Private _database As Database
    Private ReadOnly _logger As SessionLogger
    Private ReadOnly _appProxy As IApplicationProxy
    Private ReadOnly _flowWriter As LogFlowWriter
    Private ReadOnly _settings As ApplicationSettings
    Private _flow As LogFlowLogger
    Private _service As GDta.GDeclaration.EContractorService
    Private _watch As Stopwatch

    Sub New(appProxy As IApplicationProxy, logWriter As LogWriter,
            flowWriter As LogFlowWriter, settings As ApplicationSettings)

        ' The ID comes from Synchronizer.NewSessionId and fills the correlation column of each log
        ' line of this session.
        _Id = Synchronizer.NewSessionId.ToString()
        _logger = New SessionLogger(Me, logWriter)

        _appProxy = appProxy
        _flowWriter = flowWriter
        _settings = settings

    End Sub

    Public Sub Open(service As GDta.GDeclaration.EContractorService) Implements ISession.Open

        _service = service
        _watch = Stopwatch.StartNew()

        ' Stays at the default value unless the authenticated Open reads it from the partner's
        ' config.
        _controlType = Nothing
        _logger.Trace(LogLevel.Verbose, "Session started")

        ' Database connection
        Database = New Database(_settings.UseSqlTransaction, _logger)
        ' The Database is assigned before the connect check, so Close can still dispose it after
        ' this throws.
        If Not Database.Connect() Then
            Throw New Exception("Login error (init mdb failed)")
        End If

    End Sub

    ''' <summary>
    ''' Open the session : retrieve catalog, partner and control type from authentication header
    ''' </summary>
    ''' <param name="ahv">Authentification header in session control</param>
    Public Sub Open(service As GDta.GDeclaration.EContractorService, ahv As AuthenticationHeader) Implements ISession.Open
        Open(service)

        ' Catalog retrieval
        Catalog = Database.RetrieveCatalogDefinition(ahv)
        If Catalog Is Nothing Then
            Throw New Exception($"Login error (ClientId={ahv.ClientId}; UserName={ahv.UserName})")
        End If

        ' Partner retrieval
        Partner = Database.RetrievePartner(Catalog)
        If Partner Is Nothing Then
            Throw New Exception("Login error (partner not found)")
        End If

        ' The header's contractor ID must equal the catalog's partner company code; otherwise the
        ' login is rejected even though a catalog was found.
        If ahv.ContractorId <> Catalog.PartnerCompanyCode Then
            Throw New Exception($"Login error (invalid contractorId {ahv.ContractorId})")
        End If

        Dim config = _appProxy.GetConfig(Catalog.PartnerCompanyCode)
        If config Is Nothing Then
            Throw New Exception("Login error (config not found)")
        End If
        _controlType = config.ACType

        _flow = New LogFlowLogger(service, Partner, _flowWriter)

    End Sub

    ''' <summary>
    ''' Close the session and dispose the database connection
    ''' </summary>
    Public Sub Close() Implements ISession.Close
        ' Database is set only by Open, which also starts _watch. After the first Close it is
        ' Nothing, so a second call does nothing. Flushing before Dispose lets buffered messages
        ' still add their audit rows.
        If Database IsNot Nothing Then
            _logger.Trace(LogLevel.Verbose, New MessageBuilder("Session closed").AppendElapsed(_watch))
            _logger.Flush()
            Database.Dispose()
            Database = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Throws LockException when the same service, partner and request key is already held. The
    ''' caller must release it with UnlockTransaction and the same ID.
    ''' </summary>
    Public Sub LockTransaction(transactionId As String)
        Dim isLocked = Synchronizer.Lock(GetGlobalTransactionId(transactionId), _logger)
        If Not isLocked Then Throw New LockException(New MessageBuilder("Transaction already locked", transactionId).ToString())
    End Sub

    Public Sub UnlockTransaction(transactionId As String)
        Synchronizer.Unlock(GetGlobalTransactionId(transactionId), _logger)
    End Sub

    ''' <summary>
    ''' The key is the service name, partner company code, partner code and request ID joined by
    ''' dashes. For example, request R1 for partner 01/P2 gives "&lt;service&gt;-01-P2-R1". It reads
    ''' Partner, so it works only after the authenticated Open.
    ''' </summary>
    Private Function GetGlobalTransactionId(requestId As String) As String
        Dim transactionId = $"{Partner.CompanyCode}-{Partner.Code}-{requestId}"
        Return $"{LogHelper.GetServiceName(_service)}-{transactionId}"
    End Function

    Public ReadOnly Property ControlType As GDta.GDeclaration.EControlType Implements ISession.ControlType
        Get
            Return _controlType
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            Return _Id
        End Get
    End Property

    Public Property Catalog As CatalogDefinition
        Private Set(value As CatalogDefinition)
            _catalog = value
        End Set
        Get
            Return _catalog
        End Get
    End Property

    Public Property Partner As GPartner
        Private Set(value As GPartner)
            _partner = value
        End Set
        Get
            Return _partner
        End Get
    End Property

    Public Property Database As Database
        Private Set(value As Database)
            _database = value
        End Set
        Get
            Return _database
        End Get
    End Property


    Public ReadOnly Property Logger As ILogger Implements ISession.Logger
        Get
            Return _logger
        End Get
    End Property

    Public ReadOnly Property Flow As LogFlowLogger
        Get
            Return _flow
        End Get
    End Property

    Public ReadOnly Property Service As GDta.GDeclaration.EContractorService
        Get
            Return _service
        End Get
    End Property


End Class

' Boots the service once per process and then hands out sessions. Start initialises GBasic, then
' GDta, then opens a Database to load the proxy. It then gives each configured partner an
' anonymous contact where one is missing, starts every component and cleans the flow directories.
' Only reaching the end sets the shared initialized flag. CreateSession builds each Session from
' the proxy, writers and settings kept by Start, so Start has to run first.
Imports GBasic
Imports GDta

Public Class Application

    Private _proxy As IApplicationProxy
    Private _settings As ApplicationSettings
    Private _logWriter As LogWriter
    Private _flowWriter As LogFlowWriter
    ''' <summary>
    ''' Shared across instances and never cleared once set, so together with _isInitialized it can
    ''' detect a repeated start.
    ''' </summary>
    Private Shared _isAlreadyStarted As Boolean = False
    Private Shared _isInitialized As Boolean = False

    Public Sub Start(components As List(Of IApplicationComponent), settings As ApplicationSettings)

        _settings = settings
        _logWriter = LogWriter.GetInstance(settings)
        _flowWriter = LogFlowWriter.GetInstance(settings)

        Dim logger As ILogger = New ApplicationLogger(_logWriter)

        ' True only when an earlier Start got past this point but did not reach the end, for
        ' example after the mdb connection failed and it returned early.
        If _isAlreadyStarted And Not _isInitialized Then
            logger.Trace(LogLevel.Warning, "Application_Start: Restart application")
        End If
        _isAlreadyStarted = True

        ' Each step runs only if every previous one succeeded. The first failure skips the rest
        ' and leaves _isInitialized False.
        Dim isOkay As Boolean = True

        If isOkay Then
            isOkay = GB.InitFromWebService()
            logger.Trace(LogLevel.Info, $"Application_Start: GBasic = {isOkay}" & CStr(IIf(isOkay, "", " " & GB.Error.ToString)))
        End If


        If isOkay Then
            isOkay = GDta.GGDta.InitFromWebService(settings.Dsn)
            logger.Trace(LogLevel.Info, $"Application_Start: GDTA = {isOkay}" & CStr(IIf(isOkay, "", " " & GB.Error.ToString)))
            ' The GDta connection is closed right after initialisation. The steps below work
            ' through their own Database connection.
            GDta.GGDta.DisconnectDB()
        End If

        If isOkay Then

            Using db As New Database(settings.UseSqlTransaction, logger)
                isOkay = db.Connect()

                If Not isOkay Then
                    logger.Trace(LogLevel.Error, "Application_Start: Init mdb failed")
                    ' Returning inside Using still disposes db, but it skips the flag at the end,
                    ' so Initialized stays False.
                    Return
                End If

                Dim proxy = New ApplicationProxy()
                proxy.Load(db)
                _proxy = proxy

                Dim configs = proxy.GetConfigs().ToArray()
                If configs.Length = 0 Then
                    logger.Trace(LogLevel.Warning, "Application_Start: No DTA config found")
                End If

                For Each config In configs

                    For Each partner In db.RetrievePartners(config.CompanyCode)

                        ' Only partners without an anonymous contact ID get one. A failed creation
                        ' is logged and the loop goes on with the next partner instead of aborting
                        ' the start.
                        If String.IsNullOrEmpty(partner.Anonymous_ContactID.Value) Then

                            Dim isDone = CreateAnonymousContact(partner, db, logger)
                            If Not isDone Then
                                Dim message = $"Anonymous contact creation failed (partner={partner.CompanyCode}-{partner.Code})"
                                logger.Trace(LogLevel.Error, $"Application_Start: {message}")
                            End If

                        End If

                    Next

                Next

                Dim auditLogger = New ApplicationAuditLogger(db, logger)

                For Each component In components
                    ' Components start inside the Using block, so the db they receive is disposed
                    ' as soon as this block ends.
                    component.Start(proxy.GetConfigs(), db, auditLogger)
                Next

                Dim cleanDirCount = _flowWriter.CleanDirectories()
                If cleanDirCount > 0 Then
                    logger.Trace(LogLevel.Info, New MessageBuilder("Application_Start: Clean flow directories").AppendItemCount(cleanDirCount))
                End If

            End Using

            _isInitialized = True

        End If

    End Sub

    ''' <summary>
    ''' Reads the proxy stored by Start. Before Start has loaded it, the session receives Nothing.
    ''' </summary>
    Public Function CreateSession() As ISession
        Return New Session(Proxy, _logWriter, _flowWriter, _settings)
    End Function

    Public Property Proxy() As IApplicationProxy
        Private Set(value As IApplicationProxy)
            _proxy = value
        End Set
        Get
            Return _proxy
        End Get
    End Property

    Public ReadOnly Property Initialized As Boolean
        Get
            Return _isInitialized
        End Get
    End Property

    ''' <summary>
    ''' Writes the Application_End entry through the audit logger on a fresh connection, because the
    ''' one opened in Start is already disposed.
    ''' </summary>
    Public Sub [End]()

        Using db As New Database(True, Nothing)

            db.Connect()

            Dim logger = New ApplicationAuditLogger(db, New ApplicationLogger(_logWriter))
            logger.Trace(LogLevel.Info, "Application_End")

        End Using

    End Sub

    ''' <summary>
    ''' The new contact ID is taken before the transaction begins. The contact insert and the
    ''' partner update then share one transaction, and EndTransaction receives False if either step
    ''' failed. On success the partner object also carries the new anonymous company code and
    ''' contact ID.
    ''' </summary>
    Private Shared Function CreateAnonymousContact(partner As GPartner, db As Database, logger As ILogger) As Boolean

        Dim anonymousContactId = Synchronizer.GetNewContactId(partner.CompanyCode, partner.CashDeskCode, db, logger)

        db.BeginTransaction()

        Dim anonymous As New GB2CContact()
        With anonymous
            .CompanyCode.Value = partner.CompanyCode.Value
            .ContactID.Value = anonymousContactId
            .LastName.Value = "Anonymous"
        End With

        Dim isDone = db.AddNewContact(anonymous, False)

        If isDone Then

            partner.Anonymous_CompanyCode.Value = partner.CompanyCode.Value
            partner.Anonymous_ContactID.Value = anonymousContactId
            isDone = db.UpdateAnonymousContact(partner, False)

        End If

        db.EndTransaction(isDone)

        Return isDone

    End Function

End Class

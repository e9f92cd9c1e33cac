''' <summary>
''' Root object of the import library. Its constructor creates the error, config, message and
''' database objects and the module-level managers, stores them in GGlobal, and sets GGIMPI to
''' itself so other classes can reach it. Init then initialises the dependent libraries in a fixed
''' chain, requires a client connection, and reads GGImport.ini for the message file, the main DSN
''' and the work DSN. InitAfterConnect must run before RunAutomatic, because RunAutomatic reads the
''' cashier's company code. The Show methods open the list forms modally.
''' </summary>
Public Class GGGImport
    Public [Error] As GBasic.GError
    Public Cashier As GData.GCashier
    Public CashDesk As GData.GCashDesk
    Public company As GData.GCompany
    'Table : GGIMPI
    Public DSN As String
    Public WDSN As String

    'Message error
    Public MMessage As GBasic.GMMessage
    'Form by default
    Public frmMain

    ''' <summary>
    ''' Returns the enum's default value when MDB is Nothing, otherwise the driver type of the main
    ''' database.
    ''' </summary>
    ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType
        Get
            If Not MDB Is Nothing Then
                BaseType = MDB.BaseType
            End If
        End Get
    End Property
    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Initialisation DataBase
    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Init(ByRef Automatic As Boolean) As Boolean
        Dim ConfigFile As String
        Dim DsnObject As GBasic.GDsn

        ConfigFile = ""
        DsnObject = New GBasic.GDsn
        '-----------------------------------
        '-----------------------------
        GGlobal.Automatic = Automatic
        ' Each step runs only if all previous ones returned True, so Init stops at the first
        ' failing library and later ones stay uninitialised.
        Init = GGPLApplication_definst.Init()
        If Init Then Init = GUIGUIGlobal_definst.GU.Init()
        If Init Then Init = GDataGDGlobal_definst.GD.Init()
        If Init Then Init = GUIIxnorelGUIGlobal_definst.GUG.Init()
        If Init Then Init = GGCLientGGCGlobal_definst.GGC.Init(False, "GGImport")

        ' Even when every library initialised, Init fails if the client is not connected, which
        ' also skips every step below.
        Init = Init And GGCLientGGCGlobal_definst.GGC.IsConnected

        If Init Then Init = GSaleGSLGlobal_definst.GSL.Init
        If Init Then Init = GSDControlGSDGlobal_definst.GGSDC.Init()

        'Fichier de config
        If Init Then Config.Init(GBasicGBGlobal_definst.GB.GPath & "\INI\" & "GGImport.ini")

        ' Runs whatever the outcome. From here Error is the GB error object, replacing the one
        ' made in the constructor.
        [Error] = GBasicGBGlobal_definst.GB.Error

        'Message
        If Init Then
            ' The Message key under the Database section gives a file name. Joined to G7Path with
            ' a backslash, a value of "m.ini" becomes G7Path & "\m.ini".
            Init = Config.ReadString("Database", "Message", "", ConfigFile, False)
            '14 08 2015
            ConfigFile = GBasicGBGlobal_definst.GB.G7Path & "\" & ConfigFile
            If Init Then Init = MMessage.Init(ConfigFile)
            ' A failure here, whether reading the key or loading the messages, is reported once
            ' through ErrorInitMessage with this class and method name.
            If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.ERIMessage) & " " & "GGImport", Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End If

        'Database
        If Init Then
            ' DSN stays in the public field after Init, even when MDB.Init then fails.
            Init = Config.ReadString("Database", "GGImport", "", DSN, False)
            If Init Then
                Init = MDB.Init(DSN)
                If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.ERIDataBase) & " " & "GGImport.mdb", Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod().Name, "")
            End If
        End If

        'WorkDatabase
        If Init Then
            ''''''14 08 2015
            Init = Config.ReadString("WorkDatabase", "GReportImport", "", WDSN, False)
            ' The work DSN comes from the GReportImport key of the WorkDatabase section. If the
            ' key read fails, the error message below names an empty or partial WDSN.
            If Init Then Init = WMDB.Init(WDSN)

            If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.ERIDataBase) & " " & WDSN, Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End If

        'Init Module levels
        If Init Then MRefInfo.InitRefInfo()
    End Function

    ''' <summary>
    ''' Stores the session objects. When connected, the client configuration is looked up by company
    ''' code, so company must not be Nothing then.
    ''' </summary>
    Public Sub InitAfterConnect(ByRef Cashier As GData.GCashier, ByRef CashDesk As GData.GCashDesk, ByRef company As GData.GCompany)
        Me.Cashier = Cashier
        Me.CashDesk = CashDesk
        Me.company = company
        If GGCLientGGCGlobal_definst.GGC.IsConnected Then
            GGCLientGGCGlobal_definst.GGC.CConfig.Find(company.Code)
        End If
    End Sub

    ''' <summary>
    ''' Takes the singular name from MMsg and removes every colon. GetPluralObjectName does the same
    ''' for the plural form.
    ''' </summary>
    Public Function GetSingleObjectName(ByVal ObjectName As GDeclaration.EObjectName) As String
        With GBasicGBGlobal_definst.GB
            GetSingleObjectName = .ReplaceAllSubString(GGlobal.MMsg.GetSingleObjectName(ObjectName, False), ":", "")
        End With
    End Function

    Public Function GetPluralObjectName(ByVal ObjectName As GDeclaration.EObjectName) As String
        With GBasicGBGlobal_definst.GB
            GetPluralObjectName = .ReplaceAllSubString(GGlobal.MMsg.GetPluralObjectName(ObjectName, False), ":", "")
        End With
    End Function

    ''' <summary>
    ''' Each Show method opens its form modally and disposes it once it closes.
    ''' </summary>
    Public Sub ShowTranslationList()
        Dim f As New frmTranslationList

        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Sub ShowBatchList()
        Dim f As New frmBatchList

        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Sub ShowLineList()
        Dim f As New frmLineList

        ' The line list is the only list opened here with creation allowed.
        f.GAllowCreate = True
        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Sub ShowImportList()
        Dim f As New frmImportList

        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Sub ShowBuilderList()
        Dim f As New frmBuilderList

        f.ShowDialog()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Returns False if no batch with this code exists for the cashier's company, if the batch has
    ''' AllowAutomatic off, or if Run fails. Run is reached only when both checks pass.
    ''' </summary>
    Public Function RunAutomatic(ByRef BatchCode As String) As Boolean
        Dim Batch As New GBatch

        RunAutomatic = True
        With Batch
            .Code.Value = BatchCode
            If Not .Find(GGIMPI.Cashier.CompanyCode, Batch.Code) Then RunAutomatic = False
        End With
        If RunAutomatic Then RunAutomatic = Batch.AllowAutomatic.Value
        If RunAutomatic Then RunAutomatic = Batch.Run()

    End Function

    '/**********************************************************/
    '/* Sub Name	: Class_Initialize_Renamed 2003.04.02 */
    '/**********************************************************/
    Private Sub Class_Initialize_Renamed()
        'Error object
        [Error] = New GBasic.GError

        'Config
        Config = New GBasic.GConfig
        'Message error
        GGlobal.MMessage = New GBasic.GMMessage
        ' The field and GGlobal.MMessage point to the same GMMessage, so Init loading one loads
        ' both.
        MMessage = GGlobal.MMessage
        'Database
        MDB = New GBasic.GMDB
        ' WMDB is a second, separate connection object for the work database that Init opens from
        ' WDSN.
        WMDB = New GBasic.GMDB

        'Redirection object
        GGIMPI = Me
        '***
        MBatch = New GMBatch
        ' The managers live in GGlobal, so building another GGGImport replaces them for the whole
        ' library.
        MImport = New GMImport
        MLine = New GMLine
        MColImp = New GMColImp
        MRefInfo = New GMRefInfo
        MTranslation = New GMTranslation
        MTranslationItem = New GMTranslationItem
        MBuilder = New GMBuilder
        MBuilderItem = New GMBuilderItem
        MTaskImp = New GMTaskImp

    End Sub
    '/**********************************************************/
    '/* Sub Name	: Class_Terminate_Renamed 2003.04.02 */
    '/**********************************************************/
    Private Sub Class_Terminate_Renamed()
        ' Clears the shared GGlobal references as well as its own, so code reading GGIMPI or the
        ' managers afterwards finds Nothing.
        [Error] = Nothing
        MMessage = Nothing
        Cashier = Nothing
        Config = Nothing
        GGlobal.MMessage = Nothing
        MDB = Nothing
        WMDB = Nothing
        GGIMPI = Nothing
        MBatch = Nothing
        MImport = Nothing
        MLine = Nothing
        MColImp = Nothing
        MRefInfo = Nothing
        MTranslation = Nothing
        MTranslationItem = Nothing
        MBuilder = Nothing
        MBuilderItem = Nothing
        MTaskImp = Nothing
    End Sub

    ''' <summary>
    ''' Construction has the global side effects of Class_Initialize_Renamed, including taking over
    ''' GGIMPI.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class

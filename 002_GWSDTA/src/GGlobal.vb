Imports System.Configuration
Imports GWSDTAService

Public Module GGlobal
  Private _application As Application
  Private ReadOnly _syncLock As New Object

  Public Sub Application_Start()
    Dim settings = LoadSettings()
    Dim value As Boolean
    ' SOAP tracing is enabled only when soapTrace parses as true; a missing or invalid value
    ' leaves it off.
    If Boolean.TryParse(ConfigurationManager.AppSettings("soapTrace"), value) AndAlso value Then
      WebServiceTraceExtension.RegisterWebServiceTraceExtension()
    End If
    Dim components = New List(Of IApplicationComponent)
    components.Add(GWSDTAServiceNAC.ApplicationComponent.GetInstance)
    components.Add(GWSDTAService370.ApplicationComponent.GetInstance)
    components.Add(GWSDTAServiceHS2.ApplicationComponent.GetInstance)
    _application = New Application
    _application.Start(components, settings)
  End Sub

  Public Sub Application_End()
    _application.End()
  End Sub

  Public Function CreateSession() As ISession
    Return _application.CreateSession
  End Function

  ''' <summary>
  ''' Serialized so that concurrent first requests start the application only once; if Start still
  ''' leaves it uninitialized, every call throws.
  ''' </summary>
  Public Function GetService(ByVal session As ISession) As IContractorService
    SyncLock _syncLock
      If Not _application.Initialized Then
        Application_Start()
      End If
      If Not _application.Initialized Then
        Throw New Exception("System not initialized")
      End If
      Select Case session.ControlType
        Case GDta.GDeclaration.EControlType.T370
          Return New GWSDTAService370.ContractorService(DirectCast(session, GWSDTAService.Session), _application.Proxy)
        Case GDta.GDeclaration.EControlType.HS2
          Return New GWSDTAServiceHS2.ContractorService(DirectCast(session, GWSDTAService.Session), _application.Proxy)
        ' Any control type other than T370 and HS2, including unknown ones, gets the NAC service.
        Case Else
          Return New GWSDTAServiceNAC.ContractorService(DirectCast(session, GWSDTAService.Session), _application.Proxy)
      End Select
    End SyncLock
  End Function

  Private Function LoadSettings() As ApplicationSettings
    Dim connectionString = ParseString(ConfigurationManager.AppSettings("dsn"), "GDTA")
    Dim numberOfArchives = ParseArchive(ConfigurationManager.AppSettings("logArchives"), 0)
    Dim logFlow = ParseBoolean(ConfigurationManager.AppSettings("logFlow"), False)
    Dim useSqlTransaction = ParseBoolean(ConfigurationManager.AppSettings("useSqlTransaction"), True)
    Dim logPath = ParseString(ConfigurationManager.AppSettings("logPath"), "C:\Ixnorel7\Log\DTA")
    Dim level = ParseLogLevel(ConfigurationManager.AppSettings("logLevel"), LogLevel.Inform)
    Dim filters = New List(Of LogFilter)
    Try
      Dim section = ConfigurationManager.GetSection("logSettings")
      If TypeOf section Is LogSettingsSection Then
        Dim logSettings = CType(section, LogSettingsSection)
        For Each item As LogFilterElement In logSettings.Filters
          Dim services = ParseServices(item.Services, Enumerable.Empty(Of GDta.GDeclaration.EContractorService))
          filters.Add(New LogFilter(item.Catalog, item.Partner, item.LogLevel, services))
        Next
      End If
    Catch ex As Exception
    End Try
    Return New ApplicationSettings(logPath, numberOfArchives, level, logFlow, connectionString, useSqlTransaction, filters)
  End Function

  Private Function ParseLogLevel(ByVal level As String, ByVal fallback As LogLevel) As LogLevel
    Dim value As LogLevel
    ' A missing, misspelled or differently cased name falls back to the given level.
    If Not [Enum].TryParse(level, value) Then Return fallback
    Return value
  End Function

  Private Function ParseBoolean(ByVal value As String, ByVal fallback As Boolean) As Boolean
    Dim result As Boolean
    If Not Boolean.TryParse(value, result) Then Return fallback
    Return result
  End Function

  Private Function ParseArchive(ByVal value As String, ByVal fallback As Integer) As Integer
    Dim result As Integer
    ' Accepts -1 and above; anything lower or unparsable gives the fallback, so "-5" becomes 0.
    If Not Integer.TryParse(value, result) OrElse result < -1 Then Return fallback
    Return result
  End Function

  Private Function ParseString(ByVal value As String, ByVal fallback As String) As String
    ' An empty setting counts as missing, so the default applies.
    If String.IsNullOrEmpty(value) Then Return fallback
    Return value
  End Function

  Private Function ParseServices(ByVal value As String, ByVal fallback As IEnumerable(Of GDta.GDeclaration.EContractorService)) As IEnumerable(Of GDta.GDeclaration.EContractorService)
    ' A missing or empty value returns the fallback, which here means the filter names no
    ' services.
    If String.IsNullOrEmpty(value) Then Return fallback
    Dim result = New List(Of GDta.GDeclaration.EContractorService)
    Dim contractorService As GDta.GDeclaration.EContractorService
    For Each key In value.Split(","c)
      ' Each trimmed key is matched with the service names, so "A, B" is tried as A and B;
      ' unmatched keys are skipped and the list may end up empty.
      If Not [Enum].TryParse(key.Trim, contractorService) Then Continue For
      result.Add(contractorService)
    Next
    Return result
  End Function
End Module

Friend Class WebServiceTraceExtension
  Inherits Web.Services.Protocols.SoapExtension

  Private Shared _trace As GBasicCS.GTrace
  Private Shared _registerWebServiceTraceExtension As Boolean = False
  Private _streamBeforeDeserialize As IO.Stream
  Private _streamAfterSerialize As IO.Stream

  Public Shared Sub RegisterWebServiceTraceExtension()
    ' The flag is set before the duplicate check, so registration is attempted at most once per
    ' process.
    If Not _registerWebServiceTraceExtension Then
      _registerWebServiceTraceExtension = True
      _trace = New GBasicCS.GTrace(GBasicCS.TraceSourceEnum.GWSDTA)
      'Get the collection of Soap Extensions in this config section
      Dim extensionTypeElementCollection = Web.Services.Configuration.WebServicesSection.Current.SoapExtensionTypes
      'See if the element is already added
      For Each element As Web.Services.Configuration.SoapExtensionTypeElement In extensionTypeElementCollection
        If element.Type Is GetType(WebServiceTraceExtension) Then
          Return
        End If
      Next

      ' The collection is read only, so we use reflection to make it
      ' writable for a moment.
      ' Locate the hidden field of ConfigurationElementCollection that
      ' tracks the read only state of the collection.
      ' The bReadOnly field is found on ConfigurationElementCollection
      Dim isReadOnlyField = GetType(System.Configuration.ConfigurationElementCollection).GetField("bReadOnly", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
      'Force the collection to be read/write temporarily
      isReadOnlyField.SetValue(extensionTypeElementCollection, False)
      'Add the new extension
      extensionTypeElementCollection.Add(New Web.Services.Configuration.SoapExtensionTypeElement(GetType(WebServiceTraceExtension), 1, Web.Services.Configuration.PriorityGroup.Low))
      ' Reset the collection to be readonly.
      ' We prefer to tell it we have not modified it so that the
      ' SaveAll does not take place.  This is a good optimization when
      ' you have many users on your website.

      ' First Use reflection to get the hidden ResetModified method on
      ' ConfigurationElement
      Dim resetModifiedMethod = GetType(System.Configuration.ConfigurationElement).GetMethod("ResetModified", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
      ' Using reflection again, call this method
      resetModifiedMethod.Invoke(extensionTypeElementCollection, Nothing)
      ' Also while we're at it, lets force the collection to read only again
      Dim setReadOnlyMethod = GetType(System.Configuration.ConfigurationElement).GetMethod("SetReadOnly", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
      setReadOnlyMethod.Invoke(extensionTypeElementCollection, Nothing)
    End If
  End Sub

  Private Shared Sub WriteTrace(ByVal [send] As Boolean, ByVal message As Web.Services.Protocols.SoapMessage, ByVal data As String)
    ' All extension instances share one trace, so writes are serialized to keep each header and
    ' body together.
    SyncLock _trace
      Dim header As String = String.Format("{0} - {1} - {2}", IIf([send], "Send", "Recv"), message.MethodInfo.Name, message.Url)
      _trace.Print(GBasicCS.TraceLevel.Diagnose, header & vbCrLf & RemovePassword(data))
    End SyncLock
  End Sub

  Private Shared Function RemovePassword(ByVal xml As String) As String
    Try
      Dim document As New Xml.XmlDocument
      document.LoadXml(xml)
      ' Every element named Password is masked at any depth, whatever its namespace prefix.
      For Each node As Xml.XmlNode In document.GetElementsByTagName("Password")
        node.InnerText = "******"
      Next
      Return document.OuterXml
    Catch ex As Exception
      ' Text that does not parse as XML is traced unmasked.
      Return xml
    End Try
  End Function

  ' Save the Stream representing the SOAP request or SOAP response into
  ' a local memory buffer.
  Public Overrides Function ChainStream(stream As IO.Stream) As IO.Stream
    ' The framework reads and writes the buffer returned here, while the original wire stream is
    ' kept for copying to or from.
    _streamBeforeDeserialize = stream
    _streamAfterSerialize = New IO.MemoryStream
    Return _streamAfterSerialize
  End Function

  Public Overrides Sub Initialize(initializer As Object)
  End Sub

  Public Overloads Overrides Function GetInitializer(serviceType As Type) As Object
    Return serviceType.FullName
  End Function

  Public Overloads Overrides Function GetInitializer(methodInfo As Web.Services.Protocols.LogicalMethodInfo, attribute As Web.Services.Protocols.SoapExtensionAttribute) As Object
    Return String.Empty
  End Function

  ' When the SoapMessage is AfterSerialize & BeforeDeserialize write the
  ' SOAP request or SOAP response respectively to the trace.
  Public Overrides Sub ProcessMessage(message As Web.Services.Protocols.SoapMessage)
    ' Nothing happens until ChainStream has supplied both streams.
    If _streamBeforeDeserialize Is Nothing Then Return
    If _streamAfterSerialize Is Nothing Then Return
    If message.Stage = Web.Services.Protocols.SoapMessageStage.AfterSerialize Then
      HandleSerialize(message)
    ElseIf message.Stage = Web.Services.Protocols.SoapMessageStage.BeforeDeserialize Then
      HandleDeserialize(message)
    End If
  End Sub

  Private Sub HandleSerialize(message As Web.Services.Protocols.SoapMessage)
    _streamAfterSerialize.Position = 0
    Dim ior As IO.TextReader = New IO.StreamReader(_streamAfterSerialize)
    WriteTrace(True, message, ior.ReadToEnd())
    ' Rewound after reading so the full response is copied to the wire.
    _streamAfterSerialize.Position = 0
    CopyStreams(_streamAfterSerialize, _streamBeforeDeserialize)
  End Sub

  Private Sub HandleDeserialize(message As Web.Services.Protocols.SoapMessage)
    CopyStreams(_streamBeforeDeserialize, _streamAfterSerialize)
    ' Rewound so the framework deserializes the request from its start.
    _streamAfterSerialize.Position = 0
    Dim ior As IO.TextReader = New IO.StreamReader(_streamAfterSerialize)
    WriteTrace(False, message, ior.ReadToEnd())
    _streamAfterSerialize.Position = 0
  End Sub

  Private Sub CopyStreams(ByVal from As IO.Stream, ByVal [to] As IO.Stream)
    ' The reader and writer are not disposed, because disposing them would close the underlying
    ' streams, which are still in use.
    Dim iowhere As IO.TextWriter = New IO.StreamWriter([to])
    Dim iofrom As IO.TextReader = New IO.StreamReader(from)
    ' WriteLine adds a line break after the copied content.
    iowhere.WriteLine(iofrom.ReadToEnd())
    iowhere.Flush()
  End Sub
End Class

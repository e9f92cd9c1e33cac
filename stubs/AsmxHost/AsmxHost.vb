' Stand-in for IIS (stubs/): a small ASP.NET host that serves one web folder on 127.0.0.1 with HttpListener and
' System.Web.Hosting.ApplicationHost, because Debian's xsp4 crashes on this Mono. Not part of the product.
Imports System.Configuration
Imports System.Threading

Module AsmxHost

    ''' <summary>Serves the web folder (first argument, else the setting webFolder) until the process ends.</summary>
    Sub Main(args As String())
        Dim webFolder = Path.GetFullPath(If(args.Length > 0, args(0), ConfigurationManager.AppSettings("webFolder")))
        Dim port = If(Environment.GetEnvironmentVariable("SUITE_DTAPORT"), ConfigurationManager.AppSettings("port"))
        ' ApplicationHost loads the host type from the web folder's bin.
        Dim self = GetType(RequestHost).Assembly.Location
        File.Copy(self, Path.Combine(webFolder, "bin", Path.GetFileName(self)), True)
        Dim host = CType(ApplicationHost.CreateApplicationHost(GetType(RequestHost), "/", webFolder), RequestHost)
        Dim listener As New HttpListener
        ' Only loopback requests over plain HTTP on this one port reach the application, whereas
        ' IIS can also bind other addresses, host names and HTTPS.
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Console.WriteLine($"Serving {webFolder} on http://127.0.0.1:{port}/")
        Do
            Dim context = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Answer(host, context))
        Loop
    End Sub

    Private Sub Answer(host As RequestHost, context As HttpListenerContext)
        Dim request = context.Request
        Dim body As New MemoryStream
        request.InputStream.CopyTo(body)
        Dim names = request.Headers.AllKeys
        Dim reply = host.Process(request.HttpMethod, request.Url.AbsolutePath, request.Url.Query.TrimStart("?"c),
                                 names, names.Select(Function(n) request.Headers(n)).ToArray(), body.ToArray())
        With context.Response
            .StatusCode = reply.Status
            For i = 0 To reply.HeaderNames.Count - 1
                If reply.HeaderNames(i) = "Content-Type" Then .ContentType = reply.HeaderValues(i)
                ' The whole response is buffered and sent once ASP.NET ends the request, with
                ' Content-Length taken from the buffered bytes, so a flush inside a page sends
                ' nothing early, unlike IIS.
                If reply.HeaderNames(i) <> "Content-Length" AndAlso reply.HeaderNames(i) <> "Content-Type" Then .AddHeader(reply.HeaderNames(i), reply.HeaderValues(i))
            Next
            .ContentLength64 = reply.Body.Length
            .OutputStream.Write(reply.Body, 0, reply.Body.Length)
            .Close()
        End With
    End Sub

End Module

''' <summary>The answer of the web application to one request.</summary>
<Serializable>
Public Class Reply
    Public Status As Integer = 200
    Public HeaderNames As New List(Of String)
    Public HeaderValues As New List(Of String)
    Public Body As Byte()
End Class

''' <summary>Lives in the web application's domain and runs the requests there.</summary>
Public Class RequestHost
    Inherits MarshalByRefObject

    Public Function Process(verb As String, path As String, query As String, headerNames As String(), headerValues As String(), body As Byte()) As Reply
        Dim worker As New WorkerRequest(verb, path.TrimStart("/"c), query, headerNames, headerValues, body)
        HttpRuntime.ProcessRequest(worker)
        worker.Done.WaitOne()
        worker.Reply.Body = worker.Output.ToArray()
        Return worker.Reply
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class

''' <summary>One request given to ASP.NET: the verb, headers and body in, the status, headers and bytes out.</summary>
Friend Class WorkerRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly _verb As String
    Private ReadOnly _headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _body As Byte()
    Public ReadOnly Reply As New Reply
    Public ReadOnly Output As New MemoryStream
    Public ReadOnly Done As New ManualResetEvent(False)

    Public Sub New(verb As String, page As String, query As String, headerNames As String(), headerValues As String(), body As Byte())
        MyBase.New(page, query, TextWriter.Null)
        _verb = verb
        _body = body
        For i = 0 To headerNames.Length - 1
            _headers(headerNames(i)) = headerValues(i)
        Next
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return _verb
    End Function

    Public Overrides Function GetKnownRequestHeader(index As Integer) As String
        Return GetUnknownRequestHeader(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(name As String) As String
        Dim value As String = Nothing
        _headers.TryGetValue(name, value)
        Return value
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Return _headers.Where(Function(h) GetKnownRequestHeaderIndex(h.Key) < 0).Select(Function(h) New String() {h.Key, h.Value}).ToArray()
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _body
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Function GetTotalEntityBodyLength() As Integer
        Return _body.Length
    End Function

    Public Overrides Function GetRemoteAddress() As String
        Return "127.0.0.1"
    End Function

    Public Overrides Sub SendStatus(statusCode As Integer, statusDescription As String)
        ' Only the status code is kept: the application's status description is dropped, and
        ' HttpListener sends its own default text.
        Reply.Status = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(index As Integer, value As String)
        SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(name As String, value As String)
        Reply.HeaderNames.Add(name)
        Reply.HeaderValues.Add(value)
    End Sub

    Public Overrides Sub SendResponseFromMemory(data As Byte(), length As Integer)
        Output.Write(data, 0, length)
    End Sub

    Public Overrides Sub EndOfRequest()
        Done.Set()
    End Sub

End Class

' ILogger for one Session. It writes every message that passes the level check to the log file,
' and writes an audit row to the session's database for Info and above and for exceptions.
' Messages wait in a pending list until the session has a Catalog, because the partner and
' contract columns and the per-catalog filters depend on it. The first message after that, or
' Session.Close through Flush, writes the backlog in the order it was traced.
Imports GDta
Imports GDta.GDTAPersist

Public Class SessionLogger
    Implements ILogger

    Private ReadOnly _session As Session

    Private ReadOnly _logWriter As LogWriter

    Private ReadOnly _pendingMessages As New List(Of PendingMessage)

    Public Sub New(session As Session, logWriter As LogWriter)

        If session Is Nothing Then Throw New ArgumentNullException(NameOf(session))
        If logWriter Is Nothing Then Throw New ArgumentNullException(NameOf(logWriter))

        _session = session
        _logWriter = logWriter

    End Sub

    Public Sub Trace(level As LogLevel, text As String) Implements ILogger.Trace

        Dim message = New PendingMessage(level, text)
        ' Only Info and above get audit text, so Debug and Verbose messages reach the file but
        ' never the audit table.
        If level >= LogLevel.Info Then
            message.AuditLogText = text
        End If

        AppendMessage(message)

    End Sub

    Public Sub TraceException(level As LogLevel, ex As Exception) Implements ILogger.TraceException

        ' Exceptions always carry audit text whatever their level. The file gets the inner
        ' exception's full ToString, stack trace included, while the audit row gets only its
        ' Message.
        Dim message = New PendingMessage(level)
        If ex.InnerException Is Nothing Then
            message.Text = ex.Message
            message.AuditLogText = ex.Message
        Else
            message.Text = $"{ex.Message} : {ex.InnerException}"
            message.AuditLogText = $"{ex.Message} : {ex.InnerException.Message}"
        End If

        AppendMessage(message)

    End Sub

    Public Sub Flush()

        If _pendingMessages.Count = 0 Then Exit Sub

        ' Copies and clears the list first, then writes the snapshot in the order the messages
        ' were traced.
        Dim items = _pendingMessages.ToArray()
        _pendingMessages.Clear()

        For Each item In items

            WriteMessage(item)

        Next

    End Sub

    Public Function IsValidLevel(level As LogLevel) As Boolean Implements ILogger.IsValidLevel

        ' The last filter that matches the session's catalog and service overrides earlier ones;
        ' without a match, the writer's global minimum applies. Because the check runs at write
        ' time, buffered messages are judged against the catalog known by then.
        Dim filter = _logWriter.Filters.LastOrDefault(Function(f) f.IsMatch(_session.Catalog, _session.Service))
        If filter IsNot Nothing Then
            Return filter.IsValidLevel(level)
        End If

        Return _logWriter.IsValidLevel(level)

    End Function

    Private Sub AppendMessage(message As PendingMessage)
        ' While Catalog is Nothing, nothing is written. Once it is set, the backlog is flushed
        ' before the current message so the order is kept.
        If _session.Catalog Is Nothing Then
            _pendingMessages.Add(message)
            Return
        End If

        Flush()
        WriteMessage(message)
    End Sub

    Private Sub WriteMessage(message As PendingMessage)
        If Not IsValidLevel(message.Level) Then Return
        WriteToFile(message.Level, message.Text)
        ' The audit row is skipped when the session has no database, for example after Close has
        ' set it to Nothing.
        If Not String.IsNullOrEmpty(message.AuditLogText) AndAlso _session.Database IsNot Nothing Then
            _session.Database.AddNewAuditLog(LogHelper.CreateAuditLog(message.Level, message.AuditLogText, _session.Service, _session.Catalog))
        End If
    End Sub

    Private Sub WriteToFile(level As LogLevel, text As String)
        ' Partner is "company-code" only when both parts are non-empty, otherwise "?". Contract
        ' falls back to "?" in the same way.
        Dim partner = "?"
        If Not String.IsNullOrEmpty(_session.Catalog?.PartnerCompanyCode) Then
            If Not String.IsNullOrEmpty(_session.Catalog?.PartnerCode) Then
                partner = $"{_session.Catalog.PartnerCompanyCode}-{_session.Catalog.PartnerCode}"
            End If
        End If
        Dim contract = "?"
        If Not String.IsNullOrEmpty(_session.Catalog?.ContractCode) Then
            contract = _session.Catalog.ContractCode
        End If
        Dim message = LogHelper.BuildLine(level, contract, partner, _session.Id, _session.Service, text)

        _logWriter.WriteLine(message)
    End Sub

    Private Class PendingMessage

        Public Sub New(level As LogLevel)
            Me.New(level, Nothing, Nothing)
        End Sub

        Public Sub New(level As LogLevel, text As String)
            Me.New(level, text, Nothing)
        End Sub

        Public Sub New(level As LogLevel, text As String, auditLogText As String)
            Me.Text = text
            Me.Level = level
            Me.AuditLogText = auditLogText
        End Sub

        Public Property Text As String
        Public Property Level As LogLevel
        Public Property AuditLogText As String

    End Class

End Class

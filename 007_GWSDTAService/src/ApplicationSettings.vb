''' <summary>
''' Immutable settings record for the service: log folder, number of days flow folders are kept, log
''' level, flow-tracing switch, DSN, SQL-transaction flag and log filters, all fixed once by the
''' constructor.
''' </summary>
Public Class ApplicationSettings

    Public Sub New(logPath As String, logArchives As Integer, logLevel As LogLevel, logFlow As Boolean, dsn As String, useSqlTransaction As Boolean, Filters As IEnumerable(Of LogFilter))
        _LogPath = logPath
        _LogArchives = logArchives
        _LogLevel = logLevel
        _LogFlow = logFlow
        _Dsn = dsn
        ' The filter sequence is kept exactly as the caller passed it.
        _Filters = Filters
        _UseSqlTransaction = useSqlTransaction
    End Sub

    Public ReadOnly Property LogPath As String

    Public ReadOnly Property LogArchives As Integer

    Public ReadOnly Property LogLevel As LogLevel

    Public ReadOnly Property LogFlow As Boolean

    Public ReadOnly Property Dsn As String

    Public ReadOnly Property Filters As IEnumerable(Of LogFilter)

    Public ReadOnly Property UseSqlTransaction As Boolean
End Class

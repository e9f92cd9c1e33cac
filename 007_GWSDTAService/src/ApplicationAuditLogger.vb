''' <summary>
''' Logger of the application that also keeps what is Info or above in the audit log of the database.
''' </summary>
Public Class ApplicationAuditLogger
    Implements ILogger

    Private ReadOnly _db As Database
    Private ReadOnly _logger As ILogger

    Public Sub New(db As Database, logger As ILogger)
        _db = db
        _logger = logger
    End Sub

    Public Sub Trace(level As LogLevel, msg As String) Implements ILogger.Trace
        _logger.Trace(level, msg)
        If level >= LogLevel.Info Then
            _db.AddNewAuditLog(LogHelper.CreateAuditLog(level, msg, Nothing, Nothing))
        End If
    End Sub

    Public Sub TraceException(level As LogLevel, ex As Exception) Implements ILogger.TraceException
        _logger.TraceException(level, ex)
        If level >= LogLevel.Info Then
            _db.AddNewAuditLog(LogHelper.CreateAuditLog(level, ex.Message, Nothing, Nothing))
        End If
    End Sub

    Public Function IsValidLevel(level As LogLevel) As Boolean Implements ILogger.IsValidLevel
        Return _logger.IsValidLevel(level)
    End Function

End Class

''' <summary>
''' Logger of the application outside any session: lines of dta.log with no partner, contract or service.
''' </summary>
Public Class ApplicationLogger
    Implements ILogger

    Private ReadOnly _logWriter As LogWriter

    Public Sub New(logWriter As LogWriter)
        _logWriter = logWriter
    End Sub

    Public Sub Trace(level As LogLevel, msg As String) Implements ILogger.Trace
        If IsValidLevel(level) Then
            _logWriter.WriteLine(LogHelper.BuildLine(level, Nothing, Nothing, Nothing, Nothing, msg))
        End If
    End Sub

    Public Sub TraceException(level As LogLevel, ex As Exception) Implements ILogger.TraceException
        Trace(level, ex.ToString())
    End Sub

    Public Function IsValidLevel(level As LogLevel) As Boolean Implements ILogger.IsValidLevel
        Return _logWriter.IsValidLevel(level)
    End Function

End Class

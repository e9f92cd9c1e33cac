' Logging contract used by Application, Session, components and Synchronizer.
Imports GBasic
Imports GDta

Public Interface ILogger

    Sub Trace(level As LogLevel, msg As String)
    Sub TraceException(level As LogLevel, ex As Exception)
    Function IsValidLevel(level As LogLevel) As Boolean

End Interface

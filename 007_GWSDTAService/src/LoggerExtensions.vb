''' <summary>
''' Lets an ILogger log a MessageBuilder's text at a given level.
''' </summary>
Public Module LoggerExtensions
    <Extension()>
    Public Sub Trace(logger As ILogger, level As LogLevel, builder As MessageBuilder)
        logger.Trace(level, builder.ToString)
    End Sub
End Module

''' <summary>
''' The component of the companies whose access control is a T370 server.
''' </summary>
Public Class ApplicationComponent
    Implements IApplicationComponent

    Private Shared ReadOnly _instance As New ApplicationComponent

    Public Shared Function GetInstance() As IApplicationComponent
        Return _instance
    End Function

    Public Sub Start(configs As IEnumerable(Of GDTAPersist.Config), db As Database, logger As ILogger) Implements IApplicationComponent.Start
        Dim companies = configs.Where(Function(c) c.ACType = EControlType.T370).Select(Function(c) c.CompanyCode)
        logger.Trace(LogLevel.Info, New MessageBuilder("Application_Start: T370 component started", companies.ToArray()))
    End Sub

End Class

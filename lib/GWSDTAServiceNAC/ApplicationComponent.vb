''' <summary>
''' The component of the companies without an access-control system (NAC), and of every unknown control type.
''' </summary>
Public Class ApplicationComponent
    Implements IApplicationComponent

    Private Shared ReadOnly _instance As New ApplicationComponent

    Public Shared Function GetInstance() As IApplicationComponent
        Return _instance
    End Function

    ''' <summary>Nothing to connect: it only names the companies it serves.</summary>
    Public Sub Start(configs As IEnumerable(Of GDTAPersist.Config), db As Database, logger As ILogger) Implements IApplicationComponent.Start
        Dim companies = configs.Where(Function(c) c.ACType <> EControlType.T370 AndAlso c.ACType <> EControlType.HS2).Select(Function(c) c.CompanyCode)
        logger.Trace(LogLevel.Info, New MessageBuilder("Application_Start: NAC component started", companies.ToArray()))
    End Sub

End Class

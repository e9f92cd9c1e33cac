''' <summary>
''' The component of the companies whose access control is HS2: at start it opens the business database that
''' holds each company's HS2 settings (GData, GSDControl).
''' </summary>
Public Class ApplicationComponent
    Implements IApplicationComponent

    Private Shared ReadOnly _instance As New ApplicationComponent

    Public Shared Function GetInstance() As IApplicationComponent
        Return _instance
    End Function

    Public Sub Start(configs As IEnumerable(Of GDTAPersist.Config), db As Database, logger As ILogger) Implements IApplicationComponent.Start
        Dim companies = configs.Where(Function(c) c.ACType = EControlType.HS2).Select(Function(c) c.CompanyCode).ToArray()
        If companies.Length = 0 Then Return
        If Not (GData.GDGlobal.GD.Init() AndAlso GSDControl.GSDGlobal.GGSDC.Init()) Then
            logger.Trace(LogLevel.Error, New MessageBuilder("Application_Start: HS2 component init failed", GBasic.GBGlobal.GB.Error.System))
            Return
        End If
        For Each company In companies.Where(Function(c) GSDControl.GGSDHS2.GetHandshakeConfig(c) Is Nothing)
            logger.Trace(LogLevel.Warning, New MessageBuilder("Application_Start: no HS2 configuration", company))
        Next
        logger.Trace(LogLevel.Info, New MessageBuilder("Application_Start: HS2 component started", companies))
    End Sub

End Class

''' <summary>
''' The web application (Global.asax inherits it): the DTA service starts and ends with it.
''' </summary>
Public Class [Global]
    Inherits System.Web.HttpApplication

    Sub Application_Start(sender As Object, e As EventArgs)
        GGlobal.Application_Start()
    End Sub

    Sub Application_End(sender As Object, e As EventArgs)
        GGlobal.Application_End()
    End Sub

End Class

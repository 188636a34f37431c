''' <summary>
''' The application of Global.asax: sets up the shared session and worker manager when the web
''' server starts the application.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        SharedState.Manager = New Agora.WS.Manager.csManager
    End Sub
End Class

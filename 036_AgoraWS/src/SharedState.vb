''' <summary>
''' What every request of Alrivik.asmx and Admin.asmx shares: the session and worker manager,
''' made at application start (Global.asax).
''' </summary>
Public Module SharedState
    Public Manager As Agora.WS.Manager.csManager
End Module

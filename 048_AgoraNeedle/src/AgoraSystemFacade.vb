''' <summary>
''' Wraps the gateway's client start, session start and session shutdown, logging each failure as a
''' warning and turning any exception into a False result. SessionStart remembers a successful start
''' in a flag, so later calls return True without contacting the gateway again. SessionShutDown
''' clears that flag whether or not the shutdown worked, so the next SessionStart asks the gateway
''' again. ClientStart goes through NeedleMain.oAgora rather than the gateway passed to the
''' constructor.
''' </summary>
Public Class AgoraSystemFacade
    Private _Agora As Gateway.csAgora
    Private _IsSessionStarted As Boolean

    Public Sub New(ByVal Agora As Gateway.csAgora)
        _Agora = Agora
    End Sub

    Public Function ClientStart() As Boolean
        Dim SystemMessage As String = ""
        Try
            ' The gateway answers False with no message where its client has started already
            ' (the console starts it before its applications log on): that client stands.
            If Not NeedleMain.oAgora.Direct.System.ClientStart(SystemMessage) AndAlso SystemMessage <> "" Then
                NeedleMain.oAgora.Debug.Warning("Error Starting client", SystemMessage)
                Return False
            End If

        Catch ex As Exception
            NeedleMain.oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        Return True
    End Function

    Public Function SessionStart(ByVal ApplicationType As Agora.Engine.csEngineConstants.LS_APPLICATION) As Boolean

        ' Repeat calls succeed at once, even when a different ApplicationType is passed.
        If _IsSessionStarted Then Return True

        Dim SystemMessage As String = ""

        Try
            If Not _Agora.System.SessionStart(ApplicationType, SystemMessage) Then
                NeedleMain.oAgora.Debug.Warning("Error Starting session", SystemMessage)
                Return False
            End If
        Catch ex As Exception
            NeedleMain.oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        _IsSessionStarted = True

        Return True
    End Function

    Public Sub SessionShutDown()

        Dim SystemMessage As String = ""

        ' A shutdown is only requested when the gateway reports an active session; a failure is
        ' only logged.
        If _Agora.System.SessionActive Then
            If Not _Agora.System.SessionShutdown(SystemMessage) Then
                NeedleMain.oAgora.Debug.Log("Failed to shutdown", SystemMessage)
            End If
        End If

        ' Cleared in every case, so a failed shutdown does not block a later SessionStart.
        _IsSessionStarted = False
    End Sub

End Class

' Wraps start, shutdown, ping and data-link settings calls so callers get one API whether the
' gateway talks to a remote web service or to an in-process engine; each method branches on
' _Agora.System.WebServiceMode. Start and Shutdown form a pair guarded by StartDone: Start needs
' an active session and a logged-on user and sets the flag, while Shutdown needs the flag, logs
' the user off and clears it so Start can run again. Exceptions are caught, reported through
' _Agora.Debug.ShowError and turned into False, Nothing or an ErrorMessage text.
Imports Microsoft.Win32

Imports Agora.Engine


Public Class csAlriVikystem
    ''' <summary>
    ''' Shared engine facade set by Initialize; every method reads it, so Initialize must be called
    ''' before any other member.
    ''' </summary>
    Private _Agora As csAgora
    ''' <summary>
    ''' True between a successful Start and a successful Shutdown; Start refuses to run while it is
    ''' set and Shutdown refuses while it is clear.
    ''' </summary>
    Public StartDone As Boolean = False

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order (session, then logon, then StartDone), so the first unmet
    ''' precondition decides the message; ErrorMessage is cleared first so no text from an earlier
    ''' call is handed back.
    ''' </summary>
    Public Function Start(ByRef ErrorMessage As String) As Boolean
        Try
            ErrorMessage = ""
            If Not _Agora.System.SessionActive Then
                ErrorMessage = "Must start a session and then logon before calling " & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
                Return False
            End If
            If Not _Agora.Users.LogonDone Then
                ErrorMessage = "Must logon user before calling " & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
                Return False
            End If
            If StartDone Then
                ErrorMessage = "This function is still active " & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
                Return False
            End If

            ' In web service mode nothing is started locally; only the local branch calls into the
            ' Alchemy engine.
            If _Agora.System.WebServiceMode Then
            Else
                If _Agora.LocalClient.Alchemy.System.Start Then
                    ErrorMessage = "Alchemy Engine failed to start"
                    Return False
                End If
            End If

            ' Reached only when every check passed, so a rejected call leaves StartDone unchanged.
            StartDone = True
            Return True
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Holds the method name and the exception text separated by a line feed, e.g.
            ' "Agora.Gateway.csAlriVikystem.Start" + LF + message.
            ErrorMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & ex.Message
        End Try
        ' Reached only after an exception, so the caller sees False together with the text built
        ' in the Catch block.
        Return False
    End Function

    ''' <summary>
    ''' Unlike Start, it does not require a logged-on user; the logoff step is simply skipped when
    ''' LogonDone is False.
    ''' </summary>
    Public Function Shutdown(ByRef ErrorMessage As String) As Boolean
        Try
            ErrorMessage = ""
            If Not _Agora.System.SessionActive Then
                ErrorMessage = "Must start a session,logon and start the Alrivik before calling " & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
                Return False
            End If
            If Not StartDone Then
                ErrorMessage = "This function not active so can't " & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
                Return False
            End If

            If _Agora.System.WebServiceMode Then
                If _Agora.Users.LogonDone Then
                    ' Logoff writes into the same ErrorMessage, but its outcome does not change
                    ' the return value, which stays True.
                    _Agora.Users.Logoff(_Agora.Users._LogonUserHash, "", ErrorMessage)
                End If
            Else
                ' The engine must carry the gateway's session id before logoff; on a mismatch the
                ' error is reported, the engine id is overwritten with the gateway's, and shutdown
                ' continues.
                If _Agora.LocalClient.Engine.System.SessionId <> _Agora.System.SessionID Then
                    _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, "Gateway and Engine session ids do not match!")
                    _Agora.LocalClient.Engine.System.SessionId = _Agora.System.SessionID
                End If

                If _Agora.Users.LogonDone Then
                    _Agora.Users.Logoff(_Agora.Users._LogonUserHash, "", ErrorMessage)
                End If

                ' Runs after the logoff, so the logoff is made while the engine is still up.
                _Agora.LocalClient.Alchemy.System.ShutDown()
            End If
            StartDone = False
            Return True
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ErrorMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & ex.Message
        End Try
        Return False
    End Function

    ''' <summary>
    ''' In web service mode the buffer is echoed through the service; locally it comes back
    ''' unchanged. On an exception the result is CStr(False), the text "False", not an echo.
    ''' </summary>
    Public Function Ping(ByRef Buffer As String) As String
        Try
            If _Agora.System.WebServiceMode Then
                Return _Agora.WebService.Ping(Buffer)
            Else
                Return Buffer
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return CStr(False)
    End Function


    ''' <summary>
    ''' Web service mode copies the service's stub DTO into a new client DTO through CloneObject, so
    ''' callers never see stub types; Nothing comes back if anything throws.
    ''' </summary>
    Public Function DataLinkUpdateSettingsGet() As csDtoSystemDataLinkSettings
        Try
            If _Agora.System.WebServiceMode Then
                Dim Result As New csDtoSystemDataLinkSettings
                Dim WSResult As Agora.WS.Stubs.Alrivik.csDtoSystemDataLinkSettings = _Agora.WebService.SystemDataLinkSettingsGet(_Agora.System.SessionID)
                _Agora.Library.CloneObject(WSResult, Result, Nothing)
                Return Result
            Else
                Return _Agora.LocalClient.DTO.System.DataLinkUpdateSettingsGet()
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror of the getter: the client settings are copied into a new stub object before sending.
    ''' Exceptions are reported and swallowed, so the caller gets no failure signal.
    ''' </summary>
    Public Sub DataLinkUpdateSettingsSet(ByRef Settings As csDtoSystemDataLinkSettings)
        Try
            If _Agora.System.WebServiceMode Then
                Dim WSSettings As New Agora.WS.Stubs.Alrivik.csDtoSystemDataLinkSettings
                _Agora.Library.CloneObject(Settings, WSSettings, Nothing)
                _Agora.WebService.SystemDataLinkSettingsSet(_Agora.System.SessionID, WSSettings)
            Else
                _Agora.LocalClient.DTO.System.DataLinkUpdateSettingsSet(Settings)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

End Class

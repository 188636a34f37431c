Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Agora.Engine

''' <summary>
'''  This contains the web service availible with Alrivik
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebService(Description:="Fenteno Web Service, used to retrieve related Fenteno schema and query data", Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class Alrivik
    Inherits WebService

#Region "General and Security"
    ''' <summary>
    ''' Answers with a fixed string and, unlike the other web methods here, does not enable the
    ''' ASP.NET session. It touches no session, worker or manager state, so it only shows that the
    ''' service itself is reachable and responding.
    ''' </summary>
    <WebMethod()> Public Function HelloWorld() As String
        Return "Hello World2"
    End Function

    ''' <summary>
    ''' Resolves the caller's session and attaches a worker to it. The session-bound web methods
    ''' call this before their Try block and call _SessionRelease in Finally. SessionIndex and
    ''' ErrorMessage are ByRef outputs, and the result is the worker index, or -1 when no worker
    ''' could be attached. With ThrowError at its default True, every failure path throws a client
    ''' SoapException, so callers reach their Try block only when a worker is held. JobCategory
    ''' defaults to IS_HEAVY; only the paging calls pass IS_QUERY_PAGING.
    ''' </summary>
    Private Function _SessionAllocate(ByVal SessionID As String, ByVal ProcName As String, ByRef SessionIndex As Int32, ByRef ErrorMessage As String, _
                                      Optional ByVal JobCategory As Agora.WS.Manager.csManager.LS_JOB_CAT = Agora.WS.Manager.csManager.LS_JOB_CAT.IS_HEAVY, Optional ByVal ThrowError As Boolean = True) As Int32
        Dim ResultIndex As Int32
        Dim SessionStatus As Agora.WS.Manager.csManager.LS_SESSION_START
        Dim SessionCheckID As String
        ' Both outputs are reset first so that a caller that gets -1 never reads a stale index or
        ' message from an earlier call on the same variables.
        SessionIndex = -1
        ErrorMessage = ""
        ' VB's Trim turns Nothing into an empty string, so a missing ID and a blank ID both take
        ' the cookie branch. An ID such as " abc " passes this test but is looked up below exactly
        ' as sent, spaces included, because the untrimmed value is used.
        If Trim(SessionID) <> "" Then
            'if the ID exists then we know it is valid as we have checked it serveral times
            If Not SharedState.Manager.SessionIdExists(SessionID) Then
                ' The text is built before the optional throw so that, when ThrowError is False,
                ' the caller still gets the reason through ErrorMessage along with the -1 result.
                ErrorMessage = "Invalid Agora.WS Web Service Session ID when calling " & ProcName & vbLf & _
                    "This may be because the server has been restarted or the session has timed out."
                'seriously contemplating toning down this error down on the server as it sends both windows 2k and XP into his with a response time inbetween of 5 seconds.
                If ThrowError Then Throw New System.Web.Services.Protocols.SoapException(ErrorMessage, SoapException.ClientFaultCode, "XXX")
                ' This is reached only when ThrowError is False. SessionIndex stays -1, so the
                ' caller has nothing to release.
                Return -1
            End If
            ' Keeps the identifier that passed the existence check, so the index lookup below uses
            ' the same key whichever branch ran.
            SessionCheckID = SessionID
        Else
            'In the unlikely event that cookies are enabled we can use the ASP.net session provided that they used the default SessionID property
            If Not SharedState.Manager.SessionIdExists(Session.SessionID) Then
                ' This branch reads Session.SessionID, which is only available when the calling
                ' web method has EnableSession:=True; every caller of this function sets it.
                ErrorMessage = "Invalid Agora.WS Web Service cookie Session ID when calling " & ProcName & vbLf & _
                    "This may be because the server has been restarted or the session has timed out."
                If ThrowError Then Throw New System.Web.Services.Protocols.SoapException(ErrorMessage, SoapException.ClientFaultCode, "XXX")
                ' Same contract as the explicit-ID branch: -1 with ErrorMessage filled, and only
                ' when ThrowError is False.
                Return -1
            End If
            SessionCheckID = Session.SessionID
        End If
        ' The identifier has just been confirmed to exist, so the lookup runs on a known key. The
        ' index is written to the caller's ByRef SessionIndex before a worker is requested, and
        ' callers later pass it to _SessionRelease and SessionStatsUpdate.
        SessionIndex = SharedState.Manager.SessionIdIndexGet(SessionCheckID)
        ' The manager chooses the worker for this session and job category. ResultIndex and
        ' ErrorMessage come back by reference, and the returned status picks the branch below. The
        ' trailing False is passed through unchanged.
        SessionStatus = SharedState.Manager.SessionWorkerAllocate(SessionIndex, ProcName, JobCategory, ResultIndex, ErrorMessage, False)
        ' Only OK and ERROR_CONNECTION_FAILED are named. Any other status falls through to the
        ' ResultIndex test, which decides the outcome.
        Select Case SessionStatus
            Case Agora.WS.Manager.csManager.LS_SESSION_START.OK 'ok
            Case Agora.WS.Manager.csManager.LS_SESSION_START.ERROR_CONNECTION_FAILED 'problems
                ' A failed connection resets the whole shared manager before reporting. The throw
                ' that follows ignores ThrowError, so even a caller that asked not to get
                ' exceptions gets a SoapException here.
                SharedState.Manager.Reset()
                Throw New System.Web.Services.Protocols.SoapException(ErrorMessage & vbLf & "while calling " & ProcName, SoapException.ClientFaultCode, "XXX")
        End Select
        ' A worker index of -1 means nothing was attached. The manager's text is extended with the
        ' procedure name, giving for example the manager message, a line feed, then "while calling
        ' UserFind".
        If ResultIndex = -1 Then
            If ThrowError Then Throw New System.Web.Services.Protocols.SoapException(ErrorMessage & vbLf & "while calling " & ProcName, SoapException.ClientFaultCode, "XXX")
            Return -1
        End If
        'ok we are attached now
        Return ResultIndex
    End Function
    ''' <summary>
    ''' Returns the session's worker to the manager. It takes the session index, not the worker
    ''' index, so callers pass the SessionIndex that _SessionAllocate filled in. No return value is
    ''' assigned, so the function yields the default 0, and no caller uses it.
    ''' </summary>
    Private Function _SessionRelease(ByVal SessionIndex As Int32) As Int32
        SharedState.Manager.SessionWorkerRelease(SessionIndex)
    End Function

    ''' <summary>
    ''' Returns the buffer unchanged so a client can time the round trip and vary the payload size
    ''' to see how transfer time grows. It needs neither a session ID nor a worker.
    ''' </summary>
    <WebMethod(Description:="Used to test server respond times, returns the same buffer", EnableSession:=True)> _
                Public Function Ping(ByVal TestBuffer As String) As String
        'just send back the same string as params to give an idea of connection speed/time
        Return TestBuffer
    End Function
    ''' <summary>
    ''' Read directly from the shared manager, with no session check and no worker allocation, so it
    ''' works before SessionStart.
    ''' </summary>
    <WebMethod(Description:="Web Service build version", EnableSession:=True)> _
    Public Function VersionBuild() As String
        Return SharedState.Manager.VersionBuild
    End Function
    ''' <summary>
    ''' Same direct manager read as VersionBuild, with no session or worker involved.
    ''' </summary>
    <WebMethod(Description:="Web Service base Fenteno version", EnableSession:=True)> _
    Public Function VersionFentenoBase() As String
        Return SharedState.Manager.VersionFentenoBase
    End Function
    ''' <summary>
    ''' Administrative reset of the shared manager. The password is compared with the AdminPassword
    ''' application setting, and a mismatch throws a client SoapException before anything is
    ''' touched. The same manager Reset also runs from _SessionAllocate when a worker connection
    ''' fails.
    ''' </summary>
    <WebMethod(Description:="Reset the Web Service,logs all users off if possible and closes all objects", EnableSession:=True)> _
        Public Sub Reset(ByVal Password As String)
        If Password <> System.Web.Configuration.WebConfigurationManager.AppSettings("AdminPassword") Then Throw New System.Web.Services.Protocols.SoapException("Invalid password in Reset", SoapException.ClientFaultCode, "XXX")
        SharedState.Manager.Reset()
    End Sub
    ''' <summary>
    ''' Creates a session in the shared manager. SessionID is ByRef: in USE_COOKIE mode it is
    ''' overwritten with the ASP.NET session ID before the call, and in other modes the caller's
    ''' value is passed on. Whatever the variable holds after the manager call goes back to the
    ''' client. The result is the start status, with any text in ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Start a new Session. Session IDs are required before any queries can be executed.", EnableSession:=True)> _
        Public Function SessionStart(ByRef SessionID As String, ByVal ClientReference As String, ByVal SessionControl As Agora.WS.Manager.csManager.LS_SESSION_CONTROL, ByVal DevKey As String, ByRef ErrorMessage As String) As Agora.WS.Manager.csManager.LS_SESSION_START
        'all session functions should be done with a session id. 
        'The local one only works on the primary first page due to cookie limitations and therefore is not guaranteed
        'usually we only retrieve it once, but always set it
        Select Case SessionControl
            Case Agora.WS.Manager.csManager.LS_SESSION_CONTROL.USE_COOKIE
                ' Cookie mode ties the service session to the ASP.NET session cookie. That is why
                ' _SessionAllocate can later fall back to Session.SessionID when a call sends a
                ' blank ID.
                SessionID = Session.SessionID
        End Select
        SessionStart = SharedState.Manager.SessionStart(DevKey, ClientReference, SessionControl, SessionID, ErrorMessage, False)
    End Function
    ''' <summary>
    ''' Returns the text "True" or "False" (CStr of a Boolean) rather than a Boolean, so clients
    ''' compare strings. It checks only that the ID exists and allocates no worker.
    ''' </summary>
    <WebMethod(Description:="Is the Session ID still valid", EnableSession:=True)> _
    Public Function SessionIsValid(ByVal SessionID As String) As String
        If Not SharedState.Manager.SessionIdExists(SessionID) Then
            Return CStr(False)
        End If
        Return CStr(True)
    End Function
    ''' <summary>
    ''' Returns this request's ASP.NET session ID. It names a service session only if SessionStart
    ''' was called in USE_COOKIE mode within the same cookie session.
    ''' </summary>
    <WebMethod(Description:="Get the current Session ID, only good if cookies are in use", EnableSession:=True)> _
    Public Function SessionIdGet() As String
        Return Session.SessionID
    End Function
    ''' <summary>
    ''' A blank or missing SessionID falls back to the cookie session ID, matching _SessionAllocate.
    ''' IIf evaluates both branches, so Session.SessionID is read even when an explicit ID is given.
    ''' The True passed to the manager is forwarded unchanged.
    ''' </summary>
    <WebMethod(Description:="Terminate the Session", EnableSession:=True)> _
    Public Function SessionTerminate(ByVal SessionID As String) As Agora.WS.Manager.csManager.LS_SESSION_TERMINATE
        'Terminates the session.
        'Both the id and the cookie based session variable are now invalid.
        'only the id based version is completely independent and the variable should not be used within the same page after termination
        Return SharedState.Manager.SessionTerminate(CStr(IIf(Trim(SessionID) = "", Session.SessionID, SessionID)), True)

    End Function
    ''' <summary>
    ''' This shows the pattern most session-bound methods below follow. A worker is allocated first,
    ''' which throws on an invalid session. The worker is called inside Try, usage is recorded with
    ''' SessionStatsUpdate, and the worker is released in Finally. The empty Catch turns any worker
    ''' exception into a Nothing result rather than an exception for the client.
    ''' </summary>
    <WebMethod(Description:="System Assembly information such as version details", EnableSession:=True)> _
    Public Function SystemAssemblyDetailsGet(ByVal SessionID As String) As Agora.Engine.csDtoSystemAssembly
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoSystemAssembly = Nothing
        Dim WorkerIndex As Object
        ' The literal "" fills the ByRef ErrorMessage slot, so any allocation text is discarded.
        ' Failures still reach the client because ThrowError defaults to True. The Int32 result is
        ' held in an Object and converted back with CInt at each use.
        WorkerIndex = _SessionAllocate(SessionID, "SystemAssemblyDetailsGet", SesssionIndex, "")
        Try
            ' CInt(WorkerIndex) recovers the index into the manager's Worker collection. The
            ' worker belongs to this call only until _SessionRelease in Finally.
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).SystemAssemblyDetailsGet
            ' The count and the second integer are fixed for this call and passed straight to the
            ' manager's usage statistics. Statistics are recorded only when the worker call
            ' returned without throwing.
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            ' Runs after success and after a swallowed exception, so the worker is handed back
            ' whenever the Try was entered. It is not reached when _SessionAllocate throws,
            ' because that call sits outside the Try.
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same allocate, call, record and release sequence as SystemAssemblyDetailsGet. An exception
    ''' from the worker leaves the result Nothing.
    ''' </summary>
    <WebMethod(Description:="System serialisation information such as licensee details", EnableSession:=True)> _
    Public Function SystemSerialisationDetailsGet(ByVal SessionID As String) As Agora.Engine.csDtoSystemSerialisation
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoSystemSerialisation = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "SystemSerialisationDetailsGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).SystemSerialisationDetailsGet
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same sequence again, for the email settings DTO. Usage is recorded with the same fixed pair
    ''' as the other system getters, and an exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="System email settings", EnableSession:=True)> _
    Public Function SystemEmailSettingsGet(ByVal SessionID As String) As Agora.Engine.csDtoSystemEmail
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoSystemEmail = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "SystemEmailSettingsGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).SystemEmailSettingsGet
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Goes through the worker's oAgora.DTO.System object rather than a direct worker method. It
    ''' records no usage statistics, and an exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="System DataLink update directory settings", EnableSession:=True)> _
    Public Function SystemDataLinkSettingsGet(ByVal SessionID As String) As Agora.Engine.csDtoSystemDataLinkSettings
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoSystemDataLinkSettings = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "SystemDataLinkSettingsGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.System.DataLinkUpdateSettingsGet()
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Unlike most methods here, a worker failure is rethrown as a SoapException whose text begins
    ''' "Web Service Error ", so a failed update reaches the client instead of passing unnoticed.
    ''' Settings is ByRef, so any change the worker makes to it is returned.
    ''' </summary>
    <WebMethod(Description:="System DataLink update directory settings", EnableSession:=True)> _
    Public Sub SystemDataLinkSettingsSet(ByVal SessionID As String, ByRef Settings As Agora.Engine.csDtoSystemDataLinkSettings)
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "SystemDataLinkSettingsSet", SesssionIndex, "")
        Try
            SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.System.DataLinkUpdateSettingsSet(Settings)
        Catch ex As Exception
            ' ServerFaultCode marks this as a server-side failure, whereas the session checks in
            ' _SessionAllocate use ClientFaultCode. Finally still releases the worker before the
            ' exception leaves the method.
            Throw New System.Web.Services.Protocols.SoapException("Web Service Error " & ex.Message, SoapException.ServerFaultCode, "XXX")
        Finally
            _SessionRelease(SesssionIndex)
        End Try
    End Sub
    ''' <summary>
    ''' Logs a user on through the manager, which receives both the worker and the session index, so
    ''' the logon is tied to the session. Once the session is valid, any exception becomes
    ''' INTERNAL_ERROR with one text in both message outputs, so the client gets a result code
    ''' rather than an exception.
    ''' </summary>
    <WebMethod(Description:="User Logon, this is done after you have been assigned a session id and is required before any queries are executed", EnableSession:=True)> _
        Public Function UserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE, ByRef Message As String, ByRef DeveloperMessage As String) As Agora.Engine.csDtoUser.LS_USER_VALIDATE
        Dim SessionIndex As Integer
        Dim pResult As Agora.Engine.csDtoUser.LS_USER_VALIDATE
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserLogon", SessionIndex, "")
        Try
            ' TimeoutMinutes follows Mode in the manager's argument list, the reverse of this
            ' method's own parameter order. Keep that in mind when changing either signature.
            pResult = SharedState.Manager.UserLogon(CInt(WorkerIndex), SessionIndex, UserCode, UserPassword, Mode, TimeoutMinutes, Message, DeveloperMessage)
            SharedState.Manager.SessionStatsUpdate(SessionIndex, 1, 10)
        Catch ex As Exception
            Message = "Web Service Error " & ex.Message
            DeveloperMessage = Message
            ' Both message outputs are overwritten above, replacing anything the manager had
            ' already set before it threw.
            pResult = Agora.Engine.csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR
        Finally
            _SessionRelease(SessionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Passes the raw SessionID string to the manager, not the identifier _SessionAllocate
    ''' resolved, so a blank ID that was accepted through the cookie path reaches the manager blank.
    ''' Hash and ErrorMessage return by reference, and if the manager throws, the result stays at
    ''' the default False.
    ''' </summary>
    <WebMethod(Description:="User Single Sign on hash", EnableSession:=True)> _
    Public Function UserSingleSignOnHash(ByVal SessionID As String, ByVal Validate As String, ByRef Hash As String, ByRef ErrorMessage As String) As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserSingleSignOnHash", SesssionIndex, "")
        Try
            UserSingleSignOnHash = SharedState.Manager.UserSingleSignOn(SessionID, Validate, CInt(WorkerIndex), ErrorMessage, Hash)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 10)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try

    End Function
    ''' <summary>
    ''' The result is assigned through the function name, so an exception leaves it at the default
    ''' False. The trailing False in the manager call is forwarded unchanged.
    ''' </summary>
    <WebMethod(Description:="User Logoff, this should be done before the session is terminated", EnableSession:=True)> _
        Public Function UserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserLogoff", SesssionIndex, "")
        Try
            UserLogoff = SharedState.Manager.UserLogoff(CInt(WorkerIndex), SesssionIndex, UserCode, Message, DeveloperMessage, False)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 10)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
    End Function
    ''' <summary>
    ''' Checks credentials through the worker's user DTO without the manager's logon step. Mode and
    ''' LastAttempt are forwarded unchanged, and any exception becomes INTERNAL_ERROR with a "Web
    ''' Service Error " message.
    ''' </summary>
    <WebMethod(Description:="User validation, check user name and password", EnableSession:=True)> _
    Public Function UserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByRef Message As String) As Agora.Engine.csDtoUser.LS_USER_VALIDATE
        Dim pResult As Agora.Engine.csDtoUser.LS_USER_VALIDATE
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserValidate", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.Validate(UserCode, UserPassword, Mode, LastAttempt, Message)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 10)
        Catch ex As Exception
            Message = "Web Service Error " & ex.Message
            pResult = Agora.Engine.csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The worker returns an LS_USER_VALIDATE value, which is converted with CBool: the result is
    ''' False only when the enum's underlying value is 0, and True for any other value. If the
    ''' worker throws, Result keeps its default 0 and the method returns False.
    ''' </summary>
    <WebMethod(Description:="Change an User password", EnableSession:=True)> _
    Public Function UserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        Dim Result As Agora.Engine.csDtoUser.LS_USER_VALIDATE
        WorkerIndex = _SessionAllocate(SessionID, "UserPasswordChange", SesssionIndex, "")
        Try
            Result = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.PasswordChange(UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 10)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return CBool(Result)
    End Function
    ''' <summary>
    ''' Usage is recorded only when a user was found. A missing user returns Nothing and records
    ''' nothing, and an exception returns Nothing as well.
    ''' </summary>
    <WebMethod(Description:="Get User details, does not contain passwords", EnableSession:=True)> _
            Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String) As Agora.Engine.csDtoUserItem
        Dim pResult As Agora.Engine.csDtoUserItem = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserFind", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.Find(UserCode)
            If pResult IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 40)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Statistics use the array's Length: a list of 12 users records 12. A Nothing list or a
    ''' Nothing Item array skips the update.
    ''' </summary>
    <WebMethod(Description:="Get a list of User details, does not contain passwords", EnableSession:=True)> _
        Public Function UserListGet(ByVal SessionID As String) As Agora.Engine.csDtoUserList
        Dim pResult As Agora.Engine.csDtoUserList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.ListGet()
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 4)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The remote security lookups record no usage statistics. On an exception the result stays
    ''' Nothing.
    ''' </summary>
    <WebMethod(Description:="Get a Remote Security User", EnableSession:=True)> _
        Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As Agora.Engine.csDtoUserRemoteSecItem
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoUserRemoteSecItem = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityFind", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.RemoteSecurity.Find(Code)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same shape as UserRemoteSecurityFind but returns the whole list, again without statistics.
    ''' </summary>
    <WebMethod(Description:="User Remote Security List get", EnableSession:=True)> _
    Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As Agora.Engine.csDtoUserRemoteSecList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoUserRemoteSecList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.RemoteSecurity.ListGet()
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Looks up one remote security group by code, with no statistics. An exception returns
    ''' Nothing.
    ''' </summary>
    <WebMethod(Description:="Get a Remote Security User Groups", EnableSession:=True)> _
        Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As Agora.Engine.csDtoUserRemoteSecGroupItem
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoUserRemoteSecGroupItem = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupFind", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.RemoteSecurity.GroupFind(Code)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Returns every remote security group from the worker. An exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="User Remote Security Group List get", EnableSession:=True)> _
        Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As Agora.Engine.csDtoUserRemoteSecGroupList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoUserRemoteSecGroupList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.User.RemoteSecurity.GroupListGet()
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
#End Region
#Region "Products/Alrivik"
    'Productname
    <WebMethod(Description:="Get a list of currently connected products (alrivik)", EnableSession:=True)> _
    Public Function ProductListGet(ByVal SessionID As String) As Agora.Engine.csDtoProductList
        ' Records Item.Length products, so an empty array records 0, and a Nothing list or array
        ' records nothing. The statistics use a larger fixed second value than the user calls do.
        Dim pResult As Agora.Engine.csDtoProductList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.ListGet()
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 100)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' GetIcons is forwarded unchanged. Statistics are recorded only when a product came back, and
    ''' a missing product returns Nothing.
    ''' </summary>
    <WebMethod(Description:="Get details for the specified product (Alrivik)", EnableSession:=True)> _
    Public Function ProductFind(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean) As Agora.Engine.csDtoProductItem
        Dim pResult As Agora.Engine.csDtoProductItem = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductFind", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.Find(ProductCode, GetIcons)
            If pResult IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 100)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' An exception leaves pResult at its default False, so to the client a failure looks the same
    ''' as an invalid product code.
    ''' </summary>
    <WebMethod(Description:="Check if the Product code is valid or not returns True if OK", EnableSession:=True)> _
    Public Function ProductIsValid(ByVal SessionID As String, ByVal ProductCode As String) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductIsValid", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.IsValid(ProductCode)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' SearchDirectories is forwarded unchanged to the worker. No usage statistics are recorded,
    ''' and an exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="Get the Fenteno details,for everything installed on this server", EnableSession:=True)> _
    Public Function ProductDirectoryListGet(ByVal SessionID As String, ByVal SearchDirectories() As String) As Agora.Engine.csDtoProductDirectoryList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoProductDirectoryList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductDirectoryListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.DirectoryListGet(SearchDirectories)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Item is ByRef and filled by the worker. The name given to allocation is
    ''' "ProductDirectoryListGet", so allocation errors from this call carry that name.
    ''' </summary>
    <WebMethod(Description:="Get the Fenteno details, installed on this server", EnableSession:=True)> _
    Public Function ProductDirectoryDetailsGet(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByRef Item As Agora.Engine.csDtoProductDirectoryItem) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductDirectoryListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.DirectoryDetailsGet(FentenoDirectory, FentenoFile, Item)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Both lists are ByRef, so the changes the worker makes while comparing travel back to the
    ''' client in the SOAP response. False comes from the worker or from a swallowed exception.
    ''' </summary>
    <WebMethod(Description:="Compare the two lists of alrivik and set the Compare property based on if a new version is available or not", EnableSession:=True)> _
    Public Function ProductDirectoryComparison(ByVal SessionID As String, ByRef InstalledList As Agora.Engine.csDtoProductDirectoryList, ByRef UpdateList As Agora.Engine.csDtoProductDirectoryList) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductDirectoryComparison", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.DirectoryComparison(InstalledList, UpdateList)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The worker fills Item in place and the ByRef parameter carries it back, zipped image
    ''' included. False comes from the worker's own result or from a swallowed exception.
    ''' </summary>
    <WebMethod(Description:="Zip the specified fenteno item and return it as a byte array in Item.ZippedDirectoryImage", EnableSession:=True)> _
    Public Function ProductDirectoryImageGet(ByVal SessionID As String, ByRef Item As Agora.Engine.csDtoProductDirectoryItem) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ProductDirectoryImageGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.DirectoryImageGet(Item)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The admin password is checked before any worker is allocated, so a mismatch returns False
    ''' without touching the session and needs no release. After that the usual sequence runs, and
    ''' Item returns by reference.
    ''' </summary>
    <WebMethod(Description:="UnZip the fenteno folder set in the Item.ZippedDirectoryImage byte array into the Web Service Fenteno directory", EnableSession:=True)> _
    Public Function ProductDirectoryImageSet(ByVal SessionID As String, ByRef Item As Agora.Engine.csDtoProductDirectoryItem, ByVal Password As String) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        If Password <> System.Web.Configuration.WebConfigurationManager.AppSettings("AdminPassword") Then Return False
        WorkerIndex = _SessionAllocate(SessionID, "ProductDirectoryImageSet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Product.DirectoryImageSet(Item)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
#End Region
#Region "Tables"
    ''' <summary>
    ''' ProductCode is forwarded unchanged, and usage is recorded as Item.Length tables. A Nothing
    ''' list or array skips the update.
    ''' </summary>
    <WebMethod(Description:="Get a complete flat list of all Tables for the specified Product." & vbLf & _
        "this list is should only be used for permission as some of the table descriptions may depend on the super field context.", _
        EnableSession:=True)> _
            Public Function TableListGet(ByVal SessionID As String, ByVal ProductCode As String) As Agora.Engine.csDtoTableList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoTableList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TableListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Table.ListGet(ProductCode)
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 12)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The table details come back through pTableItem and the feedback list is the result.
    ''' Statistics are recorded only when a table item came back.
    ''' </summary>
    <WebMethod(Description:="Get the full Table details based on the Product and any super field values.", EnableSession:=True)> _
        Public Function TableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pTableItem As Agora.Engine.csDtoTableItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TableDetailsGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.TableDetailsGet(pQueryItem, pTableItem)
            If pTableItem IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 40)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' pLookup is filled by reference and the feedback list is returned. No statistics are
    ''' recorded.
    ''' </summary>
    <WebMethod(Description:="Get a Table lookup based on the Product and Super Field details in the Query DTO", EnableSession:=True)> _
     Public Function TableLookupGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pLookup As Agora.Engine.csDtoLookup) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TableLookupGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.TableLookupGet(pQueryItem, pLookup)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Makes the same worker call as TableLookupGet, with ShowHiddenTables as an extra argument.
    ''' </summary>
    <WebMethod(Description:="Get a Table lookup based on the Product and Super Field details in the Query DTO, including hidden tables", EnableSession:=True)> _
     Public Function TableLookupHiddenGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pLookup As Agora.Engine.csDtoLookup, ByVal ShowHiddenTables As Boolean) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TableLookupHiddenGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.TableLookupGet(pQueryItem, pLookup, ShowHiddenTables)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
#End Region
#Region "Trees"
    ''' <summary>
    ''' Statistics use UBound of the Item array, which is its last index rather than its length: a
    ''' tree list of 10 items records 9, and a single item records 0.
    ''' </summary>
    <WebMethod(Description:="Get a list of root Fields and Joins based on Product, Super Fields and Table defined in the Query DTO", EnableSession:=True)> _
        Public Function TreeListGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pTreeList As Agora.Engine.csDtoTreeList) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Tree.ListGet(pQueryItem, pTreeList)
            If pTreeList IsNot Nothing AndAlso pTreeList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pTreeList.Item), 8)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The trailing True is passed to ListBranchGet unchanged. Counting uses UBound as in
    ''' TreeListGet.
    ''' </summary>
    <WebMethod(Description:="Get a branch of the Selection list based on the header node code path and query dto", EnableSession:=True)> _
            Public Function TreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As Agora.Engine.csDtoTreeList) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeBranchListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Tree.ListBranchGet(pQueryItem, pCodePath, pTreeList, True)
            If pTreeList IsNot Nothing AndAlso pTreeList.Item IsNot Nothing Then
                'special condition to allow ubound>+32K
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pTreeList.Item), 8)

            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' pQueryItem is ByRef here, so any changes the worker makes to the query return to the client.
    ''' DepthLimit is an Int16 forwarded unchanged. The name given to allocation is
    ''' "TreeBranchListGet".
    ''' </summary>
    <WebMethod(Description:="Get recursive list of the Selection list based on query dto", EnableSession:=True)> _
            Public Function TreeRecursiveGet(ByVal SessionID As String, ByRef pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pTreeRecursiveList As Agora.Engine.csDtoTreeRecursiveList, ByVal DepthLimit As Int16) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeBranchListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Tree.ListRecursiveGet(pQueryItem, pTreeRecursiveList, DepthLimit)
            If pTreeRecursiveList IsNot Nothing AndAlso pTreeRecursiveList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pTreeRecursiveList.Item), 8)

            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
#End Region
#Region "Language"
    ''' <summary>
    ''' pTransList is filled in place and returned by reference. Statistics use UBound of its Item
    ''' array, so 20 keys record 19.
    ''' </summary>
    <WebMethod(Description:="Resolve Translation Language keys", EnableSession:=True)> _
            Public Function LanguageTransKeysGet(ByVal SessionID As String, ByRef pTransList As Agora.Engine.csDtoTranslateList) As Boolean
        Dim pResult As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "LanguageTransKeysGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Language.TransKeysGet(pTransList)
            If pTransList IsNot Nothing AndAlso pTransList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pTransList.Item), 7)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' LanguageKey is ByRef and passed to TransMesPlus, so the worker may update it. An exception
    ''' returns the initial empty string.
    ''' </summary>
    <WebMethod(Description:="Translation a single Language key", EnableSession:=True)> _
            Public Function LanguageTransMes(ByVal SessionID As String, ByRef LanguageKey As String) As String
        Dim pResult As String = ""
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "LanguageTransMes", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Language.TransMesPlus(LanguageKey)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
#End Region
#Region "Dictionary"
    ''' <summary>
    ''' Usage is counted with Item.Length of the returned language array.
    ''' </summary>
    <WebMethod(Description:="Get a list of available languages", EnableSession:=True)> _
    Public Function LanguageListGet(ByVal SessionID As String) As Agora.Engine.csDtoLanguageList
        Dim pResult As Agora.Engine.csDtoLanguageList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "LanguageListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Language.ListGet()
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 7)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Writes the language onto the manager's session entry rather than the worker, so it applies
    ''' to later calls on this session. Values outside the ENGLISH to MAX_COUNT range are ignored
    ''' without error and are not counted.
    ''' </summary>
    <WebMethod(Description:="Set the default language to be used for this session", EnableSession:=True)> _
        Public Sub LanguageSet(ByVal SessionID As String, ByVal Language As Agora.Engine.csEngineConstants.LS_LANGUAGE)
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "LanguageSet", SesssionIndex, "")
        Try
            Select Case Language
                ' The VB range is inclusive at both ends, so MAX_COUNT itself is accepted as a
                ' language.
                Case Engine.csEngineConstants.LS_LANGUAGE.ENGLISH To Engine.csEngineConstants.LS_LANGUAGE.MAX_COUNT
                    SharedState.Manager.Session.Item(SesssionIndex).Language = Language
                    SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
            End Select
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the session's language from the manager's session entry, as stored by LanguageSet.
    ''' </summary>
    <WebMethod(Description:="Get the default language to be used for this session", EnableSession:=True)> _
        Public Function LanguageGet(ByVal SessionID As String) As Agora.Engine.csEngineConstants.LS_LANGUAGE
        Dim SessionIDIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "LanguageGet", SessionIDIndex, "")
        ' ENGLISH is assigned before the Try, so a failure reading the session still returns a
        ' defined language.
        LanguageGet = Engine.csEngineConstants.LS_LANGUAGE.ENGLISH
        Try
            LanguageGet = SharedState.Manager.Session.Item(SessionIDIndex).Language
            SharedState.Manager.SessionStatsUpdate(SessionIDIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SessionIDIndex)
        End Try
    End Function
    ''' <summary>
    ''' Code is forwarded unchanged, and usage is counted with Item.Length of the returned array.
    ''' </summary>
    <WebMethod(Description:="Get a list of dictionary key details, leave Code as blank for a complete list", EnableSession:=True)> _
    Public Function DictionaryListGet(ByVal SessionID As String, ByVal Code As String) As Agora.Engine.csDtoDictionaryList
        Dim pResult As Agora.Engine.csDtoDictionaryList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "DictionaryListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Dictionary.ListGet(Code)
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 20)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Records a count of 2 rather than 1. An exception returns the initial empty string.
    ''' </summary>
    <WebMethod(Description:="Find the dictionary code and return a description based on the current language", EnableSession:=True)> _
        Public Function DinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String) As String
        Dim pResult As String = ""
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "DinctionaryFindDescription", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Dictionary.FindDescription(Code)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 2, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Failures are rethrown as a server SoapException, so a failed update reaches the client as an
    ''' exception rather than as False. pDictionaryItem is ByRef and returns whatever the worker
    ''' changed.
    ''' </summary>
    <WebMethod(Description:="Update or create new dictionary details", EnableSession:=True)> _
    Public Function DictionaryUpdate(ByVal SessionID As String, ByRef pDictionaryItem As Agora.Engine.csDtoDictionaryItem) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "DictionaryUpdate", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Dictionary.Update(pDictionaryItem)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 20)
        Catch ex As Exception
            Throw New System.Web.Services.Protocols.SoapException("Web Service Error " & ex.Message, SoapException.ServerFaultCode, "XXX")
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Unlike DictionaryUpdate, exceptions here are swallowed and the method returns False.
    ''' </summary>
    <WebMethod(Description:="Delete dictionary details", EnableSession:=True)> _
    Public Function DictionaryDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "DictionaryDelete", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Dictionary.Delete(Code)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 20)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
#End Region
#Region "Tree Hierarchy"
    ''' <summary>
    ''' One item is recorded even when the worker returns Nothing for the node.
    ''' </summary>
    <WebMethod(Description:="Find a single Tree Hierarchy node", EnableSession:=True)> _
    Public Function TreeHierarchyFind(ByVal SessionID As String, ByVal Category As Int32, ByVal NodeID As Int32) As Agora.Engine.csDtoTreeHierarchyItem
        Dim pResult As Agora.Engine.csDtoTreeHierarchyItem = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyFind", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.Find(Category, NodeID)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 20)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Category and ParentID are ByRef, so values the worker changes go back to the client.
    ''' Statistics count Item.Length siblings.
    ''' </summary>
    <WebMethod(Description:="Find the direct siblings based  on the ParentID, returns nothing not found, " & _
                            " Set ParentID to 0 for root nodes", _
                    EnableSession:=True)> _
    Public Function TreeHierarchyFindSiblings(ByVal SessionID As String, ByRef Category As Int32, ByRef ParentID As Int32) As Agora.Engine.csDtoTreeHierarchyList
        Dim pResult As Agora.Engine.csDtoTreeHierarchyList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyFindSiblings", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.FindSiblings(Category, ParentID)
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 30)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same as TreeHierarchyFindSiblings, but calls FindChildren.
    ''' </summary>
    <WebMethod(Description:="Find all the children of ParentID, returns nothing not found, " & _
                            " Set ParentID to 0 for root nodes", _
               EnableSession:=True)> _
    Public Function TreeHierarchyFindChildren(ByVal SessionID As String, ByRef Category As Int32, ByRef ParentID As Int32) As Agora.Engine.csDtoTreeHierarchyList
        Dim pResult As Agora.Engine.csDtoTreeHierarchyList = Nothing
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyFindChildren", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.FindChildren(Category, ParentID)
            If pResult IsNot Nothing AndAlso pResult.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pResult.Item.Length, 30)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Records a count of 1 however many nodes List holds. False comes from the worker or from a
    ''' swallowed exception.
    ''' </summary>
    <WebMethod(Description:="Delete Tree Hierarchy nodes", EnableSession:=True)> _
    Public Function TreeHierarchyDelete(ByVal SessionID As String, ByRef List As Agora.Engine.csDtoTreeHierarchyList) As Boolean
        Dim pResult As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyDelete", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.Delete(List)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 20)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Deletes by category only. An exception gives False.
    ''' </summary>
    <WebMethod(Description:="Delete all Tree Hierarchy nodes based on the category", EnableSession:=True)> _
        Public Function TreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Int32) As Boolean
        Dim pResult As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyDeleteAll", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.DeleteAll(Category)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 20)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' List is ByRef, so the NodeID values the worker assigns return to the client. Statistics use
    ''' UBound, so adding 5 nodes records 4.
    ''' </summary>
    <WebMethod(Description:="Add Tree Hierarchy nodes, NodeID is set with the unique ID", EnableSession:=True)> _
    Public Function TreeHierarchyAdd(ByVal SessionID As String, ByRef List As Agora.Engine.csDtoTreeHierarchyList) As Boolean
        Dim pResult As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyAdd", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.Add(List)
            If List IsNot Nothing AndAlso List.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(List.Item), 30)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same flow as TreeHierarchyAdd. False comes from the worker's result or from a swallowed
    ''' exception.
    ''' </summary>
    <WebMethod(Description:="Update Tree Hierarchy nodes, return false if data is invalid or failed to commit", EnableSession:=True)> _
    Public Function TreeHierarchyUpdate(ByVal SessionID As String, ByRef List As Agora.Engine.csDtoTreeHierarchyList) As Boolean
        Dim pResult As Boolean
        Dim SesssionIndex As Int32
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "TreeHierarchyUpdate", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.TreeHierarchy.Update(List)
            If List IsNot Nothing AndAlso List.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(List.Item), 30)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function

#End Region
#Region "Query"
    ''' <summary>
    ''' First checks whether the manager has marked this session's user as killed; if so, no query
    ''' runs and the client gets ERROR_USER_KILLED feedback. Otherwise the worker executes the query
    ''' and fills pRecordSet by reference. Any exception becomes ERROR_INTERNAL feedback instead of
    ''' a SoapException, so the client always gets a feedback list.
    ''' </summary>
    <WebMethod(Description:="Execute a Fenteno Query based on a Query DTO class, check the feedback DTO for any problems with the query.", _
        EnableSession:=True)> _
            Public Function QueryExecute(ByVal SessionID As String, ByVal Query As Agora.Engine.csDtoQueryItem, ByRef pRecordSet As Agora.Engine.csDtoRecordSet) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryExecute", SesssionIndex, "")
        Try
            If SharedState.Manager.UserKilled(CInt(WorkerIndex), SesssionIndex) Then
                pResult = New Agora.Engine.csDtoQueryFeedBackList
                pResult.Add(Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_KILLED, "Your user logon has been cleared, so no further queries are possible." & vbLf & _
                    "Please restart your application and try again.")
            Else
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.Execute(Query, pRecordSet)
                'session usage counts
                If pRecordSet IsNot Nothing AndAlso pRecordSet.Item IsNot Nothing Then
                    ' Records UBound of the Item array, ColumnCount and the query's own mode. For
                    ' example, an Item array of 100 entries with 8 columns records 99 and 8.
                    SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pRecordSet.Item), pRecordSet.ColumnCount, Query.QueryMode)
                End If
            End If
        Catch ex As Exception
            pResult = New Agora.Engine.csDtoQueryFeedBackList
            pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Web Service Error " & ex.Message)
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' A killed user and an exception both yield a new empty list with ErrorsDetected True and no
    ''' message text. Feedback for each query comes only from the worker's batch result. No
    ''' statistics are recorded.
    ''' </summary>
    <WebMethod(Description:="Execute a many Fenteno Queries based on a Query DTO class, check the feedback DTO for any problems with the query.", _
        EnableSession:=True)> _
            Public Function QueryExecuteBatch(ByVal SessionID As String, ByVal QueryList As Agora.Engine.csDtoQueryList) As Agora.Engine.csDtoRecordSetList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoRecordSetList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryExecuteBatch", SesssionIndex, "")
        Try
            If SharedState.Manager.UserKilled(CInt(WorkerIndex), SesssionIndex) Then
                pResult = New csDtoRecordSetList
                pResult.ErrorsDetected = True
            Else
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ExecuteBatch(QueryList)
            End If
        Catch ex As Exception
            pResult = New csDtoRecordSetList
            pResult.ErrorsDetected = True

        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same killed-user guard and error handling as QueryExecute. SQL text carries no query DTO to
    ''' supply a mode, so the mode used for statistics is read from the worker after execution.
    ''' </summary>
    <WebMethod(Description:="Execute a Fenteno Query using Fenteno SQL, check the feedback DTO for any problems with the query.", _
         EnableSession:=True)> _
             Public Function QueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByRef pRecordSet As Agora.Engine.csDtoRecordSet) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryExecuteSQL", SesssionIndex, "")
        Try
            If SharedState.Manager.UserKilled(CInt(WorkerIndex), SesssionIndex) Then
                pResult = New Agora.Engine.csDtoQueryFeedBackList
                pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_KILLED, "Your user logon has been cleared, so no further queries are possible." & vbLf & _
                    "Please restart your application and try again.")
            Else
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ExecuteSQL(SQLstatement, pRecordSet)
                'session usage counts
                If pRecordSet IsNot Nothing AndAlso pRecordSet.Item IsNot Nothing Then
                    ' The mode is read while this call still holds the worker, before Finally
                    ' releases it, and is cast to LS_QUERY_MODE for the statistics call.
                    Dim QueryMode As Object = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).QueryModeGet
                    SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pRecordSet.Item), pRecordSet.ColumnCount, CType(QueryMode, Agora.Engine.csDtoQuery.LS_QUERY_MODE))
                End If
            End If
        Catch ex As Exception
            pResult = New Agora.Engine.csDtoQueryFeedBackList
            pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Web Service Error " & ex.Message)
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' QuerySqlList is ByRef. The guard and error handling match QueryExecuteBatch, and no
    ''' statistics are recorded.
    ''' </summary>
    <WebMethod(Description:="Execute a many Fenteno Queries using Fenteno SQL, check the feedback in the record set DTO for any problems with the queries.", _
        EnableSession:=True)> _
            Public Function QueryExecuteSQLBatch(ByVal SessionID As String, ByRef QuerySqlList As Agora.Engine.csDtoQuerySqlList) As Agora.Engine.csDtoRecordSetList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoRecordSetList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryExecuteSQLBatch", SesssionIndex, "")
        Try
            If SharedState.Manager.UserKilled(CInt(WorkerIndex), SesssionIndex) Then
                pResult = New csDtoRecordSetList
                pResult.ErrorsDetected = True
            Else
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ExecuteSQLBatch(QuerySqlList)
            End If
        Catch ex As Exception
            pResult = New csDtoRecordSetList
            pResult.ErrorsDetected = True

        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' A killed user gets a new list with ErrorsDetected True. An exception is swallowed by the
    ''' empty Catch and returns whatever pResult held, which is Nothing when the worker call itself
    ''' threw.
    ''' </summary>
    <WebMethod(Description:="Group SQL Queries so that the type lookups required can be determined", _
            EnableSession:=True)> _
            Public Function QueryLookupSQLGrouping(ByVal SessionID As String, ByRef pQuerySqlList As Agora.Engine.csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String) As Agora.Engine.csDtoQueryLookupSQLGroupingList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryLookupSQLGroupingList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryLookupSQLGrouping", SesssionIndex, "")
        Try
            If SharedState.Manager.UserKilled(CInt(WorkerIndex), SesssionIndex) Then
                pResult = New csDtoQueryLookupSQLGroupingList
                pResult.ErrorsDetected = True
            Else
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.LookupSQLGrouping(pQuerySqlList, TargetParmTag, Delimiter)
            End If
        Catch ex As Exception

        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Allocates with the IS_QUERY_PAGING job category instead of the default IS_HEAVY.
    ''' PageWasReady returns by reference. The statistics call passes UBound and ColumnCount with no
    ''' query mode.
    ''' </summary>
    <WebMethod(Description:="Try and get the specified PageNo based on the Query Page Handle, PageWasReady=True if page is not ready yet", _
        EnableSession:=True)> _
            Public Function QueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Int32, ByRef pRecordSet As Agora.Engine.csDtoRecordSet, ByRef PageWasReady As Boolean) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryPageGet", SesssionIndex, "", WS.Manager.csManager.LS_JOB_CAT.IS_QUERY_PAGING)
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.PageGet(Handle, PageNo, pRecordSet, PageWasReady)
            If pRecordSet IsNot Nothing AndAlso pRecordSet.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pRecordSet.Item), pRecordSet.ColumnCount)
            End If
        Catch ex As Exception
            pResult = New Agora.Engine.csDtoQueryFeedBackList
            pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Web Service Error " & ex.Message)
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Also allocates under the paging category. The name given to allocation is "QueryPageGet", so
    ''' allocation errors from this call name that method.
    ''' </summary>
    <WebMethod(Description:="Close a query Page Handle", _
        EnableSession:=True)> _
          Public Function QueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryPageGet", SesssionIndex, "", WS.Manager.csManager.LS_JOB_CAT.IS_QUERY_PAGING)
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.PageHandleClose(Handle)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch ex As Exception
            pResult = New Agora.Engine.csDtoQueryFeedBackList
            pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Web Service Error " & ex.Message)
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Loads the template into pQuery, then executes it. Any non-Nothing feedback list from
    ''' TemplateLoad ends the Try and is returned as the result, and the query is not executed. The
    ''' killed-user guard and ERROR_INTERNAL handling match QueryExecute.
    ''' </summary>
    <WebMethod(Description:="Execute a Query based on a Template Code, check the feedback DTO for any problems with the query.", _
        EnableSession:=True)> _
            Public Function QueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByRef pRecordSet As Agora.Engine.csDtoRecordSet) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim pQuery As Agora.Engine.csDtoQueryItem = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryExecuteTemplate", SesssionIndex, "")
        Try
            If SharedState.Manager.UserKilled(CInt(WorkerIndex), SesssionIndex) Then
                pResult = New Agora.Engine.csDtoQueryFeedBackList
                pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_KILLED, "Your user logon has been cleared, so no further queries are possible." & vbLf & _
                    "Please restart your application and try again.")
            Else
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.TemplateLoad(TemplateCode, pQuery)
                If pResult IsNot Nothing Then
                    ' Exit Try still runs Finally, so the worker is released before the template
                    ' feedback is returned.
                    Exit Try
                End If
                pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.Execute(pQuery, pRecordSet)
                'session usage counts
                If pRecordSet IsNot Nothing AndAlso pRecordSet.Item IsNot Nothing Then
                    ' The mode comes from the query loaded from the template, because the client
                    ' sent only a code.
                    SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pRecordSet.Item), pRecordSet.ColumnCount, pQuery.QueryMode)
                End If
            End If
        Catch ex As Exception
            pResult = New Agora.Engine.csDtoQueryFeedBackList
            pResult.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Web Service Error " & ex.Message)
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Query is filled by reference. No statistics are recorded, and an exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="Load a Query Template stored on the Server database into a Query DTO", EnableSession:=True)> _
        Public Function QueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByRef Query As Agora.Engine.csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryTemplateLoad", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.TemplateLoad(TemplateCode, Query)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult

    End Function
    ''' <summary>
    ''' Validates without executing. It records a count of 1 with the same second value as the other
    ''' validate and convert calls below, and an exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="Validate a Query DTO without executing it, check the feedback for any problems with the query.", _
        EnableSession:=True)> _
            Public Function QueryValidate(ByVal SessionID As String, ByVal Query As Agora.Engine.csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryValidate", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.Validate(Query)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 100)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' query is ByRef because cleaning removes the problem filter and output items from it, and the
    ''' cleaned query returns to the client with the feedback.
    ''' </summary>
    <WebMethod(Description:="Validate a query DTO without executing it.  Cleans out any filter and output items that cause problems.", _
        EnableSession:=True)> _
            Public Function QueryValidateAndClean(ByVal sessionID As String, ByRef query As csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(sessionID, "QueryValidateAndClean", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ValidateAndClean(query)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 100)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same as QueryValidate but takes SQL text. An exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="Validate a Fenteno SQL Query without executing it, check the feedback for any problems with the query.", _
                EnableSession:=True)> _
    Public Function QueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryValidateSQL", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ValidateSQL(SqlStatement)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 100)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Both arguments are ByRef. The generated text comes back through SQLstatement, and any change
    ''' the worker makes to pQueryItem is returned too.
    ''' </summary>
    <WebMethod(Description:="Convert a Query DTO into a SQL statement", _
            EnableSession:=True)> _
            Public Function QueryConvertQueryToSQL(ByVal SessionID As String, ByRef pQueryItem As Agora.Engine.csDtoQueryItem, ByRef SQLstatement As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryConvertQueryToSQL", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertQueryToSQL(pQueryItem, SQLstatement)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 100)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The deparsed query is returned through Query, and the feedback list reports parsing
    ''' problems.
    ''' </summary>
    <WebMethod(Description:="Deparse the Fenteno SQL into a DTO Query object.", _
            EnableSession:=True)> _
            Public Function QueryConvertSQLToQuery(ByVal SessionID As String, ByVal SqlStatement As String, ByRef Query As Agora.Engine.csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryConvertSQLToQuery", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertSQLToQuery(SqlStatement, Query)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 100)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Converts a list of SQL statements into query DTOs, returned through pQueryList, and records
    ''' one statistics entry for the batch. If the worker throws, the result is Nothing.
    ''' </summary>
    <WebMethod(Description:="Deparse a list of Fenteno SQL into DTO Query objects.", _
        EnableSession:=True)> _
            Public Function QueryConvertSQLToQueryBatch(ByVal SessionID As String, ByRef pQuerySqlList As Agora.Engine.csDtoQuerySqlList, ByRef pQueryList As Agora.Engine.csDtoQueryList) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryConvertSQLToQueryBatch", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertSQLToQueryBatch(pQuerySqlList, pQueryList)
            Try
                ' Length throws when pQuerySqlList or its Item is Nothing. The inner Try keeps
                ' that from discarding the feedback already in pResult. Three statements record 3.
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pQuerySqlList.Item.Length, 100)
            Catch
            End Try
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Both sql and query are ByRef. A fixed count of 1 is recorded.
    ''' </summary>
    <WebMethod(Description:="Convert sql to a query item using an alternative method with no validation.", _
        EnableSession:=True)> _
           Public Function QueryConvertSQLToQueryNoValidation(sessionID As String, ByRef sql As String, ByRef query As csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(sessionID, "QueryConvertSQLToQueryNoValidation", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertSQLToQueryNoValidation(sql, query)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Takes arrays of SQL text and query items, both by reference. The count recorded stays 1
    ''' whatever the array length.
    ''' </summary>
    <WebMethod(Description:="Convert an array of sql to an array of query items using an alternative method with no validation.", _
        EnableSession:=True)> _
            Public Function QueryConvertSQLToQueryNoValidationBatch(sessionID As String, ByRef sql As String(), ByRef query As csDtoQueryItem()) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(sessionID, "QueryConvertSQLToQueryNoValidationBatch", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertSQLToQueryNoValidationBatch(sql, query)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Calling it returns Nothing. Declaring the type as a web method result puts it into the
    ''' generated service description, so clients get the class definition.
    ''' </summary>
    <WebMethod(Description:="Expose Sub-Classes", EnableSession:=True)> _
    Public Function StubsQueryLookupDynamicList() As Agora.Engine.csDtoLookupDynamicList
        Return Nothing
    End Function
    ''' <summary>
    ''' Same purpose as StubsQueryLookupDynamicList, for the fixed-list lookup type.
    ''' </summary>
    <WebMethod(Description:="Expose Sub-Classes", EnableSession:=True)> _
    Public Function StubsQueryLookupFixedList() As Agora.Engine.csDtoLookupFixedList
        Return Nothing
    End Function
    ''' <summary>
    ''' Same purpose, for the period lookup type.
    ''' </summary>
    <WebMethod(Description:="Expose Sub-Classes", EnableSession:=True)> _
    Public Function StubsQueryLookupPeriodList() As Agora.Engine.csDtoLookupPeriodList
        Return Nothing
    End Function
    ''' <summary>
    ''' Same purpose, for the date lookup type.
    ''' </summary>
    <WebMethod(Description:="Expose Sub-Classes", EnableSession:=True)> _
    Public Function StubsQueryLookupDateList() As Agora.Engine.csDtoLookupDateList
        Return Nothing
    End Function
    ''' <summary>
    ''' Same purpose, for the hierarchy lookup type.
    ''' </summary>
    <WebMethod(Description:="Expose Sub-Classes", EnableSession:=True)> _
    Public Function StubsQueryLookupHierarchyList() As Agora.Engine.csDtoLookupHierarchyList
        Return Nothing
    End Function
    ''' <summary>
    ''' FieldItem is filled by reference. Statistics are recorded only when a field came back.
    ''' </summary>
    <WebMethod(Description:="Get Field Details based on the specifed Query DTO and CodePath, check the feedback object for any problems with the query.", _
            EnableSession:=True)> _
    Public Function QueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As Agora.Engine.csDtoQueryItem, ByVal CodePath As String, ByRef FieldItem As Agora.Engine.csDtoFieldItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryFieldDetailsGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.FieldDetailsGet(Query, CodePath, FieldItem)
            If FieldItem IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 40)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' CodePathList and pFieldList are both ByRef, and usage is counted with Item.Length of the
    ''' returned field array.
    ''' </summary>
    <WebMethod(Description:="Get Field Details based on the specifed Query DTO and CodePath, check the feedback object for any problems with the query.", _
            EnableSession:=True)> _
    Public Function QueryFieldDetailsListGet(ByVal SessionID As String, ByVal Query As Agora.Engine.csDtoQueryItem, ByRef CodePathList As Agora.Engine.csDtoFieldCodePathList, ByRef pFieldList As Agora.Engine.csDtoFieldList) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryFieldDetailsListGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.FieldDetailsListGet(Query, CodePathList, pFieldList)
            If pFieldList IsNot Nothing AndAlso pFieldList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, pFieldList.Item.Length, 40)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Passes False to MandatoryFiltersGet; QuerySuperFiltersGet makes the same call with True.
    ''' Counting uses UBound of the field array.
    ''' </summary>
    <WebMethod(Description:="Get the mandatory filter field details, given the specified product,super field and table details.", _
        EnableSession:=True)> _
    Public Function QueryMandatoryFiltersGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pFieldList As Agora.Engine.csDtoFieldList) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryMandatoryFiltersGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.MandatoryFiltersGet(pQueryItem, False, pFieldList)
            If pFieldList IsNot Nothing AndAlso pFieldList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pFieldList.Item), 5)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' True selects the super filters in the shared MandatoryFiltersGet call.
    ''' </summary>
    <WebMethod(Description:="Get the mandatory super filter field details, given the specified product", _
            EnableSession:=True)> _
            Public Function QuerySuperFiltersGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef pFieldList As Agora.Engine.csDtoFieldList) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QuerySuperFiltersGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.MandatoryFiltersGet(pQueryItem, True, pFieldList)
            If pFieldList IsNot Nothing AndAlso pFieldList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pFieldList.Item), 5)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' ProductCode is forwarded. Counting uses UBound of the returned value array, so 4 values
    ''' record 3.
    ''' </summary>
    <WebMethod(Description:="Get the super field values for the specified Product (Fenteno)", _
        EnableSession:=True)> _
            Public Function QuerySuperFieldValuesGet(ByVal SessionID As String, ByVal ProductCode As String, ByRef pQuerySuperFieldValueList As Agora.Engine.csDtoQuerySuperFieldValueList) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QuerySuperFieldValuesGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.SuperFieldValuesGet(ProductCode, pQuerySuperFieldValueList)
            If pQuerySuperFieldValueList IsNot Nothing AndAlso pQuerySuperFieldValueList.Item IsNot Nothing Then
                SharedState.Manager.SessionStatsUpdate(SesssionIndex, UBound(pQuerySuperFieldValueList.Item), 3)
            End If
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' pQueryItem is rewritten in place and returned by reference. The statistics call records the
    ''' fixed pair 5 and 7.
    ''' </summary>
    <WebMethod(Description:="Convert all the filter values in the query dto to english which is the language neutral base", _
            EnableSession:=True)> _
            Public Function QueryConvertFilterValuesToNeutral(ByVal SessionID As String, ByVal CurrentLanguage As Agora.Engine.csEngineConstants.LS_LANGUAGE, ByRef pQueryItem As Agora.Engine.csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryConvertFilterValuesToNeutral", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertFilterValuesToNeutral(CurrentLanguage, pQueryItem)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 5, 7)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' ConvertList is ByRef and carries the worker's conversion results back to the client.
    ''' </summary>
    <WebMethod(Description:="Convert Descriptions with Paths into their CodePaths, Found will be false if invalid descriptions are found", _
        EnableSession:=True)> _
            Public Function QueryConvertDescriptionsToCodePaths(ByVal SessionID As String, ByVal SQLstatement As String, ByRef ConvertList As Agora.Engine.csDtoQueryConvertDescriptonList) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryConvertDescriptionsToCodePaths", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertDescriptionsToCodePaths(SQLstatement, ConvertList)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 5, 7)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Reverse of QueryConvertFilterValuesToNeutral. The allocation name is
    ''' "QueryConvertFilterValuesToNeutral", so allocation errors name that method.
    ''' </summary>
    <WebMethod(Description:="Convert all the filter values in the query dto from the engine neutral values to localized values", _
            EnableSession:=True)> _
            Public Function QueryConvertFilterValuesToLanguage(ByVal SessionID As String, ByVal ToLanguage As Agora.Engine.csEngineConstants.LS_LANGUAGE, ByRef pQueryItem As Agora.Engine.csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryConvertFilterValuesToNeutral", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.ConvertFilterValuesToLanguage(ToLanguage, pQueryItem)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 5, 7)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The allocation name is "QueryLookupFieldGet", unlike the method name. No statistics are
    ''' recorded.
    ''' </summary>
    <WebMethod(Description:="Get a field lookup based on the Product and Super Field details in the Query DTO", EnableSession:=True)> _
        Public Function QueryFieldLookupGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByVal pCodePath As String, ByRef pLookup As Agora.Engine.csDtoLookup) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryLookupFieldGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.FieldLookupGet(pQueryItem, pCodePath, pLookup)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Buffer is ByRef and receives the string form of the query. QueryBufferSet reverses the step.
    ''' </summary>
    <WebMethod(Description:="Create a query string buffer based on the query dto", EnableSession:=True)> _
                Public Function QueryBufferGet(ByVal SessionID As String, ByVal pQueryItem As Agora.Engine.csDtoQueryItem, ByRef Buffer As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryBufferGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.BufferGet(pQueryItem, Buffer)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult

    End Function
    ''' <summary>
    ''' Fills pQueryItem from the buffer produced by QueryBufferGet.
    ''' </summary>
    <WebMethod(Description:="Transfer query string buffer into a query dto", EnableSession:=True)> _
                Public Function QueryBufferSet(ByVal SessionID As String, ByVal Buffer As String, ByRef pQueryItem As Agora.Engine.csDtoQueryItem) As Agora.Engine.csDtoQueryFeedBackList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "QueryBufferSet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Query.BufferSet(Buffer, pQueryItem)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult

    End Function
    '=====================================================================================

    <WebMethod(Description:="Add an output item to the query", EnableSession:=True)> _
    Public Function QueryOutputItemAdd(sessionID As String, ByRef query As csDtoQueryItem, codepath As String) As Agora.Engine.csDtoQueryFeedBackList
        ' The query editing calls below take the query ByRef. The client sends its query, the
        ' worker edits it, and the edited query returns with the feedback, so each edit should
        ' start from the query returned by the previous one.
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemAdd", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemAdd(query, codepath)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Calls the same worker method name as QueryOutputItemAdd but passes an array of code paths.
    ''' The count recorded is 1 whatever the array length.
    ''' </summary>
    <WebMethod(Description:="Add output items to the query", EnableSession:=True)> _
    Public Function QueryOutputItemsAdd(sessionID As String, ByRef query As csDtoQueryItem, codepath() As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemsAdd", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemAdd(query, codepath)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' rowIndex is ByRef, so the worker can hand back a row position. isNormalFilter is forwarded
    ''' unchanged.
    ''' </summary>
    <WebMethod(Description:="Add a filter item to the query", EnableSession:=True)> _
      Public Function QueryFilterItemAdd(sessionID As String, ByRef query As csDtoQueryItem, codepath As String, ByRef rowIndex As Integer, isNormalFilter As Boolean) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryFilterItemAdd", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.FilterItemAdd(query, codepath, rowIndex, isNormalFilter)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' index is forwarded unchanged, so any range handling is the worker's.
    ''' </summary>
    <WebMethod(Description:="Delete a filter item from the query", EnableSession:=True)> _
        Public Function QueryFilterItemDelete(sessionID As String, ByRef query As csDtoQueryItem, index As Int32) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryFilterItemDelete", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.FilterItemDelete(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Removes one output item by index through the worker. The query returns by reference.
    ''' </summary>
    <WebMethod(Description:="Delete an output item from the query", EnableSession:=True)> _
        Public Function QueryOutputItemDelete(sessionID As String, ByRef query As csDtoQueryItem, index As Int32) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemDelete", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemDelete(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Array form of QueryOutputItemDelete, calling the same worker method name with several
    ''' indexes.
    ''' </summary>
    <WebMethod(Description:="Delete an output item from the query", EnableSession:=True)> _
    Public Function QueryOutputItemsDelete(sessionID As String, ByRef query As csDtoQueryItem, index As Int32()) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemsDelete", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemDelete(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Starts sorting on the output item at index. The edited query comes back by reference.
    ''' </summary>
    <WebMethod(Description:="Start a sort on output item index", EnableSession:=True)> _
        Public Function QueryOutputItemSortNew(sessionID As String, ByRef query As csDtoQueryItem, index As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortNew", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortNew(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Changes the sort mode of the output item at index.
    ''' </summary>
    <WebMethod(Description:="Change sort mode on output item index", EnableSession:=True)> _
       Public Function QueryOutputItemSortModeChange(sessionID As String, ByRef query As csDtoQueryItem, index As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortModeChange", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortModeChange(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Calls OutputItemSortMoveNext without a count, relying on the worker's single-step form.
    ''' </summary>
    <WebMethod(Description:="Increase sort order on output item index by 1", EnableSession:=True)> _
      Public Function QueryOutputItemSortMoveNext(sessionID As String, ByRef query As csDtoQueryItem, index As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortMoveNext", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortMoveNext(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Same worker method as QueryOutputItemSortMoveNext, with count passed as an extra argument.
    ''' </summary>
    <WebMethod(Description:="Increase sort order on output item index by count", EnableSession:=True)> _
     Public Function QueryOutputItemSortMoveNextMultiple(sessionID As String, ByRef query As csDtoQueryItem, index As Integer, count As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortMoveNextMultiple", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortMoveNext(query, index, count)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Calls OutputItemSortMovePrevious without a count, relying on the worker's single-step form.
    ''' </summary>
    <WebMethod(Description:="Decrease sort order on output item index by 1", EnableSession:=True)> _
       Public Function QueryOutputItemSortMovePrevious(sessionID As String, ByRef query As csDtoQueryItem, index As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortMovePrevious", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortMovePrevious(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Same worker method as QueryOutputItemSortMovePrevious, with count passed as an extra
    ''' argument.
    ''' </summary>
    <WebMethod(Description:="Decrease sort order on output item index by count", EnableSession:=True)> _
     Public Function QueryOutputItemSortMovePreviousMultiple(sessionID As String, ByRef query As csDtoQueryItem, index As Integer, count As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortMovePreviousMultiple", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortMovePrevious(query, index, count)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Stops sorting on the output item at index. The query returns by reference.
    ''' </summary>
    <WebMethod(Description:="Stop sorting on output item index", EnableSession:=True)> _
     Public Function QueryOutputItemSortCancel(sessionID As String, ByRef query As csDtoQueryItem, index As Integer) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryOutputItemSortCancel", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.OutputItemSortCancel(query, index)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function
    '=====================================================================================
    <WebMethod(Description:="Updates the sql by replacing the values with the values of the references (where appropriate).  " & _
                       "This allows external applications to update the values of references before execution.  If sql contains a reference that is not in referenceName, the original value is preserved. " & _
                       " referenceName and referenceValue must be the same length, contain non-empty values, and be ordered so that items at the same index are related.", EnableSession:=True)> _
        Public Function QueryUpdateSqlWithReferenceValues(sessionID As String, ByRef sql As String, ByVal referenceName() As String, ByVal referenceValue() As String) As Agora.Engine.csDtoQueryFeedBackList
        ' sql is ByRef and comes back with the substituted values. The two arrays are forwarded
        ' unchanged, so their pairing by index is left to the worker.
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryUpdateSqlWithReferenceValues", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.UpdateSqlWithReferenceValues(sql, referenceName, referenceValue)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' sql is ByRef and is replaced with the reference-name form the worker produces.
    ''' </summary>
    <WebMethod(Description:="Updates the sql by replacing the values with the names of the references (where appropriate). The resulting sql may not be valid, and should only be used internally.", EnableSession:=True)> _
    Public Function QueryUpdateSqlWithReferenceNames(sessionID As String, ByRef sql As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryUpdateSqlWithReferenceNames", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.UpdateSqlWithReferenceNames(sql)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Both sql and referenceName are ByRef. The names the worker finds come back in referenceName.
    ''' </summary>
    <WebMethod(Description:="Get an array of all reference names used in the sql.", EnableSession:=True)> _
    Public Function QueryGetReferenceNames(sessionID As String, ByRef sql As String, ByRef referenceName() As String) As Agora.Engine.csDtoQueryFeedBackList
        Dim pResult As Agora.Engine.csDtoQueryFeedBackList = Nothing
        Dim sessionIndex As Int32
        Dim workerIndex As Object = _SessionAllocate(sessionID, "QueryGetReferenceNames", sessionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(workerIndex)).oAgora.DTO.Query.GetReferenceNames(sql, referenceName)
            SharedState.Manager.SessionStatsUpdate(sessionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(sessionIndex)
        End Try
        Return pResult
    End Function

    '=====================================================================================
#End Region
#Region "Server Registration (Properties)"
    ''' <summary>
    ''' pItem is ByRef. False comes from the worker or from a swallowed exception.
    ''' </summary>
    <WebMethod(Description:="Update record data in the central general purpose property database  " & _
                            " Max Lengths Group+Code=40,Text1=100,Text2=40,Text3=40,Text4=40", EnableSession:=True)> _
    Public Function ServerRegisterRecordSet(ByVal SessionID As String, ByRef pItem As Agora.Engine.csDtoStoreServerItem) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ServerRegisterRecordSet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Store.Server.RecordSet(pItem)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 1)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Looks up one record by Group and Code. An exception returns Nothing.
    ''' </summary>
    <WebMethod(Description:="Get record data in the central general purpose property database ", EnableSession:=True)> _
        Public Function ServerRegisterRecordGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As Agora.Engine.csDtoStoreServerItem
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoStoreServerItem = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ServerRegisterRecordGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Store.Server.RecordGet(Group, Code)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Group and Code are forwarded to Find. The allocation name is "ServerRegisterRecordGet".
    ''' </summary>
    <WebMethod(Description:="Get a list of records in the central general purpose property database (use a '*' as a wild card to get lists of records)", EnableSession:=True)> _
        Public Function ServerRegisterListGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As Agora.Engine.csDtoStoreServerList
        Dim SesssionIndex As Int32
        Dim pResult As Agora.Engine.csDtoStoreServerList = Nothing
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ServerRegisterRecordGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Store.Server.Find(Group, Code)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' DefaultValue is forwarded to the worker. An exception returns the initial empty string
    ''' rather than DefaultValue.
    ''' </summary>
    <WebMethod(Description:="Get value in the central general purpose property database ", EnableSession:=True)> _
        Public Function ServerRegisterValueGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String) As String
        Dim SesssionIndex As Int32
        Dim pResult As String = ""
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ServerRegisterValueGet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Store.Server.ValueGet(Group, Code, DefaultValue)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' Writes one value by Group and Code. An exception gives False.
    ''' </summary>
    <WebMethod(Description:="Set value in the central general purpose property database  Max Lengths Group+Code=40,Value=100", EnableSession:=True)> _
        Public Function ServerRegisterValueSet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ServerRegisterValueSet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Store.Server.ValueSet(Group, Code, Value)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function
    ''' <summary>
    ''' The allocation name is "ServerRegisterValueSet", so allocation errors from this call name
    ''' that method.
    ''' </summary>
    <WebMethod(Description:="Delete a record in the central general purpose property database", EnableSession:=True)> _
            Public Function ServerRegisterDelete(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As Boolean
        Dim SesssionIndex As Int32
        Dim pResult As Boolean
        Dim WorkerIndex As Object
        WorkerIndex = _SessionAllocate(SessionID, "ServerRegisterValueSet", SesssionIndex, "")
        Try
            pResult = SharedState.Manager.Worker.Item(CInt(WorkerIndex)).oAgora.DTO.Store.Server.Delete(Group, Code)
            SharedState.Manager.SessionStatsUpdate(SesssionIndex, 1, 6)
        Catch
        Finally
            _SessionRelease(SesssionIndex)
        End Try
        Return pResult
    End Function

#End Region

End Class

' Manages the gateway's session with the Alrivik engine, which runs either as an in-process local
' client or through web service stubs (3Tier). ClientStart and _SessionStart pick the mode from
' the URL: Nothing, blank or LOCALCLIENT mean local, and anything else means web service.
' _SessionStart opens the session, keeps its ID in _SessionID and rebuilds the Fenteno and Store
' objects held on the shared csAgora. SessionIsValid and the Get methods then send each call to
' the local engine or the web service according to _WebServiceMode, and SessionShutdown clears the
' session. Initialize must run before any method, because each one reads _Agora.
#Region "Imports"
Imports Agora.Engine
Imports Agora.WS.Stubs.Alrivik
#End Region

Public Class csSystem

#Region "System Constants"

    ''' <summary>
    ''' Shared root object. The mode, the session objects and the Store and Fenteno objects made
    ''' here are set on it, so other classes reach them through _Agora.
    ''' </summary>
    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

#End Region

#Region "System Variables"

    ''' <summary>
    ''' Copied to the local engine by the SilentRunning setter and at local session start; the web
    ''' service path never reads it.
    ''' </summary>
    Private _SilentRunning As Boolean = False
    ''' <summary>
    ''' Set by ClientStart and _SessionStart and never reset by SessionShutdown, so it keeps the
    ''' last mode chosen.
    ''' </summary>
    Private _WebServiceMode As Boolean = False
    Private _ClientReference As String = ""
    ''' <summary>
    ''' Empty or whitespace means no session; SessionActive and _SessionStart test it that way,
    ''' while SessionShutdown tests for an exactly empty string.
    ''' </summary>
    Private _SessionID As String = ""
    ''' <summary>
    ''' SessionShutdown passes this back to the local engine's Shutdown, so it must still hold the
    ''' value set at start.
    ''' </summary>
    Friend _ApplicationID As csEngineConstants.LS_APPLICATION

#End Region

#Region "System Properties"

    ''' <summary>
    ''' When set to TRUE, Fenteno will not display any error messages or process informational messages.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SilentRunning() As Boolean
        Get
            Return Me._SilentRunning
        End Get
        Set(ByVal value As Boolean)
            ' Pushes the value to the engine only while a local session is running. Otherwise it
            ' is only stored here, and _SessionStart applies it to the engine just before Start.
            If Me.SessionActive() = True Then
                If _WebServiceMode = False Then
                    If _Agora.LocalClient Is Nothing = False Then
                        _Agora.LocalClient.Engine.System.SilentRunning = value
                    End If
                End If
            End If
            Me._SilentRunning = value
        End Set
    End Property

    ''' <summary>
    ''' Returns status of running in 2Tier versus 3Tier
    ''' </summary>
    ''' <value>
    ''' True  = Running 3Tier
    ''' False = Running 2Tier
    ''' </value>
    ''' <remarks></remarks>
    Public ReadOnly Property WebServiceMode() As Boolean
        Get
            Return Me._WebServiceMode
        End Get
    End Property

    Public ReadOnly Property ClientReference() As String
        Get
            Return _ClientReference
        End Get
    End Property

    Public ReadOnly Property SessionID() As String
        Get
            Return Me._SessionID
        End Get
    End Property

    Public ReadOnly Property SessionActive() As Boolean
        Get
            ' Trim makes a whitespace-only ID count as no session.
            If Trim(Me._SessionID) = "" Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property ApplicationID() As csEngineConstants.LS_APPLICATION
        Get
            Return Me._ApplicationID
        End Get
    End Property

#End Region

#Region "System Methods"

    ''' <summary>
    ''' Prepares a local engine without opening a session. It returns False with ErrorMessage
    ''' untouched if a LocalClient already exists. Otherwise it creates one, fills in a missing
    ''' Store.Client or Store.Config and reads the client register. LOCALHOST is not in the local
    ''' list here, so it sets web service mode while still creating the local engine.
    ''' </summary>
    Public Function ClientStart(ByRef ErrorMessage As String, Optional ByVal WebServiceURL As String = "") As Boolean
        Try

            'Alrivik local or 3Tier?
            '***************************
            If WebServiceURL Is Nothing _
                Or Trim(WebServiceURL) = "" _
                Or Trim(UCase(WebServiceURL)) = "LOCALCLIENT" Then
                _WebServiceMode = False
            Else
                _WebServiceMode = True
            End If

            If _Agora.LocalClient Is Nothing = False Then
                Return False
            End If

            _Agora.LocalClient = New Agora.Engine.csAgora   'Call local dll which will automatically instantiate
            'the singleton LocalClient object because it is declared
            'as Shared.
            With _Agora
                ' Only missing Store objects are created, and _SessionStart keeps these same
                ' instances later.
                If .Store.Client Is Nothing Then
                    .Store.Client = New csStoreClient
                    .Store.Client.Initialize(_Agora)
                End If
                If .Store.Config Is Nothing Then
                    .Store.Config = New csStoreConfig
                    .Store.Config.Initialize(_Agora)
                End If
            End With
            _Agora.LocalClient.Engine.System.ReadClientRegister()

            Return True

        Catch ex As Exception
            ' ErrorMessage gets the class full name and method name, then the exception text on a
            ' new line.
            ErrorMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & vbLf & ex.Message
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try

    End Function
#Region "SessionIsValid"

    ''' <summary>
    ''' An empty string makes the overload below fall back to the current SessionID.
    ''' </summary>
    Public Function SessionIsValid() As Boolean
        Return Me.SessionIsValid("")
    End Function

    ''' <summary>
    ''' Web Service Only. Returns True if SessoonID is active & valid.
    ''' </summary>
    ''' <param name="sessionID"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This Web Service call exists to allow a client to detect if the server has been restarted.
    ''' </remarks>
    Public Function SessionIsValid(ByVal sessionID As String) As Boolean
        Try

            ' With no active session the result is False in both modes, and the web service is not
            ' called.
            If _Agora.System.SessionActive = False Then
                Return False
            End If

            If _Agora.System.WebServiceMode = True Then
                ' A Nothing argument throws on Length and the Catch turns that into False, so the
                ' current session is not checked.
                If sessionID.Length = 0 Then
                    sessionID = _Agora.System.SessionID
                End If
                Return _Agora.WebService.SessionIsValid(sessionID)
            End If

            ' In local mode an active gateway session is enough, and the argument is ignored.
            Return True

        Catch
            Return False
        End Try
    End Function

#End Region

#Region "SessionStart"

    Public Function SessionStart(ByVal ApplicationID As csEngineConstants.LS_APPLICATION, ByRef ErrorMessage As String) As Boolean
        Return Me._SessionStart(ApplicationID, ErrorMessage)
    End Function

    Public Function SessionStart(ByVal ApplicationID As csEngineConstants.LS_APPLICATION, ByRef ErrorMessage As String, ByVal WebServiceURL As String) As Boolean
        Return Me._SessionStart(ApplicationID, ErrorMessage, WebServiceURL)
    End Function

    Public Function SessionStart(ByVal ApplicationID As csEngineConstants.LS_APPLICATION, ByRef ErrorMessage As String, ByVal WebServiceURL As String, ByVal ClientReference As String) As Boolean
        Return Me._SessionStart(ApplicationID, ErrorMessage, WebServiceURL, ClientReference)
    End Function

    ''' <summary>
    ''' All three SessionStart overloads end up here. The mode, ApplicationID and client reference
    ''' are recorded before anything can fail, so they keep their new values even when False is
    ''' returned.
    ''' </summary>
    Private Function _SessionStart(ByVal ApplicationID As csEngineConstants.LS_APPLICATION, ByRef ErrorMessage As String, Optional ByVal WebServiceURL As String = "", Optional ByVal ClientReference As String = "") As Boolean
        Dim strWebServiceAdminURL As String
        Dim strWebServiceURL As String
        Dim ret As LS_SESSION_START
        Dim lngRet As csEngineConstants.LS_START

        ErrorMessage = ""
        Try
            ' A second start is refused while a session is active, so SessionShutdown must clear
            ' _SessionID first.
            If Trim(Me._SessionID) <> "" Then
                ErrorMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & vbLf & "has already been executed and is still active. SessionID=" & Me._SessionID
                Return False
            End If

            'Alrivik local or 3Tier?
            '***************************
            If WebServiceURL Is Nothing _
                Or Trim(WebServiceURL) = "" _
                Or Trim(UCase(WebServiceURL)) = "LOCALCLIENT" _
                Or Trim(UCase(WebServiceURL)) = "LOCALHOST" Then
                _WebServiceMode = False
            Else
                _WebServiceMode = True
            End If
            _ApplicationID = ApplicationID
            ' When no reference is given, one is built as product/computer/user, for example
            ' App/PC01/user1.
            If Trim(ClientReference) = "" Then
                'synthesize a reference from assembly product, machine name, network logon name
                Me._ClientReference = System.Windows.Forms.Application.ProductName & "/" & _
                    System.Windows.Forms.SystemInformation.ComputerName & "/" & _
                    System.Windows.Forms.SystemInformation.UserName
            Else
                Me._ClientReference = ClientReference
            End If


            If _WebServiceMode = True Then
                _Agora.WebService = New Agora.WS.Stubs.Alrivik.Alrivik
                _Agora.WebServiceAdmin = New Agora.WS.Stubs.Admin.Admin
                ' For .NET web service client proxies, -1 means an infinite timeout, so calls wait
                ' for the server however long it takes.
                _Agora.WebService.Timeout = -1
                _Agora.WebServiceAdmin.Timeout = -1

                'Normalise URL
                strWebServiceURL = Trim(WebServiceURL)
                Select Case True

                    Case UCase(strWebServiceURL) Like "*/ALRIVIK.ASMX"

                    Case UCase(strWebServiceURL) Like "*/"
                        strWebServiceURL = strWebServiceURL & "ALRIVIK.ASMX"

                    Case Else
                        strWebServiceURL = strWebServiceURL & "/ALRIVIK.ASMX"

                End Select
                _Agora.WebService.Url = Trim(strWebServiceURL)

                strWebServiceAdminURL = Replace(UCase(strWebServiceURL), "/ALRIVIK.ASMX", "/ADMIN.ASMX")
                _Agora.WebServiceAdmin.Url = strWebServiceAdminURL

                'check we can connect to webservice and
                'store session id
                ret = _Agora.WebService.SessionStart(_SessionID, _ClientReference, LS_SESSION_CONTROL.ASSIGN_ID, _SessionID, ErrorMessage)
                ' The stub call fills _SessionID and may set ErrorMessage. Any result other than
                ' OK drops WebService and returns False, while WebServiceAdmin and web service
                ' mode stay set.
                Select Case ret
                    Case LS_SESSION_START.OK 'this is ok
                    Case Else
                        _Agora.WebService = Nothing
                        Return False
                End Select

            Else
                ' An existing LocalClient, such as one made by ClientStart, is reused.
                If _Agora.LocalClient Is Nothing Then
                    _Agora.LocalClient = New Agora.Engine.csAgora   'Call local dll which will automatically instantiate
                End If
                'the singleton LocalClient object because it is declared
                'as Shared.

                'Use silent run mode
                _Agora.LocalClient.Engine.System.SilentRunning = Me._SilentRunning

                ' Only IS_OK opens a session. A new GUID becomes the session ID on both the
                ' gateway and the engine, and SessionShutdown later compares the two.
                lngRet = _Agora.LocalClient.Engine.System.Start("ENGINE_START_PASSWORD", ApplicationID, False)
                Select Case lngRet
                    Case csEngineConstants.LS_START.IS_OK
                        Me._SessionID = Guid.NewGuid().ToString()
                        _Agora.LocalClient.Engine.System.SessionId = Me._SessionID

                    Case Else
                        ' The engine's own error text is used, with a fixed fallback when it is
                        ' blank. Dropping LocalClient means the next start builds a fresh engine.
                        ErrorMessage = _Agora.LocalClient.Engine.System.SilentRunningErrorMessage
                        If Trim(ErrorMessage) = "" Then
                            ErrorMessage = "Internal Error"
                        End If
                        _Agora.LocalClient = Nothing
                        Return False
                End Select

            End If

            'Initialise object structure
            '****************************
            With _Agora
                'Alrivik
                .Fenteno.System = New csAlriVikystem
                ' The Fenteno objects are rebuilt on every successful start in both modes.
                ' Store.Client and Store.Config are kept if ClientStart made them, while
                ' Store.Server and its Blob are always replaced.
                .Fenteno.System.Initialize(_Agora)
                .Fenteno.Product = New csFentenoProduct
                .Fenteno.Product.Initialize(_Agora)
                .Fenteno.Table = New csFentenoTable
                .Fenteno.Table.Initialize(_Agora)
                .Fenteno.Query = New csFentenoQuery
                .Fenteno.Query.Initialize(_Agora)
                .Fenteno.Tree = New csFentenoTree
                .Fenteno.Tree.Initialize(_Agora)
                .Fenteno.Category = New csFentenoCategory
                .Fenteno.Category.Initialize(_Agora)

                'Store
                If .Store.Client Is Nothing Then
                    .Store.Client = New csStoreClient
                    .Store.Client.Initialize(_Agora)
                End If
                If .Store.Config Is Nothing Then
                    .Store.Config = New csStoreConfig
                    .Store.Config.Initialize(_Agora)
                End If
                .Store.Server = New csStoreServer
                .Store.Server.Initialize(_Agora)
                .Store.Server.Blob = New csStoreServerBlob
                .Store.Server.Blob.Initialize(_Agora)

            End With

            Return True

        Catch ex As Exception
            ErrorMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & vbLf & ex.Message
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "SessionShutdown"
    ''' <summary>
    ''' Order matters here: logoff and Fenteno shutdown run while the session ID is still set,
    ''' and only then is the session ended. Each step may write ErrorMessage and later steps can
    ''' overwrite it. The result is False whenever ErrorMessage ends up non-empty, even though
    ''' the session has been cleared.
    ''' </summary>
    Public Function SessionShutdown(ByRef ErrorMessage As String) As Boolean
        Dim varRet As Object

        Try
            ErrorMessage = ""
            ' Only an exactly empty ID counts as inactive here, so a whitespace-only ID still goes
            ' through the shutdown steps.
            If _SessionID = "" Then
                ErrorMessage = Me.GetType.FullName & "." & _
                               System.Reflection.MethodBase.GetCurrentMethod.Name & vbLf & _
                               "Can't shutdown Session as it is already inactive."
                Return False
            Else
                If _Agora.Users.LogonDone Then
                    If _WebServiceMode Then
                        'If WS Then now handled using Web Service Gateway call.
                    Else
                        'If Local object then Ensure Local Client session id has not been changed by other code
                        If _Agora.LocalClient.Engine.System.SessionId <> _Agora.System.SessionID Then
                            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Gateway and Engine session ids do not match!")
                            _Agora.LocalClient.Engine.System.SessionId = _Agora.System.SessionID
                        End If
                    End If
                    If _Agora.Users.LogonDone Then
                        _Agora.Users.Logoff(_Agora.Users._LogonUserHash, "", ErrorMessage) 'Gateway session level only
                    End If

                End If
                If _Agora.Fenteno.System.StartDone Then
                    _Agora.Fenteno.System.Shutdown(ErrorMessage)
                End If
                If _WebServiceMode Then
                    varRet = _Agora.WebService.SessionTerminate(_SessionID)
                    _SessionID = ""
                    ' _SessionID is already cleared at this point, so a failed terminate still
                    ' leaves the gateway without a session. ErrorMessage becomes the enum name of
                    ' the result.
                    If varRet <> LS_SESSION_TERMINATE.OK Then
                        'something is wrong
                        ErrorMessage = varRet.ToString
                        Return False
                    End If
                Else
                    ' The ID is cleared before the engine's Shutdown, which receives the
                    ' ApplicationID saved at start.
                    _SessionID = ""
                    _Agora.LocalClient.Engine.System.Shutdown(_ApplicationID)
                End If
            End If

            _SessionID = ""

            If ErrorMessage = "" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & vbLf & ex.Message
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try


    End Function
#End Region

#Region "RestartService"
    ''' <summary>
    ''' Shutdown errors are discarded, so Reset runs even when shutdown fails. Reset is sent only in
    ''' web service mode, which SessionShutdown leaves unchanged; in local mode only the shutdown
    ''' happens.
    ''' </summary>
    Public Sub RestartService(ByVal Password As String)
        Dim varErrorMessage As String = ""
        Try
            Me.SessionShutdown(varErrorMessage)

            If _Agora.System.WebServiceMode Then
                _Agora.WebService.Reset(Password)
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' In web service mode the result is a stub type, so CloneObject copies it into a new engine
    ''' DTO. Both modes therefore return the engine type, or Nothing after an error.
    ''' </summary>
    Public Function AssemblyDetailsGet() As Agora.Engine.csDtoSystemAssembly
        Dim varRet As Object
        Dim varDtoSystemAssembly As Agora.Engine.csDtoSystemAssembly
        Try
            If _WebServiceMode Then
                varRet = _Agora.WebService.SystemAssemblyDetailsGet(_SessionID)
                varDtoSystemAssembly = New Agora.Engine.csDtoSystemAssembly
                _Agora.Library.CloneObject(varRet, varDtoSystemAssembly)
                Return varDtoSystemAssembly
            Else
                Return _Agora.LocalClient.DTO.System.AssemblyDetailsGet
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the web service build string or the local engine version. After an exception it
    ''' falls through to Nothing.
    ''' </summary>
    Public Function AssemblyVersion() As String
        Try
            If _WebServiceMode Then
                Return _Agora.WebService.VersionBuild
            Else
                Return _Agora.LocalClient.Engine.System.EngineVersion
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same pattern as AssemblyDetailsGet. In web service mode the stub result is
    ''' cloned into the engine DTO; otherwise the local engine DTO is returned directly. Any error
    ''' gives Nothing.
    ''' </summary>
    Public Function SerialisationDetailsGet() As Agora.Engine.csDtoSystemSerialisation
        Dim varRet As Object
        Dim varDtoSystemSerialisation As Agora.Engine.csDtoSystemSerialisation
        Try
            If _WebServiceMode Then
                '.net assembly to serialise types 'server' side
                varRet = _Agora.WebService.SystemSerialisationDetailsGet(_SessionID)
                varDtoSystemSerialisation = New Agora.Engine.csDtoSystemSerialisation
                _Agora.Library.CloneObject(varRet, varDtoSystemSerialisation)
                Return varDtoSystemSerialisation
            Else
                'use local engine assembly version to serialise types
                Return _Agora.LocalClient.DTO.System.SerialisationDetailsGet
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same clone-or-direct pattern for the e-mail settings DTO, returning Nothing on
    ''' error.
    ''' </summary>
    Public Function EmailSettingsGet() As Agora.Engine.csDtoSystemEmail
        Dim varRet As Object
        Dim varDtoSystemEmail As Agora.Engine.csDtoSystemEmail
        Try
            If _WebServiceMode Then
                varRet = _Agora.WebService.SystemEmailSettingsGet(_SessionID)
                varDtoSystemEmail = New Agora.Engine.csDtoSystemEmail
                _Agora.Library.CloneObject(varRet, varDtoSystemEmail)
                Return varDtoSystemEmail
            Else
                Return _Agora.LocalClient.DTO.System.EmailSettingsGet
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a container holding one cookie named Agora.WS for host localhost, marked Discard and
    ''' set to expire five hours from now, and attaches it to the web service proxy. The cast
    ''' requires WebService to be an HttpWebClientProtocol; if the cast fails, the error goes to
    ''' ShowError.
    ''' </summary>
    Private Sub _CreateCookieContainer()
        Try
            Dim varCookie As System.Net.Cookie
            Dim varCookieContainer As New System.Net.CookieContainer

            varCookie = New System.Net.Cookie
            varCookie.Domain = New System.Uri("http://localhost/Agora.WS/Alrivik.asmx").Host
            varCookie.Name = "Agora.WS"
            varCookie.Expires = DateAdd(DateInterval.Hour, 5, Now)
            varCookie.Discard = True

            varCookieContainer.Add(varCookie)

            CType(_Agora.WebService, System.Web.Services.Protocols.HttpWebClientProtocol).CookieContainer = varCookieContainer

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub
#End Region
End Class

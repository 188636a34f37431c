' Wraps one engine instance as a worker that serves queries. SystemStart starts the engine in
' web-service mode, logs on as the super user and then starts the Alchemy query layer. On each
' failure it records IS_BROKEN in Status and an error code in StartStatus, and returns early. The
' remaining members read settings, the query mode and connection flags from the engine or query
' layer, so they presume a completed start. SystemShutdown stops the query layer before the
' engine.
Imports Agora.Engine
Imports Agora.Engine.csEngineConstants
Imports Agora.Engine.csEngineBaseGlobals

Public Class csWorkerItem
    ''' <summary>
    ''' SystemStart sets only IS_OK or IS_BROKEN in Status.
    ''' </summary>
    Public Enum LS_WORKDER_STATUS
        IS_OK = 1
        IS_CLOSED = 2
        IS_BROKEN = 3
    End Enum
    Public Status As LS_WORKDER_STATUS = LS_WORKDER_STATUS.IS_OK
    ''' <summary>
    ''' Starts as -1, the same unallocated marker that session items use.
    ''' </summary>
    Public Index As Integer = csSessionItem.LS_SESSION_WORKER_UNALLOCATED
    Public StartStatus As LS_START
    Public UserCode As String = ""                          'Logged on user code
    ''' <summary>
    ''' Each worker owns its own engine instance, created together with the item.
    ''' </summary>
    Public oAgora As New Agora.Engine.csAgora

    ''' <summary>
    ''' Sets the translation and returns the value read back, so the caller sees what the engine
    ''' kept.
    ''' </summary>
    Public Function TestTransSet(ByVal c As Short) As Integer
        oAgora.Engine.Language.Translation = c
        Return oAgora.Engine.Language.Translation
    End Function
    Public Function TestTransGet() As Integer
        Return oAgora.Engine.Language.Translation
    End Function

    Public Function SystemStart(ByVal DevKey As String, ByVal AppID As LS_APPLICATION, ByVal ThreatIndex As Integer, ByRef ErrorMessage As String) As LS_START
        Dim ThisMethod As String = "Fenteno Query Services Initialize Worker Thread"
        ' Silent running is switched on outside the Try. After Start, the error text is taken from
        ' SilentRunningErrorMessage.
        oAgora.Engine.System.SilentRunning = True
        Try
            ErrorMessage = ""
            Me.UserCode = ""

            Dim dtStart As Date = Now
            oAgora.Engine.System.WebServiceMode = True
            Me.StartStatus = oAgora.Engine.System.Start("YOUR_ENGINE_START_KEY", AppID, False)
            ErrorMessage = oAgora.Engine.System.SilentRunningErrorMessage
            ' Only IS_OK goes on. Any other start result is returned at once, with the worker
            ' broken and ErrorMessage holding the engine's text.
            Select Case Me.StartStatus
                Case LS_START.IS_OK
                    Me.Status = LS_WORKDER_STATUS.IS_OK
                    ' The thread index is handed to the engine only after a successful start.
                    oAgora.Engine.System.SessionThreadIndex = ThreatIndex
                Case Else
                    Me.Status = LS_WORKDER_STATUS.IS_BROKEN
                    Return Me.StartStatus
            End Select

            ' Looks up the super user, then logs on with empty credentials in ADMIN_OR_NORMAL
            ' mode. Any result other than OK leaves the worker broken with IS_OTHER_ERROR.
            oAgora.Engine.User.Find(oAgora.Engine.User.SuperUser, False)
            If oAgora.DTO.User.Logon("", "", csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_OR_NORMAL, 1, "", "StartUpMode") <> csDtoUser.LS_USER_VALIDATE.OK Then
                ErrorMessage = "Failed to logon as system user when starting new worker thread"
                oAgora.Engine.Debug.Log(ThisMethod, ErrorMessage, LS_LOG_CATEGORY.IS_ERROR)
                Me.Status = LS_WORKDER_STATUS.IS_BROKEN
                Me.StartStatus = LS_START.IS_OTHER_ERROR
                Return Me.StartStatus
            End If

            ' A True return from the query layer's Start counts as failure, and the engine started
            ' above is shut down before returning.
            If oAgora.Alchemy.System.Start Then
                Me.Status = LS_WORKDER_STATUS.IS_BROKEN
                Me.StartStatus = LS_START.IS_OTHER_ERROR
                oAgora.Engine.Debug.Log(ThisMethod, "failed", LS_LOG_CATEGORY.IS_ERROR)
                oAgora.Engine.System.Shutdown(AppID)
                Return Me.StartStatus
            End If

            ' Logs the elapsed start time with two decimals; for example, 1.234 seconds is logged
            ' as "1.23".
            oAgora.Engine.Debug.Log(ThisMethod, "Finished Time =" & Now.Subtract(dtStart).TotalSeconds.ToString("0.00") & " seconds", LS_LOG_CATEGORY.IS_STAT)
            Return Me.StartStatus

        Catch ex As Exception
            ' Whatever step raised the exception, it is reported as IS_OTHER_ERROR, with
            ' the exception text appended to ErrorMessage.
            oAgora.Engine.Debug.Log(ThisMethod, ex.Message, LS_LOG_CATEGORY.IS_ERROR)
            ErrorMessage = ErrorMessage & " " & ex.Message
            Me.Status = LS_WORKDER_STATUS.IS_BROKEN
            Me.StartStatus = LS_START.IS_OTHER_ERROR
            Return Me.StartStatus
        End Try
    End Function

    ''' <summary>
    ''' Shuts down the query layer and then the engine, and returns the engine's result. Any
    ''' exception yields True.
    ''' </summary>
    Public Function SystemShutdown() As Boolean
        Try
            oAgora.Alchemy.System.ShutDown()
            Return oAgora.Engine.System.Shutdown(LS_APPLICATION.IS_FENTENO_QUERY_SERVICES)
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Passes straight through to the engine's DTO layer, as do the two getters below.
    ''' </summary>
    Public Function SystemAssemblyDetailsGet() As csDtoSystemAssembly
        Return Me.oAgora.DTO.System.AssemblyDetailsGet()
    End Function

    Public Function SystemSerialisationDetailsGet() As csDtoSystemSerialisation
        Return Me.oAgora.DTO.System.SerialisationDetailsGet()
    End Function

    Public Function SystemEmailSettingsGet() As csDtoSystemEmail
        Return Me.oAgora.DTO.System.EmailSettingsGet()
    End Function

    Public ReadOnly Property QueryPagingActive() As Boolean
        Get
            Return Me.oAgora.Alchemy.System.QueryPagingActive
        End Get
    End Property

    ''' <summary>
    ''' True when either the engine or the query layer reports a connection failure. The setter
    ''' writes the same value to both, so they are set or cleared together.
    ''' </summary>
    Public Property ConnectionFailure() As Boolean
        Get
            If oAgora.Engine.System.ConnectionFailure Then
                Return True
            ElseIf oAgora.Alchemy.System.ConnectionFailure Then
                Return True
            Else
                Return oAgora.Alchemy.System.ConnectionFailure
            End If
        End Get
        Set(ByVal value As Boolean)
            Me.oAgora.Alchemy.System.ConnectionFailure = value
            oAgora.Engine.System.ConnectionFailure = value
        End Set
    End Property

    ''' <summary>
    ''' Maps query layer modes onto DTO modes; any other value gives IS_NONE.
    ''' </summary>
    Public Function QueryModeGet() As csDtoQuery.LS_QUERY_MODE
        ' Each recognised query-layer mode maps one-to-one onto the DTO mode of the same name.
        Select Case Me.oAgora.Alchemy.System.QueryMode
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DATA_LINK
                Return csDtoQuery.LS_QUERY_MODE.IS_DATA_LINK
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_LINK
                Return csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_LINK
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT
                Return csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT
                Return csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT
            Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_TASK
                Return csDtoQuery.LS_QUERY_MODE.IS_TASK
            Case Else
                Return csDtoQuery.LS_QUERY_MODE.IS_NONE
        End Select
    End Function

End Class

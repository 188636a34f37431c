' Routes diagnostic output through the shared csAgora instance to the local engine's debug
' facility, or to a plain message box when no local client exists. The Log overloads that take
' extra text build a multi-line message (base text, tagged extras, a "Time=" stamp) and funnel
' into the three-argument Log, which applies the gating rules. ShowError and ShowInfo show a
' window unless SilentRunning is set, in which case they log instead. Initialize must run before
' any other member, since every path dereferences _Agora.
Imports Agora.Engine
Imports System.Text

Public Class csDebug
    ''' <summary>
    ''' Set only by Initialize; every member dereferences it, so it must be set before first use.
    ''' </summary>
    Private _Agora As csAgora
    ''' <summary>
    ''' Local gate checked by every Log call; it is kept even when the engine flag cannot be pushed
    ''' through.
    ''' </summary>
    Private _Logging As Boolean = False

    Public Property Logging() As Boolean
        Get
            Return _Logging
        End Get
        Set(ByVal Value As Boolean)
            ' The engine flag is mirrored only for an active local session; in web-service mode or
            ' with no session only the local field changes.
            If _Agora.System.SessionActive = True AndAlso _Agora.System.WebServiceMode = False Then
                If _Agora.LocalClient Is Nothing = False Then
                    _Agora.LocalClient.Engine.Debug.Logging = Value
                End If
            End If

            _Logging = Value
        End Set
    End Property

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    Public Sub Log(ByVal Location As String, _
                   ByVal Description As String)

        ' With logging off, nothing reaches the engine, including the IS_ERROR and IS_INFO entries
        ' that ShowError and ShowInfo write under SilentRunning.
        If _Logging = False Then
            Return
        End If

        If _Agora.System.SessionActive = True Then

            ' Web-service mode has no local engine log, so the message is dropped.
            If _Agora.System.WebServiceMode = True Then
                Return
            End If

            If (Not _Agora.LocalClient Is Nothing) Then
                _Agora.LocalClient.Engine.Debug.Log(Location, Description)
            End If
        End If
    End Sub

    Public Sub Log(ByVal Location As String, _
                   ByVal Description As String, _
                   ByVal LogType As csEngineConstants.LS_DEBUG_TYPE)

        If _Logging = False Then
            Return
        End If

        If _Agora.System.SessionActive = True Then

            If _Agora.System.WebServiceMode = True Then
                Return
            End If

            If (Not _Agora.LocalClient Is Nothing) Then
                _Agora.LocalClient.Engine.Debug.Log(Location, Description, LogType)
            End If
        End If
    End Sub

    Public Function ShowError(ByVal Location As String, ByVal Description As String) As Boolean
        ' In silent mode the error becomes an IS_ERROR log entry and is lost unless Logging is on
        ' and a local session is active.
        If _Agora.System.SilentRunning = True Then
            Log(Location, Description, csEngineConstants.LS_DEBUG_TYPE.IS_ERROR)

        Else
            If _Agora.LocalClient Is Nothing = True Then
                System.Windows.Forms.MessageBox.Show(Description, Location, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Else
                _Agora.LocalClient.Engine.Debug.WarningWindow(Location, Description)
            End If
        End If

        ' The result is True on every path, whether the error was shown, logged or dropped.
        ShowError = True
    End Function

    Public Function ShowInfo(ByVal Location As String, ByVal Description As String) As Boolean
        If _Agora.System.SilentRunning = True Then
            Log(Location, Description, csEngineConstants.LS_DEBUG_TYPE.IS_INFO)

        Else
            If _Agora.LocalClient Is Nothing = True Then
                System.Windows.Forms.MessageBox.Show(Description, Location, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                ' The engine window's result is returned only here; every other path returns the
                ' function's default False.
                Return _Agora.LocalClient.Engine.Debug.Window(Location, Description)
            End If
        End If

    End Function


    Public Sub Warning(ByVal errorText As String, ByVal ParamArray otherText() As String)
        Dim pDebugText As New StringBuilder
        pDebugText.Append(errorText)

        ' With no extra text, the message is just errorText with no line break added.
        If otherText.Length() <> 0 Then
            pDebugText.AppendLine()
            pDebugText.Append(GatewayBase.TagText(otherText, "<", ">"))
        End If

        ' The location text comes from GatewayBase.GetDebugMessageLocation(1) rather than from the
        ' caller.
        ShowError(GatewayBase.GetDebugMessageLocation(1), pDebugText.ToString)

    End Sub

    Public Sub Log(ByVal errorText As String, ByVal ParamArray otherText() As String)
        Log(csEngineConstants.LS_DEBUG_TYPE.IS_INFO, errorText, otherText)
    End Sub

    Public Sub Log(ByVal style As csEngineConstants.LS_DEBUG_TYPE, ByVal errorText As String, ByVal ParamArray otherText() As String)
        Dim pDebugText As New StringBuilder
        pDebugText.Append(errorText)

        If otherText.Length() <> 0 Then
            pDebugText.AppendLine()
            pDebugText.Append(GatewayBase.TagText(otherText, "<", ">"))
        End If

        pDebugText.AppendLine()
        ' The stamp is 24-hour time with milliseconds after a colon, e.g. "14:05:09:123", wrapped
        ' by TagText in angle-bracket tags.
        pDebugText.Append("Time=" & GatewayBase.TagText(Now.ToString("HH:mm:ss:fff"), "<", ">"))

        Log(GatewayBase.GetDebugMessageLocation(1), pDebugText.ToString, style)
    End Sub

    Public Sub Log(ByVal errorText As String, ByVal strings As ArrayList)
        Log(csEngineConstants.LS_DEBUG_TYPE.IS_INFO, errorText, strings)
    End Sub

    Public Sub Log(ByVal style As csEngineConstants.LS_DEBUG_TYPE, ByVal errorText As String, ByVal strings As ArrayList)
        Dim pDebugText As New StringBuilder
        pDebugText.Append(errorText)

        ' Each list entry goes on its own line and is converted with CStr, so an element that
        ' cannot be converted to a string throws here.
        For i As Integer = 0 To strings.Count - 1
            pDebugText.AppendLine()
            pDebugText.Append(GatewayBase.TagText(CStr(strings(i)), "<", ">"))
        Next

        pDebugText.AppendLine()
        pDebugText.Append("Time=" & GatewayBase.TagText(Now.ToString("HH:mm:ss:fff"), "<", ">"))

        Log(GatewayBase.GetDebugMessageLocation(1), pDebugText.ToString, style)
    End Sub



End Class

' Exposes the engine's logging and debug-window services as a COM-visible object by forwarding
' every member to a shared csEngineBase. Logging settings live in that engine's ec state, so all
' holders of the same engine see one configuration. Initialize must be called before any other
' member, because each one dereferences EngineBase. The message and nesting calls reach the engine
' only while logging is on. The three window methods are forwarded regardless of that setting.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<ProgId("RenverexDebug_NET.RenverexDebug")> Public Class csDebug

    ''' <summary>
    ''' Engine whose ec settings and logging routines back every member; stays Nothing until
    ''' Initialize runs, so earlier calls raise NullReferenceException.
    ''' </summary>
    Private EngineBase As csEngineBase

    ''' <summary>
    ''' Creates a new instance of RenverexDebug._Net object.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Binds this wrapper to the engine it forwards to; reassigning rebinds all later calls.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub

    ' **************************************************************************
    ' Window Properties
    ' **************************************************************************



    Public Property AlwaysOnTop() As Boolean
        Get
            AlwaysOnTop = EngineBase.ec.LoggingAlwaysOnTop
        End Get
        Set(ByVal Value As Boolean)
            EngineBase.ec.LoggingAlwaysOnTop = Value
        End Set
    End Property


    Public Property Logging() As Boolean
        Get
            Logging = EngineBase.ec.Logging
        End Get
        Set(ByVal Value As Boolean)
            EngineBase.ec.Logging = Value
        End Set
    End Property
    Public Property LoggingFile() As String
        Get
            ' The getter writes the default back into ec, so reading the property also fixes the
            ' stored name, not just the returned value.
            If EngineBase.ec.LoggingFile = "" Then
                EngineBase.ec.LoggingFile = "LsEngine.log"
            End If
            LoggingFile = EngineBase.ec.LoggingFile
        End Get
        Set(ByVal Value As String)
            ' A nonzero file number means a log file is open; it is closed and zeroed before the
            ' name changes, with any close error ignored, so the old handle is never left pointing
            ' at the previous file.
            If EngineBase.ec.LoggingFileNo Then
                On Error Resume Next
                FileClose(EngineBase.ec.LoggingFileNo)
                EngineBase.ec.LoggingFileNo = 0
                On Error GoTo 0
            End If
            ' Blank or whitespace input falls back to the default, for example "   " trims to ""
            ' and becomes "LsEngine.log".
            EngineBase.ec.LoggingFile = Trim(Value)
            If EngineBase.ec.LoggingFile = "" Then
                EngineBase.ec.LoggingFile = "LsEngine.log"
            End If
            ' The new file is opened only when logging is on; otherwise the name is just stored
            ' for later use.
            If EngineBase.ec.Logging Then
                EngineBase.LogOpenFile()
            End If
        End Set
    End Property

    ReadOnly Property RequestToDisable() As Boolean
        Get
            RequestToDisable = EngineBase.PassWin.DebugDisabled
        End Get
    End Property

    Public Property ErrorCapture() As Boolean
        Get
            ErrorCapture = EngineBase.ec.LoggingErrorCapture
        End Get
        Set(ByVal Value As Boolean)
            EngineBase.ec.LoggingErrorCapture = Value
        End Set
    End Property

    Public Property ErrorCaptureBuffer() As String
        Get
            ErrorCaptureBuffer = EngineBase.ec.LoggingErrorCaptureBuffer
        End Get
        Set(ByVal Value As String)
            EngineBase.ec.LoggingErrorCaptureBuffer = Value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing while logging is off.
    ''' </summary>
    Public Sub Flush()
        If EngineBase.ec.Logging Then EngineBase.LogFlush()
    End Sub

    ''' <summary>
    ''' Both overloads drop the message silently when logging is off; this one carries no category.
    ''' </summary>
    Public Sub Log(ByRef FuncName As String, ByRef Description As String)
        If EngineBase.ec.Logging Then EngineBase.LogMessage(FuncName, Description)
    End Sub
    Public Sub Log(ByRef FuncName As String, ByRef Description As String, ByVal Category As csEngineBaseGlobals.LS_LOG_CATEGORY)
        If EngineBase.ec.Logging Then EngineBase.LogEvent(FuncName, Description, Category)
    End Sub
    ''' <summary>
    ''' Start and exit are each gated on the current Logging value, so switching logging between a
    ''' start and its exit forwards only one of the pair.
    ''' </summary>
    Public Sub LogStartLoop()
        If EngineBase.ec.Logging Then EngineBase.LogNest()
    End Sub
    Public Sub LogExitLoop()
        If EngineBase.ec.Logging Then EngineBase.LogExitNest()
    End Sub


    ''' <summary>
    ''' The window methods are not gated by Logging and always reach the engine.
    ''' </summary>
    Public Sub ErrorWindow(ByRef Message1 As String, ByRef Message2 As String)
        EngineBase.SystemError(Message1, Message2)
    End Sub
    Public Sub WarningWindow(ByRef Message1 As String, ByRef Message2 As String)
        EngineBase.SystemWarning(Message1, Message2)
    End Sub
    Public Function Window(ByRef Message1 As String, ByRef Message2 As String) As Boolean
        Window = EngineBase.WindowDebug(Message1, Message2)
    End Function


End Class

Option Explicit On

'=================================================================================================
Public Class TreeItemBase
    Inherits Agora.Console.ConsoleTreeItem

    '=================================================================================================
    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Guid As String, Style As TreeItemStyle)
        ' Text starts empty, and derived items set it themselves.
        MyBase.New("")
        _ConnectionIndex = ConnectionIndex
        _Guid = Guid
        _Style = Style
    End Sub

    '=================================================================================================
    Private _Guid As String
    Public ReadOnly Property Guid As String
        Get
            Return _Guid
        End Get
    End Property

    '=================================================================================================
    Private _Style As TreeItemStyle
    Public ReadOnly Property Style As TreeItemStyle
        Get
            Return _Style
        End Get
    End Property

    '=================================================================================================
    Private _ConnectionIndex As Integer
    Public ReadOnly Property ConnectionIndex As Integer
        Get
            Return _ConnectionIndex
        End Get
    End Property
    ''' <summary>
    ''' Read from SytarelMain.ConnectionData by index on every access, so the item follows whatever
    ''' entry holds that index at the time.
    ''' </summary>
    Public ReadOnly Property Connection As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    '=================================================================================================
    'Wird von Agora aufgerufen, wenn das Benutzrtool für einen Update so oft aufgerufen wurde, wie es UpdateInterval vorsieht. Kann genutzt werden um die Items zu aktualisieren
    Public Overrides Sub UpdateConsole()
        ' Periodic refresh hook. It passes on the connection's database and its Agora user guid.
        MyBase.RaiseAgoraUpdate(Connection.Database, Connection.Database.AgoraUserGuid)
    End Sub

    '=================================================================================================
    Public Overrides Function IsDropAllowed(ByVal DraggedNode As Agora.Console.TreeNodeExtender) As Boolean
        'Bestimmt ob ein Node praktisch auf ein WinTreeItem hindraggt werden darf.
        'gibt True zurück, wenn das gezogene Objekt auf das Item gezogen werden darf.

        Return False
    End Function
    ''' <summary>
    ''' Dragging is turned off here, and neither drop check ever accepts.
    ''' </summary>
    Public Overrides Function IsDropAllowedWithoutTarget() As Boolean
        'Bestimmt ob das WinTreeItem an eine Stelle, unter einem WinTreeItem hingedragt werden darf.
        'Eine Möglichkeit für dieses Feature ist, dass ein aufgerichter Container ein Item unter eine Kindliste ziehen darf

        Return False
    End Function
End Class

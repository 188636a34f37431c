''' <summary>
''' Keeps a connection index and an unqualified table name, resolving the connection from
''' SytarelMain.ConnectionData and prefixing the name with that connection's schema when one is set.
''' </summary>
Public Class DatabaseHandlerBase

    Private _ConnectionIndex As Integer
    Private _TableNameBase As String

    Public Sub New(ByVal ConnectionIndex As Integer, ByVal TableNameBase As String)
        _ConnectionIndex = ConnectionIndex
        _TableNameBase = TableNameBase
    End Sub

    Public ReadOnly Property ConnectionIndex() As Integer
        Get
            Return _ConnectionIndex
        End Get
    End Property

    Public ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Looks the connection up on every read instead of storing it at construction.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Public Shared ReadOnly Property TableName(ByVal Connection As TreeItemConnection, ByVal TableNameBase As String) As String
        Get
            ' With schema "dbo" and base "Items", the result is "dbo.Items". An empty schema name
            ' returns "Items" unchanged.
            If Connection.DatabaseSchemaName <> "" Then
                Return Connection.DatabaseSchemaName & "." & TableNameBase
            Else
                Return TableNameBase
            End If
        End Get
    End Property

    Public ReadOnly Property TableName() As String
        Get
            Return TableName(Connection, _TableNameBase)
        End Get
    End Property

    Public ReadOnly Property TableNameBase() As String
        Get
            Return _TableNameBase
        End Get
    End Property

End Class

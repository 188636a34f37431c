Namespace Global.Agora.Cache

    ''' <summary>
    ''' The provider of the engine's local settings cache (provider name "Agora.Cache.DataProvider"),
    ''' which the engine opens when the client settings database can't be: its Database is the
    ''' three cache files "Language.cache|Register.cache|Config.cache", SQLite database files
    ''' holding the tables of those names (src/Database/ClientSettings.sql). They open as one
    ''' connection through the runtime's SQLite provider (Mono.Data.Sqlite), the first file as
    ''' the main database and the others attached. A missing file fails the open.
    ''' </summary>
    Public NotInheritable Class DataProvider
        Inherits System.Data.Common.DbProviderFactory

        ''' <summary>
        ''' The shared instance the engine uses; each CreateConnection call on it returns a new,
        ''' unopened CacheConnection.
        ''' </summary>
        Public Shared ReadOnly Instance As New DataProvider

        Public Overrides Function CreateConnection() As System.Data.Common.DbConnection
            Return New CacheConnection()
        End Function

        ''' <summary>
        ''' A plain builder, so the "Database" key parses like any other key=value pair of the
        ''' connection string.
        ''' </summary>
        Public Overrides Function CreateConnectionStringBuilder() As System.Data.Common.DbConnectionStringBuilder
            Return New System.Data.Common.DbConnectionStringBuilder()
        End Function
    End Class

    Friend NotInheritable Class CacheConnection
        Inherits System.Data.Common.DbConnection

        Private Const SQLITE_PROVIDER As String = "Mono.Data.Sqlite"
        Private _ConnectionString As String = ""
        ''' <summary>
        ''' Stays empty until a connection string with a Database key is set, and Open refuses an
        ''' empty list.
        ''' </summary>
        Private _Files() As String = {}
        ''' <summary>
        ''' Nothing until Open runs, and Open replaces it on each call. BeginDbTransaction and
        ''' CreateDbCommand need Open to have run first.
        ''' </summary>
        Private _Inner As System.Data.Common.DbConnection

        Public Overrides Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal Value As String)
                Dim Builder As New System.Data.Common.DbConnectionStringBuilder
                _ConnectionString = Value
                Builder.ConnectionString = Value
                If Builder.ContainsKey("Database") Then
                    ' Backslashes become the platform separator before the split on "|". For
                    ' example, "c\Language.cache|c\Config.cache" gives two paths,
                    ' "c/Language.cache" and "c/Config.cache", on a system whose separator is "/".
                    ' Setting the string doesn't reopen anything; the new files take effect at the
                    ' next Open.
                    _Files = CStr(Builder("Database")).Replace("\"c, IO.Path.DirectorySeparatorChar).Split("|"c)
                Else
                    _Files = New String() {}
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                ' Rebuilt from the split paths, so it shows the converted separators rather than
                ' the text as given.
                Return String.Join("|", _Files)
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return "localhost"
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                If _Inner Is Nothing Then Return ""
                Return _Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                If _Inner Is Nothing Then Return ConnectionState.Closed
                Return _Inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            ' Every file is checked before the inner connection is created, so a missing one fails
            ' before anything opens.
            If _Files.Length = 0 Then Throw New InvalidOperationException("No cache files are given")
            For Each FileName As String In _Files
                If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("Cache file not found", FileName)
            Next
            ' The runtime's SQLite provider must be registered under this invariant name, or
            ' GetFactory throws.
            _Inner = System.Data.Common.DbProviderFactories.GetFactory(SQLITE_PROVIDER).CreateConnection()
            _Inner.ConnectionString = "Data Source=" & _Files(0)
            _Inner.Open()
            ' Each file after the first is attached under the names cache1, cache2 and so on;
            ' three files give main, cache1 and cache2. The path goes in as a parameter value, not
            ' as SQL text.
            For i As Integer = 1 To _Files.Length - 1
                Using Cmd As System.Data.Common.DbCommand = _Inner.CreateCommand()
                    Cmd.CommandText = "ATTACH DATABASE @File AS cache" & i
                    Dim Parm As System.Data.Common.DbParameter = Cmd.CreateParameter()
                    Parm.ParameterName = "@File"
                    Parm.Value = _Files(i)
                    Cmd.Parameters.Add(Parm)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        Public Overrides Sub Close()
            ' The inner connection is kept, so State then reports its Closed state.
            If _Inner IsNot Nothing Then _Inner.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException("The settings cache has one database")
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As System.Data.Common.DbTransaction
            Return _Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As System.Data.Common.DbCommand
            Return _Inner.CreateCommand()
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The inner connection is disposed only on an explicit Dispose, not from finalization.
            If disposing AndAlso _Inner IsNot Nothing Then _Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

''' <summary>
''' The connection library (dbLib): reads a connection string into connection details, builds
''' the string back from them and opens the connection through the ADO.NET provider that the
''' details name (DbProviderFactories). A connection that names no provider but an ODBC DSN
''' (a data source name, or a DSN-less "Driver=...;" string) goes through ODBC.
''' </summary>
Partial Friend Class csConnectionLibrary

    ''' <summary>
    ''' Opens the connection that the details describe and keeps it, with a command on it, in the
    ''' details. Returns False on success, like the other engine calls; a failure throws.
    ''' </summary>
    Public Function sql_IDbConnectionOpen(ByRef Details As csConnectionDetails) As Boolean
        Dim Factory As System.Data.Common.DbProviderFactory
        Dim Connection As System.Data.IDbConnection

        Factory = ProviderFactory(Details.Provider)
        Connection = Factory.CreateConnection()
        Connection.ConnectionString = Details.ConnectionString
        Connection.Open()
        Details.IdbConnection = Connection
        Details.IdbCommand = Connection.CreateCommand()
        If Details.TimeOut > 0 Then Details.IdbCommand.CommandTimeout = Details.TimeOut
        Return False
    End Function

    ''' <summary>
    ''' The provider of this name: a registered ADO.NET provider, else a provider class of this
    ''' program of that full name (such as the settings cache, Agora.Cache.DataProvider).
    ''' </summary>
    Private Shared Function ProviderFactory(ByVal Provider As String) As System.Data.Common.DbProviderFactory
        Dim ProviderType As Type = Type.GetType(Provider, False)
        If ProviderType IsNot Nothing AndAlso GetType(System.Data.Common.DbProviderFactory).IsAssignableFrom(ProviderType) Then
            Return CType(ProviderType.GetField("Instance").GetValue(Nothing), System.Data.Common.DbProviderFactory)
        End If
        Return System.Data.Common.DbProviderFactories.GetFactory(Provider)
    End Function

    ''' <summary>
    ''' Builds the connection string of the details: the raw string given to the details when
    ''' there is one; for ODBC (no provider but a DSN) "DSN=name" or the DSN-less string given as
    ''' the DSN, with the database, user and password; else one made of their data source,
    ''' database, user and password. Also sets
    ''' the quotes that the engine's SQL puts around names.
    ''' </summary>
    Public Function sql_IDbConnectionStringMaker(ByRef Details As csConnectionDetails, ByVal Engine As csEngineConstants.LS_CONNECTION) As String
        Dim Builder As New System.Data.Common.DbConnectionStringBuilder

        With Details
            If .ConnectionStringRaw <> "" Then
                .ConnectionString = .ConnectionStringRaw
            ElseIf (.Provider = "" Or .Provider = "System.Data.Odbc") And .OdbcDSN <> "" Then
                .Provider = "System.Data.Odbc"
                .ConnectionString = xif(InStr(.OdbcDSN, "=") <> 0, .OdbcDSN, "DSN=" & .OdbcDSN)
                If .Database <> "" And InStr(LCase(.ConnectionString), "database=") = 0 Then .ConnectionString &= ";Database=" & .Database
                If .UserID <> "" Then .ConnectionString &= ";UID=" & .UserID
                If .Password <> "" Then .ConnectionString &= ";PWD=" & .Password
            Else
                If .ProviderHints <> "" Then Builder("Provider") = .ProviderHints
                If .DataSource <> "" Then
                    Builder("Data Source") = .DataSource
                ElseIf .EngineType = csEngineConstants.LS_CONNECTION.IS_ACCESS And .Database <> "" Then
                    Builder("Data Source") = .Database
                End If
                If .Database <> "" And .EngineType <> csEngineConstants.LS_CONNECTION.IS_ACCESS Then Builder("Database") = .Database
                If .OdbcDSN <> "" Then Builder("DSN") = .OdbcDSN
                If .UserID <> "" Then Builder("User ID") = .UserID
                If .Password <> "" Then Builder("Password") = .Password
                .ConnectionString = Builder.ConnectionString
            End If
            Select Case .EngineType
                Case csEngineConstants.LS_CONNECTION.IS_MSSQL, csEngineConstants.LS_CONNECTION.IS_ACCESS
                    .SqlQuotePrefix = "["
                    .SqlQuoteSuffix = "]"
                Case csEngineConstants.LS_CONNECTION.IS_MYSQL
                    .SqlQuotePrefix = "`"
                    .SqlQuoteSuffix = "`"
                Case Else
                    .SqlQuotePrefix = """"
                    .SqlQuoteSuffix = """"
            End Select
            .ConnectionDisplay = .ConnectionString
            If .Password <> "" Then .ConnectionDisplay = Replace(.ConnectionDisplay, .Password, "****")
            Return .ConnectionString
        End With
    End Function

    ''' <summary>
    ''' Reads a provider and a connection string into the details (provider, raw string, data
    ''' source, database, user and password). Returns False on success.
    ''' </summary>
    Public Function sql_IdbConnectionStringComDeparse(ByRef Details As csConnectionDetails, ByVal Provider As String, ByVal ConnectionString As String, ByVal Engine As csEngineConstants.LS_CONNECTION) As Boolean
        Dim Builder As New System.Data.Common.DbConnectionStringBuilder

        If Provider <> "" Then Details.Provider = Provider
        Details.ConnectionStringRaw = ConnectionString
        Builder.ConnectionString = ConnectionString
        For Each Key As String In Builder.Keys
            Select Case LCase(Key)
                Case "data source", "server", "host"
                    Details.DataSource = CStr(Builder(Key))
                Case "database", "initial catalog"
                    Details.Database = CStr(Builder(Key))
                Case "user id", "uid", "user"
                    Details.UserID = CStr(Builder(Key))
                Case "password", "pwd"
                    Details.Password = CStr(Builder(Key))
                Case "dsn"
                    Details.OdbcDSN = CStr(Builder(Key))
            End Select
        Next
        Return False
    End Function

    Private Function xif(ByVal Condition As Boolean, ByVal Value1 As String, ByVal Value2 As String) As String
        If Condition Then Return Value1
        Return Value2
    End Function

End Class

''' <summary>
''' The connection library (dbLib): reads a connection string into connection details, builds
''' the string back from them and opens the connection through the ADO.NET provider that the
''' details name (DbProviderFactories). The product-specific connection strings and engines are
''' completed in the next step (issue 4).
''' </summary>
Partial Friend Class csConnectionLibrary

    ''' <summary>
    ''' Opens the connection that the details describe and keeps it, with a command on it, in the
    ''' details. Returns False on success, like the other engine calls; a failure throws.
    ''' </summary>
    Public Function sql_IDbConnectionOpen(ByRef Details As csConnectionDetails) As Boolean
        Dim Factory As System.Data.Common.DbProviderFactory
        Dim Connection As System.Data.IDbConnection

        Factory = System.Data.Common.DbProviderFactories.GetFactory(Details.Provider)
        Connection = Factory.CreateConnection()
        Connection.ConnectionString = Details.ConnectionString
        Connection.Open()
        Details.IdbConnection = Connection
        Details.IdbCommand = Connection.CreateCommand()
        If Details.TimeOut > 0 Then Details.IdbCommand.CommandTimeout = Details.TimeOut
        Return False
    End Function

    ''' <summary>
    ''' Builds the connection string of the details: the raw string given to the details when
    ''' there is one, else one made of their data source, database, user and password. Also sets
    ''' the quotes that the engine's SQL puts around names.
    ''' </summary>
    Public Function sql_IDbConnectionStringMaker(ByRef Details As csConnectionDetails, ByVal Engine As csEngineConstants.LS_CONNECTION) As String
        Dim Builder As New System.Data.Common.DbConnectionStringBuilder

        With Details
            If .ConnectionStringRaw <> "" Then
                .ConnectionString = .ConnectionStringRaw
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

End Class

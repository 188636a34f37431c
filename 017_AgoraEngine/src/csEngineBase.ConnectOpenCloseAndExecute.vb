Option Strict Off
Option Explicit On


Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    ' *******************************************************************************************
    '   Connection Management Functions
    ' *******************************************************************************************
    ' Summary:  Using a constant declared on the *eConstants.cls return the equivalent 
    '           AGORA.LS_CONNECTION enumeration.
    ' Inputs:   String containing the contants LS_CONNECTION_PLATFORM_XXX
    ' Returns:  The equivalent LS_CONNECTION enumeration
    Function ConnectGetEngineEnum(ByRef Value As String) As csEngineConstants.LS_CONNECTION
        ' The input is trimmed and upper-cased before matching, so the LS_CONNECTION_PLATFORM_XXX
        ' constants must be upper-case to ever match. Any unrecognised name, including an empty
        ' one, gives IS_NONE rather than an error.
        Select Case Trim(UCase(Value))
            Case LS_CONNECTION_PLATFORM_MSSQL : Return csEngineConstants.LS_CONNECTION.IS_MSSQL
            Case LS_CONNECTION_PLATFORM_MSOLAP : Return csEngineConstants.LS_CONNECTION.IS_MSOLAP
            Case LS_CONNECTION_PLATFORM_DB2 : Return csEngineConstants.LS_CONNECTION.IS_DB2
            Case LS_CONNECTION_PLATFORM_ORACLE : Return csEngineConstants.LS_CONNECTION.IS_ORACLE
            Case LS_CONNECTION_PLATFORM_ACCESS : Return csEngineConstants.LS_CONNECTION.IS_ACCESS
            Case LS_CONNECTION_PLATFORM_DBASE : Return csEngineConstants.LS_CONNECTION.IS_DBASE
            Case LS_CONNECTION_PLATFORM_FOXPRO : Return csEngineConstants.LS_CONNECTION.IS_FOXPRO
            Case LS_CONNECTION_PLATFORM_SYBASE : Return csEngineConstants.LS_CONNECTION.IS_SYBASE
            Case LS_CONNECTION_PLATFORM_CACHE : Return csEngineConstants.LS_CONNECTION.IS_CACHE
            Case LS_CONNECTION_PLATFORM_CONCORDE : Return csEngineConstants.LS_CONNECTION.IS_CONCORDE
            Case LS_CONNECTION_PLATFORM_BTRIEVE : Return csEngineConstants.LS_CONNECTION.IS_BTRIEVE
            Case LS_CONNECTION_PLATFORM_RETRIEVE : Return csEngineConstants.LS_CONNECTION.IS_RETRIEVE
            Case LS_CONNECTION_PLATFORM_MICROFOCUS : Return csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
            Case LS_CONNECTION_PLATFORM_XL : Return csEngineConstants.LS_CONNECTION.IS_XL
            Case LS_CONNECTION_PLATFORM_TEXT : Return csEngineConstants.LS_CONNECTION.IS_TEXT
            Case LS_CONNECTION_PLATFORM_PLUGIN : Return csEngineConstants.LS_CONNECTION.IS_PLUGIN
            Case LS_CONNECTION_PLATFORM_MISAG : Return csEngineConstants.LS_CONNECTION.IS_MISAG
            Case LS_CONNECTION_PLATFORM_MYSQL : Return csEngineConstants.LS_CONNECTION.IS_MYSQL
            Case LS_CONNECTION_PLATFORM_OTHER : Return csEngineConstants.LS_CONNECTION.IS_OTHER
            Case LS_CONNECTION_PLATFORM_VISION_CACHE : Return csEngineConstants.LS_CONNECTION.IS_VISION_CACHE
            Case Else : Return csEngineConstants.LS_CONNECTION.IS_NONE
        End Select
    End Function

    ' Summary:  Open a database connection
    ' Inputs:   ConIndex integer - position of database connection on the connection object
    '               ForceOpen - boolean flag, forces the opeing of disabled connections
    ' Returns:  Zero if ok or a non-zeo error number is the error
    ' Notes:    Sets Me.Con(ConIndex).IS_STATUS to indicate ok or failure
    Function ConnectOpen(ByRef ConIndex As Short, Optional ByRef ForceOpen As Boolean = False) As Integer
        Dim PlugInObjectName$ = ""
        Dim PlugInAdoConnectionString$ = ""
        Dim PlugInError$ = ""
        Dim PlugInErrors$() = New String(0) {}
        Dim ErrInfo As Exception
        Try
            Select Case ConIndex
                ' Connection indexes are 1-based. Anything outside 1 to curcon.Count is rejected
                ' with a warning and -1, and no status is recorded.
                Case 1 To curcon.Count
                    Dim intIndex As Integer = ConIndex
                    ConnectMakeConnectionString(ConIndex)
                    ' The password is logged only as asterisks of the same length, e.g. "abc" is
                    ' written as "***".
                    If ec.Logging Then LogMessage("ConnectOpen", "ConIndex=" & ConIndex & " DSN=" & curcon.Item(intIndex).DSN & " Database=" & curcon.Item(intIndex).Database & " User=" & curcon.Item(intIndex).UserID & " Password=" & New String("*"c, Len(curcon.Item(intIndex).Password)) & " Engine=" & curcon.Item(intIndex).EngineName & " " & _
                    xif(curcon.Item(intIndex).Enabled, " Enabled ", "Disabled ") & xif(curcon.Item(intIndex).UseAsPrimary, "Primary", ""))
                    ' A disabled connection opened without ForceOpen gets no open attempt. It
                    ' still falls through and is marked IS_OK below.
                    If curcon.Item(intIndex).Enabled Or ForceOpen Then
                        ' PrimaryIndex takes the index of whichever primary connection was opened
                        ' last. If several are flagged UseAsPrimary, the later one wins.
                        If curcon.Item(intIndex).UseAsPrimary Then curcon.PrimaryIndex = ConIndex
                        Select Case curcon.Item(intIndex).Engine
                            Case csEngineConstants.LS_CONNECTION.IS_SYBASE ' not supported (must use Microsoft ODBC drivers for Sybase ASE)
                                ' For Sybase the provider is cleared before opening, so the open
                                ' relies on the connection string alone.
                                curcon.Item(intIndex).db.Provider = ""
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_MSSQL
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_VISION_CACHE
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            ' MSOLAP makes no open call here but is still marked IS_OK below.
                            Case csEngineConstants.LS_CONNECTION.IS_MSOLAP
                            Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_ACCESS
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_DB2
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_MYSQL
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_OTHER
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_MISAG ' uses ODBC with a schema map file
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_DBASE ' uses ODBC with a schema map file
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_FOXPRO ' uses ODBC with a schema map file
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_CACHE
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_CONCORDE
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_BTRIEVE
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_RETRIEVE
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_XL
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_TEXT
                                ec.dbLib.sql_IDbConnectionOpen(curcon.Item(intIndex).db)
                            Case csEngineConstants.LS_CONNECTION.IS_PLUGIN
                                ' The plug-in is created by late-bound CreateObject, with the
                                ' Database field used as the ProgID prefix. Calling Start on the
                                ' result depends on Option Strict Off.
                                PlugInObjectName = curcon.Item(intIndex).Database & ".RenverexAlchemyPlugIn"
                                curcon.Item(intIndex).ErrorMessage = ""
                                curcon.Item(intIndex).PlugInIsOpen = False
                                curcon.Item(intIndex).PlugInObject = CreateObject(PlugInObjectName)
                                ' A True return from Start means failure. PlugInError is filled by
                                ' reference with the plug-in's message, if it gives one.
                                If curcon.Item(intIndex).PlugInObject.Start(curcon.Item(intIndex).UserID, PlugInError) Then
                                    ' This default message is used only when the plug-in reports
                                    ' failure without any text.
                                    If PlugInError = "" Then PlugInError = TranslateMes("@FAILED_OBJECT", PlugInObjectName) & vbLf & TranslateMes("@SETUP_ERROR")
                                    curcon.Item(intIndex).Status = csEngineConstants.LS_CONNECTION_STATUS.IS_FAILED
                                    ConnectOpen = -1
                                    curcon.Item(intIndex).ErrorMessage = PlugInError
                                    LogMessage("ERROR", curcon.Item(intIndex).ErrorMessage)
                                    ' Status was already set directly above. This call also
                                    ' publishes IS_FAILED to the client data store.
                                    ConnectStatusSet(ConIndex, csEngineConstants.LS_CONNECTION_STATUS.IS_FAILED)
                                    Exit Function
                                End If
                                ' PlugInIsOpen becomes True only after Start has returned False.
                                curcon.Item(intIndex).PlugInIsOpen = True
                            Case Else
                                ' not available
                        End Select

                    End If

                    ' An earlier error message is cleared on every path that reaches here,
                    ' including disabled connections that were skipped.
                    curcon.Item(intIndex).ErrorMessage = ""
                    ConnectStatusSet(ConIndex, csEngineConstants.LS_CONNECTION_STATUS.IS_OK)
                    ConnectOpen = 0

                Case Else
                    SystemWarning("ConnectOpen", "Invalid connection Index " & CStr(ConIndex))
                    Return -1
            End Select

        Catch ExceptionVariable As Exception

            ErrInfo = ExceptionVariable

            Dim intIndex As Integer = ConIndex
            curcon.Item(intIndex).ErrorMessage = ErrInfo.Message
            curcon.Item(intIndex).Status = csEngineConstants.LS_CONNECTION_STATUS.IS_FAILED
            ' Err.Number is taken from the caught exception, so the caller gets the runtime error
            ' number rather than -1.
            ConnectOpen = Err.Number
            LogMessage("ERROR", curcon.Item(intIndex).ErrorMessage)
            ConnectStatusSet(ConIndex, csEngineConstants.LS_CONNECTION_STATUS.IS_FAILED)

        End Try

    End Function

    ' Summary:  Return True if the ProductCode passed as a parameter is on our connection chain
    ' Inputs:   ProductCode - whole or part of a ProductCode text string
    ' Returns:  Boolean, false if no Connection With This ProductCode is active
    Function ConnectProductIsValid(ByRef ProductCode As String) As Boolean
        Dim intIndex As Short
        ' This is a whole-string match after trimming and upper-casing both sides, so "abc "
        ' matches "ABC".
        For intIndex = 1 To curcon.Count
            If UCase(Trim(ProductCode)) = UCase(Trim(curcon.Item(CInt(intIndex)).ProductCode)) Then Return True
        Next
        Return False
    End Function

    ' Summary:  Sets a connect status flag
    ' Inputs:   ConIndex - index into 'Me.Con'
    '           Status - Status flas, 0 = Ok, -1 = failed (see LS_CONNECTION_STATUS)
    ' Actions:  Sets Me.Con.Status item
    ' Notes:    Also writes value into a Agora.SystemCache.Item(ConIndex) where the ConIndex is decoded to 
    '           ProductCode to read the product code (as Agora.SystemCache works on Product Code)
    Sub ConnectStatusSet(ByRef ConIndex As Short, ByRef Status As csEngineConstants.LS_CONNECTION_STATUS)
        ' An out-of-range index is silently ignored, and nothing is stored.
        Select Case ConIndex
            Case 1 To curcon.Count
                Dim intIndex As Integer = ConIndex
                curcon.Item(intIndex).Status = Status
                ' A sub-connection's status is stored under AL_CON_SUB with a key built from the
                ' product code and sub-connection id. Otherwise it goes under AL_CON as
                ' "<ProductCode>:Status", e.g. "ABC:Status". The status is stored as its number,
                ' e.g. "-1" for failed.
                If curcon.Item(intIndex).SubConnection.Id > 0 Then
                    ClientSetData("AL_CON_SUB", ConnectSettingsGroupSubConnectionKey(curcon.Item(intIndex).ProductCode, curcon.Item(intIndex).SubConnection.Id, "Status"), CStr(Status))
                Else
                    ClientSetData("AL_CON", curcon.Item(intIndex).ProductCode & ":Status", CStr(Status))
                End If
                Return
        End Select
    End Sub

    ' Summary:  Close a database connection
    ' Inputs:   ConIndex integer - position of database connection on the connection object
    ' Returns:  False if ok or True on an error
    Function ConnectClose(ByRef ConIndex As Short) As Boolean
        Try
            ' Close is called before Dispose. Any exception, including one from a bad index, is
            ' reported as True. Status is not changed by closing.
            curcon.Item(CInt(ConIndex)).db.IdbConnection.Close()
            curcon.Item(CInt(ConIndex)).db.IdbConnection.Dispose()
            ConnectClose = False
        Catch
            ConnectClose = True
        End Try

    End Function

    ' Summary:  Close all open connections and clear down the connection arrays
    Sub ConnectCloseAllAndClear()
        ' Close disconnect all open databases
        Dim connectindex As Short : On Error Resume Next
        ' On Error Resume Next lets the loop continue past any connection that fails to close.
        For connectindex = 1 To curcon.Count : ConnectClose(connectindex) : Next
        Err.Clear()
        ' Both collections are released. They must be rebuilt before any other Connect function is
        ' called.
        curcon = Nothing
        curcon_update = Nothing
    End Sub

    ' Summary:  Execute an SQL command on the Primary Database
    ' Inputs:   SQLcmd - SQL select command
    '           CommitRequired - not used
    ' Returns:  Number of rows affected
    Function ConnectExecuteIDbCommandPrimary(ByRef SQLcmd As String, Optional ByRef CommitRequired As Boolean = False) As Integer
        ' SQLcmd is passed by reference and may be rewritten by schema resolution before it runs.
        sql_TableSchemaResolve(SQLcmd)
        ' PrimaryIndex is set only by ConnectOpen on a primary connection. CommitRequired has no
        ' effect here.
        Return sql_IDbCommandExecute(curcon.Item(CInt(curcon.PrimaryIndex)).db.IdbCommand, SQLcmd)
    End Function

    ' Summary:  Execute an SQL command on the connection at ConIndex
    ' Inputs:   SQLcmd - SQL select command
    '           CommitRequired - set True to INSERT UPDATE DELETE a COMMIT statement afterwards
    ' Returns:  Number of rows affected
    Function ConnectExecuteIDbCommand(ByVal ConIndex As Short, ByRef SQLcmd As String, Optional ByVal CommitRequired As Boolean = False, Optional ByVal ExecuteStoredProcedure As Boolean = False) As Integer
        Dim NumberOfResultsReturned As Integer
        ' The connection's single command object is reused. CommandType is set on every call so a
        ' stored-procedure call cannot carry over to the next text command.
        curcon.Item(CInt(ConIndex)).db.IdbCommand.CommandText = SQLcmd
        If ExecuteStoredProcedure Then
            curcon.Item(CInt(ConIndex)).db.IdbCommand.CommandType = CommandType.StoredProcedure
        Else
            curcon.Item(CInt(ConIndex)).db.IdbCommand.CommandType = CommandType.Text
        End If
        ' ExecuteNonQuery returns the number of rows affected. ADO.NET gives -1 for statements
        ' that affect no rows, such as SELECT.
        NumberOfResultsReturned = curcon.Item(CInt(ConIndex)).db.IdbCommand.ExecuteNonQuery()
        If CommitRequired Then
            Try
                ' Only Oracle connections receive an explicit COMMIT. Other engines issue nothing
                ' here.
                Select Case curcon.Item(CInt(ConIndex)).Engine
                    Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                        ' The commit reuses the same command object and replaces its CommandText.
                        ' A commit failure is swallowed, and the row count is still returned.
                        sql_IDbCommandExecute(curcon.Item(CInt(ConIndex)).db.IdbCommand, "COMMIT")
                    Case Else
                        ' No action
                End Select
            Catch
                ' Do nothing
            End Try
        End If
        Return NumberOfResultsReturned
    End Function

    ' Summary:  Execute a command onto a passed Data.IDbCommand(), not necessarily a database managed by us
    ' Inputs:   dbCommand - the Data.IDbCommand() object
    '           SQLcmd - SQL Command
    '           CommitRequired - set True to INSERT UPDATE DELETE a COMMIT statement afterwards
    Function ConnectExecuteIDbCommandWithObject(ByRef dbCommand As IDbCommand, ByRef SQLcmd As String, Optional ByVal CommitRequired As Boolean = False) As Integer
        Dim NumberOfResultsReturned As Integer
        NumberOfResultsReturned = sql_IDbCommandExecute(dbCommand, SQLcmd)
        If CommitRequired Then
            Try
                ' COMMIT is sent whatever the platform behind dbCommand is, and any error from it
                ' is ignored.
                sql_IDbCommandExecute(dbCommand, "COMMIT")
            Catch
                ' Do nothing
            End Try
        End If
        Return NumberOfResultsReturned
    End Function

End Class

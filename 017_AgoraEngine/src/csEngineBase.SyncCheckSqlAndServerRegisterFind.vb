' Reads and maintains two configuration tables on the primary database: a per-connection sync row
' in lasAG_SS and the key/value server register lasAG_SYSTEM. SyncCheckFindSQL reads the sync row
' and rebuilds the table from engine-specific config when the read throws. The server register
' methods share one cloned connection (_ServerRegDb) and two data-reader fields, so each open
' closes the reader it replaces. Lookups load results into curServerReg through
' ServerRegisterTransferData. Most Boolean results here mean failure or not found when True, so
' callers test for False to mean success.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security.Cryptography
Imports System.Xml
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

#Region " Sync Module "
    ''' <summary>
    ''' Returns False only when a lasAG_SS row is found with a non-zero UniqueID; a missing row, a
    ''' zero id or any exception returns True.
    ''' </summary>
    Private Function SyncCheckFindSQL(ByRef ConIndex As Short, _
                                        ByRef UniqueID As Double, _
                                        ByRef Counter As Decimal, _
                                        ByRef LicenseeNo As String) As Boolean
        Dim InstReader As IDataReader = Nothing
        Dim SqlCmd As String

        Try
            ' Columns are read later by position (3, 4 and 5), so this relies on the lasAG_SS
            ' column order, not on names.
            SqlCmd = "SELECT * FROM lasAG_SS WHERE KEY_ID='" & Sc(ConIndex, SyncKeyUniqueID(ConIndex)) & "'"
            ' The outputs are reset before the query so that callers get 0, 0 and "" on every True
            ' return, including the error path.
            UniqueID = 0
            Counter = 0
            LicenseeNo = ""
            ConnectOpenIDataReader(ConIndex, InstReader, SqlCmd)
            If Not InstReader.Read Then
                Return True
            End If

            UniqueID = ValDouble(InstReader.Item(3))
            Counter = ValDouble(InstReader.Item(4))
            LicenseeNo = Trim(InstReader.Item(5))
            If UniqueID = 0 Then Return True
            Return False

        Catch
            ' Any failure, such as the table not existing, triggers a rebuild; the caller still
            ' gets True and no values.
            SyncCheckCreateSQLTable(ConIndex)
            Return True
        Finally
            ' Runs on every path, including the early Return statements, so the reader is always
            ' released.
            sql_IDataReaderClose(InstReader)
        End Try

    End Function

    ''' <summary>
    ''' Returns True on failure. The CREATE statement comes from config under CREATETABLES, keyed by
    ''' the connection's engine name, so each database engine can use its own DDL.
    ''' </summary>
    Private Function SyncCheckCreateSQLTable(ByRef ConIndex As Short) As Boolean
        Dim InstFile As String = ""

        If JetConfigFind("CREATETABLES", curcon.Item(ConIndex).EngineName, "lasAG_SS", "", InstFile, True) Then
            LogMessage("WARNING", "SyncCheckCreateSQLTable Missing lasAG_SS in Config Table " & curcon.Item(ConIndex).EngineName)
            Return True
        End If

        LogMessage("SyncCheckCreateSQLTable", curcon.Item(ConIndex).ProductDesc & " Engine=" & curcon.Item(ConIndex).EngineName & vbLf & InstFile)

        Try
            ' Drop errors are ignored so that a table that does not exist yet can still be
            ' created. When the drop succeeds, any existing sync rows are discarded.
            ConnectExecuteIDbCommand(ConIndex, "DROP TABLE lasAG_SS", True, False)
        Catch
        End Try
        Try
            ConnectExecuteIDbCommand(ConIndex, InstFile, True, False)
        Catch ex As Exception
            LogMessage("WARNING", "SyncCheckCreateSQLTable  Can't create lasAG_SS table in " & curcon.Item(ConIndex).ProductDesc & " database." & vbLf & "Error=" & ex.Message & vbLf & InstFile)
            Return True
        End Try

        Return False

    End Function


#End Region

#Region " Server Register "

    '** Server Register

    Friend Function IsRenverexNetwork() As Boolean

        ' The trimmed, upper-cased user domain is cached in a field on the first call; if the
        ' domain is empty, the lookup is repeated on each call.
        If _IsRenverexNetwork_LastResult = "" Then _IsRenverexNetwork_LastResult = Trim(UCase(WindowsGetUserDomain()))
        If _IsRenverexNetwork_LastResult = "RENVEREX" Then Return True
        Return False

    End Function


    Public Sub ServerRegisterOpenConnection()
        Try
            ' Copies the primary connection's db into _ServerRegDb so register reads use their own
            ' connection. Errors are swallowed, which can leave IdbConnection as Nothing.
            _ServerRegDb.Clone(curcon.Item(curcon.PrimaryIndex).db, False)
            ec.dbLib.sql_IDbConnectionOpen(_ServerRegDb)
        Catch
        End Try
    End Sub
    Public Sub ServerRegisterOpenDataReader(ByRef MyDataReader As IDataReader, ByRef SQLcmd As String)
        Try
            ' Opens the connection lazily on first use. Closing the previous reader first matters
            ' because the same reader field is reused by each call.
            If _ServerRegDb.IdbConnection Is Nothing Then ServerRegisterOpenConnection()
            If Not MyDataReader Is Nothing Then
                If Not MyDataReader.IsClosed Then MyDataReader.Close()
            End If
        Catch
        End Try
        sql_TableSchemaResolve(SQLcmd)
        ' Errors here are not caught and reach the caller's own error handler.
        MyDataReader = sql_IDataReaderOpen(_ServerRegDb.IdbConnection, SQLcmd)
    End Sub

    Public Function ServerRegisterOracleDBOwnerGet() As String
        On Error GoTo ErrorTrap

        Dim SQLcmd As String

        ' Takes the owner of the first table whose name starts with LAS; with no match the result
        ' is an empty string.
        SQLcmd = "SELECT OWNER FROM ALL_TABLES WHERE TABLE_NAME LIKE 'LAS%'"
        ' Reuses _ServerRegFindDR, so this closes any reader that ServerRegisterFind left open.
        ' The reader opened here is not closed by this method.
        ServerRegisterOpenDataReader(_ServerRegFindDR, SQLcmd)
        If _ServerRegFindDR.Read Then
            Return CStr(_ServerRegFindDR.Item(0))
        End If
        Return ""

ExitTrap:
        Exit Function
ErrorTrap:
        LogEvent("ServerRegisterOracleDBOwnerGet", "??", LS_LOG_CATEGORY.IS_ERROR)
        Resume ExitTrap
    End Function


    Public Function ServerRegisterReadWriteCheckFailed(ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        ' Writes the current timestamp and computer name to AG_LAST_START as a write probe. A True
        ' result means the commit failed, and the message is taken from the global Err object.
        ServerRegisterReadWriteCheckFailed = ServerRegisterCommit("AG_LAST_START", 0, Format(Now, "yyyy-MM-dd HH\:mm\:ss"), GetComputerName, "", "", True, LS_SERVER_REG_COMMIT.IS_AUTO, False)
        If ServerRegisterReadWriteCheckFailed Then
            ErrorMessage = CStr(Err.Number) & " " & Err.Description
            LogMessage("ERROR", "Not read or write permissions to primary database connection")
        End If
    End Function

    Public Function ServerRegisterReadSystemInfo() As Boolean

        ServerRegisterReadSystemInfo = False

        '*** Fix server register with minimum items
        If ServerRegisterFind(LS_SERVER_REG_DEF_SUPER_USER_TAG) Then
            ' The super-user key acts as a marker: when it is missing, the whole default item set
            ' is re-seeded from config. Otherwise the result stays False.
            ServerRegisterReadSystemInfo = ServerRegisterRestoreMissingItems()
        End If
        If ServerRegisterFind(LS_SERVER_REG_AUTO_UPDATE_TAG) Then
            ec.AutoUpdateDirectory = ""
            ec.AutoUpdateIsForced = False
        Else
            ' Dtext1 holds the update directory and gets a trailing backslash added, e.g. "C:\Upd"
            ' becomes "C:\Upd\". Any non-zero Dlong marks the update as forced.
            ec.AutoUpdateDirectory = Trim(curServerReg.Dtext1)
            If ec.AutoUpdateDirectory <> "" Then
                If Right$(ec.AutoUpdateDirectory, 1) <> "\" Then ec.AutoUpdateDirectory &= "\"
            End If
            ec.AutoUpdateIsForced = Not curServerReg.Dlong = 0
        End If

        UserProfileCreateDefaultsIfNotPresent(LE_USER_PROFILE_CODE_GUEST, "@DEFAULT")
        UserProfileCreateDefaultsIfNotPresent(LE_USER_PROFILE_CODE_ADMIN, "Administrator")
        UserProfileCreateDefaultsIfNotPresent(LE_USER_PROFILE_CODE_SUPER, "Super User")
    End Function

    ''' <summary>
    ''' Returns True only when the INSTALL,DATA,lasAG_SYSTEM config entry is missing; after the
    ''' restore loop it always returns False.
    ''' </summary>
    Public Function ServerRegisterRestoreMissingItems() As Boolean
        Dim InstFile As String
        Dim TempFile As String
        Dim MySqlFile As String
        Dim SqlLevel As Short
        Dim SqlParameter As Integer
        Dim NoProblem As Boolean

        NoProblem = True
        TempFile = ""
        InstFile = ""
        MySqlFile = ""

        If JetConfigFind("INSTALL", "DATA", "lasAG_SYSTEM", "", InstFile, True) Then
            SystemWarning("ServerRegisterRestoreMissingItems", "Missing config key INSTALL,DATA,lasAG_SYSTEM")
            Return True
        End If

        ' The config text is written to a temp file and read back so that Input can split it into
        ' comma-separated fields, read as repeating triples of key, number and text.
        TempFile = FileNameGetTemp("LsSrvReg")
        SqlLevel = FreeFile()
        FileOpen(SqlLevel, TempFile, OpenMode.Output)
        PrintLine(SqlLevel, InstFile)
        FileClose(SqlLevel)

        SqlLevel = FreeFile()
        FileOpen(SqlLevel, TempFile, OpenMode.Input)
        Do Until EOF(SqlLevel)
            Input(SqlLevel, MySqlFile)
            ' A blank key is skipped without reading its number and text, so field alignment
            ' depends on blanks only appearing where no triple follows.
            If Trim(MySqlFile) = "" Then Continue Do
            Input(SqlLevel, SqlParameter)
            Input(SqlLevel, InstFile)
            ' Only missing keys are committed, so existing register values are never overwritten
            ' by the defaults.
            If ServerRegisterFind(MySqlFile) Then
                ServerRegisterCommit(MySqlFile, SqlParameter, InstFile, "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
            End If
        Loop
        FileClose(SqlLevel)
        KillFile(TempFile, False)

        NoProblem = False
        ServerRegisterRestoreMissingItems = NoProblem
    End Function

    ''' <summary>
    ''' Returns True when nothing is found or an error occurs. KeyID selects the query:
    ''' "&lt;ALL&gt;" lists every row; "ABC*" becomes LIKE 'ABC%'; "ABC(*)" counts LIKE 'ABC%' into
    ''' curServerReg.Dlong; a key containing "__" is used as a LIKE pattern; any other key is an
    ''' exact match. PassInSqlCmd overrides all of these.
    ''' </summary>
    Public Function ServerRegisterFind(ByVal KeyID As String, Optional ByRef DontShowErrors As Boolean = False, Optional ByRef PassInSqlCmd As String = "", Optional ByRef PassSingleMode As Boolean = False, Optional ByRef PassDR As IDataReader = Nothing, Optional ByRef PassedDataReader As Boolean = False) As Boolean

        Dim IsSinge As Boolean
        Dim SingleMode As Boolean
        Dim SqlCmd As String = ""

        ' Set only during error handling, so any call made from ConnectionFailureCheck or
        ' SystemWarning back into this method returns at once instead of recursing.
        If _ServerRegFindIsActive Then
            Return False
        End If
        Try
            '** Calculate SQL
            curServerReg.ErrorOccured = False
            If PassInSqlCmd <> "" Then
                SqlCmd = PassInSqlCmd
                SingleMode = PassSingleMode
                ' A caller-supplied command is treated as a count query whenever it contains
                ' COUNT(*).
                IsSinge = InStr(SqlCmd, "COUNT(*)") <> 0
            Else
                Select Case True
                    Case KeyID = "<ALL>"
                        SqlCmd = "SELECT * FROM lasAG_SYSTEM " & " ORDER BY KEY_ID"
                    ' The suffix tests use the untrimmed KeyID while the prefix uses the trimmed
                    ' one, so "ABC* " with a trailing space falls through to the exact match.
                    Case Right$(KeyID, 1) = "*"
                        SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(Left$(KeyID.Trim, Len(KeyID.Trim) - 1)) & "%' )" & " ORDER BY KEY_ID"
                    ' Checked after the "*" case; "(*)" ends in ")" so it never matches there.
                    Case Right$(KeyID, 3) = "(*)"
                        IsSinge = True
                        SqlCmd = "SELECT COUNT(*) FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(Left$(KeyID.Trim, Len(KeyID.Trim) - 3)) & "%' )"
                    Case InStr(KeyID, "__") <> 0
                        SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(KeyID.Trim) & "') ORDER BY KEY_ID"

                    Case Else
                        SingleMode = True
                        SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID = '" & Scp(KeyID.Trim) & "'"
                End Select
            End If
            ServerRegisterOpenDataReader(_ServerRegFindDR, SqlCmd)
            If IsSinge Then
                curServerReg.Dlong = 0
                If _ServerRegFindDR.Read Then
                    curServerReg.Dlong = _ServerRegFindDR.Item(0)
                    ServerRegisterFind = False
                Else
                    ServerRegisterFind = True
                End If
                ServerRegisterClose(_ServerRegFindDR)
            Else
                ServerRegisterTransferData(_ServerRegFindDR)
                ServerRegisterFind = curServerReg.Eof
                ' An exact-key lookup closes its reader right away. Multi-row results stay open in
                ' _ServerRegFindDR and are handed to the caller through PassDR when
                ' PassedDataReader is set.
                If SingleMode Then ServerRegisterClose(_ServerRegFindDR)
            End If
            If PassedDataReader Then
                PassDR = _ServerRegFindDR
            End If

        Catch ex As Exception
            Dim ErrMsg As String
            Dim ErrNum As Integer

            curServerReg.ErrorOccured = True
            ErrMsg = ex.Message
            ErrNum = ConnectionGetSQLErrorNumber(ex)
            ServerRegisterClose(_ServerRegFindDR)
            LogEvent("ServerRegisterFind", CStr(ErrNum) & " " & ErrMsg & vbLf & vbLf & SqlCmd, LS_LOG_CATEGORY.IS_ERROR)

            _ServerRegFindIsActive = True
            ' When DontShowErrors is True the warning is skipped and Eof is left as it was;
            ' otherwise the guard stays set through SystemWarning and Eof is forced to True.
            ConnectionFailureCheck(ErrNum, ErrMsg, True, SqlCmd)
            ServerRegisterFind = True
            If DontShowErrors Then
                _ServerRegFindIsActive = False
                Exit Function
            End If

            SystemWarning("ServerRegisterFind", "Can't read server register table lasAG_SYSTEM on central Database." & vbLf & "KeyID=" & KeyID & vbLf & "Error=" & ErrNum.ToString & " " & ErrMsg & vbLf & vbLf & "This can happen if the Database Server is not responding" & vbLf & "or the connection does not read/update permissions to the lasAG_* tables." & vbLf & vbLf & SqlCmd)
            curServerReg.Eof = True
            _ServerRegFindIsActive = False
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Uses the same key patterns as ServerRegisterFind, plus ForceLikeSearchOnKey, which uses the
    ''' untrimmed key verbatim as a LIKE pattern ahead of the "(*)" and "__" cases. Each search type
    ''' other than IS_NONE adds an AND filter on DAT_LONG or DAT_TEXT1 to DAT_TEXT3.
    ''' </summary>
    Public Function ServerRegisterFindExtended(ByVal KeyID As String, ByVal TypeNumber As LS_SERVER_REG_SEARCH, ByVal SearchNumber As Integer, _
                                                ByVal TypeText1 As LS_SERVER_REG_SEARCH, ByVal SearchText1 As String, _
                                                ByVal TypeText2 As LS_SERVER_REG_SEARCH, ByRef SearchText2 As String, _
                                                ByRef TypeText3 As LS_SERVER_REG_SEARCH, ByRef SearchText3 As String, _
                                                Optional ByRef ForceLikeSearchOnKey As Boolean = False, Optional ByRef PassDR As IDataReader = Nothing, Optional ByRef PassedDataReader As Boolean = False) As Boolean

        Dim SingleMode As Boolean = False
        Dim IsSinge As Boolean = False
        Dim SqlCmd As String = ""

        Try
            curServerReg.ErrorOccured = False
            Select Case True
                Case KeyID = "<ALL>"
                    ' "WHERE 1=1" lets the filters below always be appended with AND.
                    SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE 1=1"
                Case Right$(KeyID, 1) = "*"
                    SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(Left$(KeyID.Trim, Len(KeyID.Trim) - 1)) & "%' )"
                Case ForceLikeSearchOnKey
                    SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(KeyID) & "' )"
                Case Right$(KeyID, 3) = "(*)"
                    SqlCmd = "SELECT COUNT(*) FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(Left$(KeyID.Trim, Len(KeyID.Trim) - 3)) & "%' )"
                    IsSinge = True
                Case InStr(KeyID, "__") <> 0
                    SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(KeyID.Trim) & "')"
                Case Else
                    SingleMode = True
                    SqlCmd = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID = '" & Scp(KeyID.Trim) & "'"
            End Select

            Select Case TypeNumber
                Case LS_SERVER_REG_SEARCH.IS_NONE
                Case Else
                    ' For example, IS_GREATER_THAN with 5 appends " AND DAT_LONG >5". The number
                    ' is not quoted, while text values are right-trimmed and quoted.
                    SqlCmd &= " AND DAT_LONG " & ServerRegisterComparisationType(TypeNumber) & SearchNumber
            End Select
            Select Case TypeText1
                Case LS_SERVER_REG_SEARCH.IS_NONE
                Case Else
                    SqlCmd &= " AND DAT_TEXT1 " & ServerRegisterComparisationType(TypeText1) & "'" & Scp(RTrim(SearchText1)) & "'"
            End Select
            Select Case TypeText2
                Case LS_SERVER_REG_SEARCH.IS_NONE
                Case Else
                    SqlCmd &= " AND DAT_TEXT2 " & ServerRegisterComparisationType(TypeText2) & "'" & Scp(RTrim(SearchText2)) & "'"
            End Select
            Select Case TypeText3
                Case LS_SERVER_REG_SEARCH.IS_NONE
                Case Else
                    SqlCmd &= " AND DAT_TEXT3 " & ServerRegisterComparisationType(TypeText3) & "'" & Scp(RTrim(SearchText3)) & "'"
            End Select
            ' A COUNT query returns a single aggregate row, so ORDER BY is only added to row
            ' queries.
            If Not IsSinge Then
                SqlCmd &= vbLf & "ORDER BY KEY_ID"
            End If
            ServerRegisterOpenDataReader(_ServerRegFindExtendedDR, SqlCmd)
            If IsSinge Then
                curServerReg.Dlong = 0
                If _ServerRegFindExtendedDR.Read Then
                    curServerReg.Dlong = _ServerRegFindExtendedDR.Item(0)
                    ServerRegisterClose(_ServerRegFindExtendedDR)
                    Return False
                End If
                ServerRegisterClose(_ServerRegFindExtendedDR)
                Return True
            Else
                ServerRegisterTransferData(_ServerRegFindExtendedDR)
                ServerRegisterFindExtended = curServerReg.Eof
                If SingleMode Then ServerRegisterClose(_ServerRegFindExtendedDR)
            End If
            If PassedDataReader Then
                PassDR = _ServerRegFindExtendedDR
            End If

        Catch ex As Exception
            Dim txtMsg As String
            Dim numMsg As Integer

            curServerReg.ErrorOccured = True
            txtMsg = ex.Message
            numMsg = ConnectionGetSQLErrorNumber(ex)
            LogEvent("ServerRegisterFindExtended", CStr(numMsg) & " " & txtMsg & vbLf & vbLf & SqlCmd, LS_LOG_CATEGORY.IS_ERROR)
            ConnectionFailureCheck(numMsg, txtMsg, True, SqlCmd)
            SystemWarning("ServerRegisterFindExtended", "Can't read Server Register table lasAG_SYSTEM on central Database. Key=" & vbLf & "KeyID=" & KeyID & "Error=" & numMsg.ToString & " " & txtMsg & vbLf & "This can happen if the Database Server is not responding" & vbLf & "or the connection does not read/update permissions to the lasAG_* tables." & vbLf & "" & SqlCmd)
            ServerRegisterFindExtended = True
            curServerReg.Eof = True
        End Try

    End Function

    ''' <summary>
    ''' Unknown types yield an empty operator, like IS_NONE. The callers above skip IS_NONE, so an
    ''' empty operator only reaches SQL for other unknown values.
    ''' </summary>
    Public Function ServerRegisterComparisationType(ByRef CompType As LS_SERVER_REG_SEARCH) As String
        Select Case CompType
            Case LS_SERVER_REG_SEARCH.IS_NONE
                Return ""
            Case LS_SERVER_REG_SEARCH.IS_EQUAL
                Return "="
            Case LS_SERVER_REG_SEARCH.IS_SMALLER_THAN
                Return "<"
            Case LS_SERVER_REG_SEARCH.IS_GREATER_THAN
                Return ">"
            Case LS_SERVER_REG_SEARCH.IS_SMALLER_THAN_OR_EQUAL
                Return "<="
            Case LS_SERVER_REG_SEARCH.IS_GREATER_THAN_OR_EQUAL
                Return ">="
            Case LS_SERVER_REG_SEARCH.IS_NOT_EQUAL
                Return "<>"
            Case Else
                Return ""
        End Select
    End Function


#End Region

End Class

' Checks whether the engine's install tables exist on the primary connection, creates missing ones
' by running SQL batches read from config, applies a one-time set of table alterations, and
' imports an INI-style file into the client register. Existence is tested by running a listing
' query chosen per engine. Each create helper runs InstallSqlBatch for one config key, and
' Install_CreateMissingTables calls the helpers in a fixed order, stopping at the first failure.
' Most Boolean results here report a problem: True means a table is missing or a step failed.
' InstallDoesTableExist is the exception, where True means the table was found or could not be
' ruled out.
Imports System
Imports System.Data

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    Public Function InstallDoesTableExist(ByRef ConIndex As Short, ByRef TableName As String) As Boolean

        Dim sSql As String = ""
        Dim jrdTable As IDataReader = Nothing

        ' The result starts as True, so every early exit below reports the table as present and
        ' nothing gets created for it.
        InstallDoesTableExist = True

        Try
            Dim iindex As Integer = ConIndex

            If ec.Logging = True Then
                LogMessage("InstallDoesTableExist", _
                            TableName & " ConIndex=" & CStr(ConIndex) & " Database=" & curcon.Item(iindex).Database)
            End If

            ' A True result from JetConfigFind is treated as "key not found", so a built-in query
            ' is picked by engine; otherwise sSql already holds the configured ListTable query.
            If JetConfigFind("MISC", curcon.Item(iindex).EngineName, "ListTable", "", sSql, True) = True Then
                Select Case curcon.Item(iindex).Engine
                    Case LS_CONNECTION.IS_MSSQL
                        sSql = "SELECT (name) TABLE_NAME FROM sysobjects WHERE type ='U' and name ='{TableName}'"
                    Case LS_CONNECTION.IS_ORACLE
                        sSql = "SELECT (table_name) TABLE_NAME FROM all_tables WHERE UPPER(table_name) = '{UpperTableName}'"
                    Case LS_CONNECTION.IS_DB2
                        sSql = "SELECT (TABNAME) TABLE_NAME FROM SYSCAT.TABLES WHERE UPPER(TABNAME) = '{UpperTableName}'"
                    Case LS_CONNECTION.IS_MYSQL
                        sSql = "SELECT TABLE_NAME FROM information_schema.tables WHERE UPPER(TABLE_NAME) = '{UpperTableName}'"
                    ' An engine with neither a configured nor a built-in query exits here still
                    ' returning True.
                    Case Else
                        Call LogMessage("WARNING", "InstallDoesTableExist Missing ListTable in Config Table " + curcon.Item(iindex).EngineName)
                        Exit Function
                End Select
            End If

            ' A configured but blank query also leaves the result True, so no create is attempted.
            If sSql.Trim = "" Then
                'Helix has no install tables as usual database objects
                Exit Function
            End If

            sSql = Replace(sSql, "{Database}", Trim(curcon.Item(iindex).Database))

            ' For Oracle and DB2 the table name is uppercased before it is substituted, e.g.
            ' "lasAG_HTREE" becomes "LASAG_HTREE", while other engines keep the name as passed.
            Select Case curcon.Item(iindex).Engine
                Case LS_CONNECTION.IS_ORACLE, LS_CONNECTION.IS_DB2
                    sSql = Replace(sSql, "{TableName}", TableName.ToUpper)
                Case Else
                    sSql = Replace(sSql, "{TableName}", TableName)
            End Select

            'Our creates can be mixed case and we found danish letters ?? go to upper case however our databases are not
            'explicitly created like this so always search uppercase
            sSql = Replace(sSql, "{UpperTableName}", TableName.ToUpper)

            ConnectOpenIDataReader(ConIndex, jrdTable, sSql)
            ' Any returned row counts as existence; the query text is the only filter.
            If jrdTable.Read = True Then
                InstallDoesTableExist = True
            Else
                If ec.Logging = True Then
                    LogMessage("", "Table does not exist")
                End If
                InstallDoesTableExist = False
            End If
            sql_IDataReaderClose(jrdTable)

        Catch ex As Exception
            Call LogMessage("InstallDoesTableExist", "TableName=" & TableName & _
                                                    " Error=" & ex.Message & vbLf & _
                                                    "DSN=" & curcon.Item(ConIndex).DSN & vbLf & _
                                                    sSql)
            sql_IDataReaderClose(jrdTable)

            ' On error, Access, MSOLAP and MISAG report the table as missing, so the caller goes
            ' on to create it; every other engine reports it as present, so nothing is created.
            Select Case curcon.Item(ConIndex).Engine
                Case LS_CONNECTION.IS_ACCESS
                    InstallDoesTableExist = False
                Case LS_CONNECTION.IS_MSOLAP
                    InstallDoesTableExist = False
                Case LS_CONNECTION.IS_MISAG
                    InstallDoesTableExist = False
                Case Else
                    InstallDoesTableExist = True
            End Select
        End Try

    End Function

    '--------------------------------------------------------------------------
    Public Function Install_CheckForMissingTables() As Boolean

        ' A Short holds the Boolean results as -1 for True and 0 for False, so comparing it
        ' against False still works.
        Dim iResult As Short

        Try
            ' The schema pattern is set before any lookup so that the existence queries run
            ' against the lasAG_ tables.
            sql_TableSchemaSet("lasAG_%")

            'Check for installed table lasAG_SYSTEM
            iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_SYSTEM")
            If iResult = False Then
                Call LogMessage("Install_CheckForMissingTables", "lasAG_SYSTEM")
                Install_CheckForMissingTables = True
                Exit Function
            End If

            'Check for installed table lasAG_DICT_1
            iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_DICT_1")
            If iResult = False Then
                Call LogMessage("Install_CheckForMissingTables", "lasAG_DICT_1")
                Install_CheckForMissingTables = True
                Exit Function
            End If

            'Check for installed table lasAG_DICT_2
            iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_DICT_2")
            If iResult = False Then
                Call LogMessage("Install_CheckForMissingTables", "lasAG_DICT_2")
                Install_CheckForMissingTables = True
                Exit Function
            End If

            'Check for installed table lasAG_BLOB
            iResult = InstallDoesTableExist(curcon.PrimaryIndex, LS_BLOB_TABLENAME)
            If iResult = False Then
                Call LogMessage("Install_CheckForMissingTables", LS_BLOB_TABLENAME)
                Install_CheckForMissingTables = True
                Exit Function
            End If

            'Check for installed table lasAG_HTREE
            iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_HTREE")
            If iResult = False Then
                Call LogMessage("Install_CheckForMissingTables", "lasAG_HTREE")
                Install_CheckForMissingTables = True
                Exit Function
            End If

            'Check for installed table lasAG_RDSTATE
            iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_RDSTATE")
            If iResult = False Then
                Call LogMessage("Install_CheckForMissingTables", "lasAG_RD")
                Install_CheckForMissingTables = True
                Exit Function
            End If

            ' Reached only when all six tables were found.
            Install_CheckForMissingTables = False

        Catch ex As Exception
            ' An exception gives the same False result as "nothing missing".
            IsMonoDebug("Install_CheckForMissingTables ERROR " + ex.Message, "MONO")
            Install_CheckForMissingTables = False
        End Try
    End Function
    Public Function Install_CreateMissingTables() As Boolean
        Dim iResult As Short

        Call LogMessage("Install_CreateMissingTables", "Start")

        ' Preset to True so that any Exit Function taken after a failed create reports failure;
        ' only a full pass reaches the False at the end.
        Install_CreateMissingTables = True

        iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_SYSTEM")
        If iResult = True Then

        Else
            If InstallCreate_asAG_SYSTEM() = True Then
                Exit Function
            End If
        End If


        iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_DICT_1")
        ' Short And combines both checks. If DICT_1 exists (-1) and DICT_2 is missing (0), then -1
        ' And 0 gives 0, and the dictionary batch runs for both tables.
        iResult = iResult And InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_DICT_2")

        If iResult = True Then

        Else
            If InstallCreate_DICT() = True Then
                Exit Function
            End If
        End If


        iResult = InstallDoesTableExist(curcon.PrimaryIndex, LS_BLOB_TABLENAME)
        If iResult = True Then

        Else
            If InstallCreate_BLOB() = True Then
                Exit Function
            End If
        End If

        iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_HTREE")
        If iResult = True Then

        Else
            If InstallCreate_HTREE() = True Then
                Exit Function
            End If
        End If
        iResult = InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_RDSTATE")
        If iResult = True Then

        Else
            If InstallCreate_RD() = True Then
                Exit Function
            End If
        End If


        ' Every table was either present or created without error.
        Install_CreateMissingTables = False

        Call LogMessage("Install_CreateMissingTables", "End")

    End Function


    '---------------------------------------------------------------------------
    Public Sub Install_AlterTablesCheck()

        Dim sVersion As String = ""
        Dim sBuffer As String = ""

        Try
            ' A True result from ServerRegisterFind is taken to mean the entry is absent, which is
            ' treated as version "0.000".
            If ServerRegisterFind("AG-TABLE_VERSION", False, "", False, Nothing, False) = True Then
                ' First time run add entry 0.000
                sVersion = "0.000"
            Else
                sVersion = Trim(curServerReg.Dtext1)
            End If

            ' This is a string comparison: "0.000" and "1.001" sort below "1.002" and continue,
            ' while "1.002" exits.
            If sVersion >= "1.002" Then Exit Sub

            'We make an assumption here the user has stopped the service
            Call ServerRegisterCommit("AG-TABLE_VERSION", 0, "1.002", "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)

            Dim buffer As String = ""
            Dim sSql As String = ""
            Dim aSql() As String = {""}
            Dim iString As Integer


            ' The version was already committed as 1.002 above, so this block runs at most once,
            ' even when the config key is missing or statements fail.
            buffer = curcon.Item(curcon.PrimaryIndex).EngineName

            If JetConfigFind("ALTERTABLES", buffer, "V641", "", sBuffer, True) = True Then Exit Sub

            Call LogMessage("Install_AlterTablesCheck", "Buffer =" & sBuffer)

            ' Statements are separated by LF, GO, CR. Blank chunks are skipped and later chunks
            ' still run.
            aSql = Split(sBuffer, vbLf & "GO" & vbCr)

            For iString = 0 To UBound(aSql)
                If StripCRLF(aSql(iString), True) <> "" Then
                    sSql = aSql(iString)
                    Try
                        ConnectExecuteIDbCommandPrimary(sSql, True)
                    Catch ex As Exception
                        ' Failed DROP statements are ignored silently; other failures raise a
                        ' warning and the loop goes on.
                        If InStr(UCase(sSql), "DROP ") = 0 Then
                            SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & sSql) 'WARNING_ERR
                        End If
                    End Try
                End If
            Next
        Catch ex As Exception
            SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & vbLf & sBuffer) 'WARNING_ERR
        End Try


    End Sub
    '---------------------------------------------------------------------------
    Public Function Install_ClientRegister(ByRef Filename As String, _
                                           ByRef ClientRegImportWindow As Boolean) As Boolean
        Dim sFile As String


        ' A blank or whitespace-only name falls back to LSENGINE.INI in the setup path.
        If Trim(Filename) = "" Then
            sFile = ec.SetupUpJetDBasePath & "LSENGINE.INI"
        Else
            sFile = Filename
        End If

        Install_ClientRegister = ImportToClientRegister(sFile, ClientRegImportWindow)

    End Function
    '-----------------------------------------------------------------------
    Public Function ImportToClientRegister(ByRef Filename As String, _
                                     ByRef ClientRegImportWindow As Boolean) As Boolean

        Dim InF As Short
        Dim OuF As Short
        Dim sBuf As String = ""
        Dim sNewFile As String
        Dim Group As String = ""
        Dim iPos As Short
        Dim bCopyTop As Boolean
        Dim KeyId As String = ""

        ' Reads the file line by line as [group] headers and key=value lines. It returns False on
        ' success, since nothing assigns the result, and True only from the error handler.
        On Error GoTo ErrorTrap

        InF = FreeFile()

        FileOpen(InF, Filename, OpenMode.Input)

        ' Unless the import-window flag is set, lines in the SERVER group are written to
        ' LsEngine.SRV instead of the client register.
        If ClientRegImportWindow = False Then
            sNewFile = ec.SetupUpJetDBasePath & "LsEngine.SRV"
            OuF = FreeFile()
            FileOpen(OuF, sNewFile, OpenMode.Output)
        End If

        bCopyTop = True
        Do Until EOF(InF)
            sBuf = LineInput(InF)

            sBuf = Trim(sBuf)
            If sBuf = "" Then Continue Do

            ' "[LS_DB]" sets Group to "LS_DB". "[]" fails the length check and is later skipped
            ' because it has no "=".
            If Left(sBuf, 1) = "[" And Right(sBuf, 1) = "]" And Len(sBuf) >= Len("[x]") Then
                Group = Mid(sBuf, 2, Len(sBuf) - 2)
                Continue Do
            End If

            iPos = InStr(sBuf, "=")
            ' iPos 0 means the line has no "=", and 1 means the key is empty; both lines are
            ' dropped.
            If iPos = 0 Or iPos = 1 Then Continue Do

            If ClientRegImportWindow = False And UCase(Group) = "SERVER" Then
                ' bCopyTop makes sure the "[SERVER]" header is written only once, before the first
                ' copied line.
                If bCopyTop = True Then
                    PrintLine(OuF, "[SERVER]")
                End If

                PrintLine(OuF, sBuf)
                bCopyTop = False
            Else
                KeyId = Left(sBuf, iPos - 1)

                If Group = "" Then
                    Call SystemWarning("LsInstall", "No Group defined for KeyID [" & KeyId & "] in ImportToClientRegister" & vbNewLine & "File " & Filename) 'WARNING_ERR
                    Continue Do
                End If

                ' Password keys in groups starting with "LS_" go through SecretCode before they
                ' are stored. ImportText receives the open file as well as the current line.
                If Left(Group, 3) = "LS_" And UCase(KeyId) = "PASSWORD" Then
                    'This is defensive
                    Call ClientSetData(Group, KeyId, SecretCode(ImportText(InF, sBuf)))
                Else
                    Call ClientSetData(Group, KeyId, ImportText(InF, sBuf))
                End If
            End If
        Loop

        FileClose(InF)

        If ClientRegImportWindow = False Then
            FileClose(OuF)
        End If

        ' Exits before the handler, leaving the default False.
        Exit Function

ErrorTrap:
        Call SystemWarning("LsInstall", "Can't import file to Client Register" & vbNewLine & _
                                        "File " & Filename & vbNewLine & _
                                        "Error" & CStr(Err.Number) & " " & Err.Description) 'WARNING_ERR
        ' A file number of 0 would close every open file, so only numbers that were handed out
        ' are closed.
        If InF <> 0 Then FileClose(InF)
        If OuF <> 0 Then FileClose(OuF)
        ' True signals the failure to Install_ClientRegister's caller.
        ImportToClientRegister = True
    End Function

    '-----------------------------------------------------------------------
    Public Function InstallSqlBatch(ByRef TableKey As String) As Boolean

        Dim buffer As String = ""
        Dim i As Short
        Dim sSql As String
        On Error GoTo ErrorTrap

        Dim SqlKey As String
        SqlKey = curcon.Item(curcon.PrimaryIndex).EngineName

        ' A missing CREATETABLES entry for this engine and key counts as a failure and returns
        ' True.
        If JetConfigFind("CREATETABLES", SqlKey, TableKey, "", buffer, True) = True Then
            SystemWarning("InstallSqlBatch", "Missing Config key CREATETABLES," + _
                          SqlKey + "," + TableKey) 'WARNING_ERR
            InstallSqlBatch = True
            Exit Function
        End If

        Call LogMessage("InstallSqlBatch", "Start " & TableKey & vbNewLine & "Buffer =" & buffer)

        Dim aSql() As String
        ' Batches are split on CR LF, GO, CR, which is a different separator from the alter
        ' script's.
        aSql = Split(buffer, vbNewLine & "GO" & vbCr)

        For i = 0 To UBound(aSql)
            ' The first blank chunk ends the batch, so any statements after it are not run.
            If StripCRLF(aSql(i), True) = "" Then Exit For
            sSql = aSql(i)
            Call LogMessage("InstallSqlBatch" & i + 1, sSql)

            ' Inline error handling lets each statement's error be inspected before the handler
            ' decides what to do.
            On Error Resume Next
            Err.Clear()
            Call ConnectExecuteIDbCommandPrimary(sSql, True)
            If Err.Number <> 0 Then
                ' Failed DROP statements are tolerated; any other failure jumps to the handler and
                ' stops the batch.
                If InStr(UCase(sSql), "DROP ") = 0 Then GoTo ErrorTrap
            End If

        Next

        Exit Function

ErrorTrap:
        ' True tells the create helpers, and through them Install_CreateMissingTables, to stop.
        InstallSqlBatch = True
        Call SystemError("Can't create SQL tables for " & TableKey, _
                                    "Permissions may be stopping the creation of these tables and views" & vbNewLine & _
                                    "Error=" & CStr(Err.Number) & " " & Err.Description & vbNewLine & vbNewLine & _
                                    sSql)


    End Function

    Public Function InstallCreate_asAG_SYSTEM() As Boolean

        ' The config key is the same as the table name.
        InstallCreate_asAG_SYSTEM = InstallSqlBatch("lasAG_SYSTEM")

    End Function

    Public Function InstallCreate_DICT() As Boolean

        On Error Resume Next

        ' Rebuilding over an existing dictionary needs confirmation unless the engine is running
        ' silently.
        If InstallDoesTableExist(curcon.PrimaryIndex, "lasAG_DICT_1") = True Then

            If ec.SilentRunning = False Then
                ' 292 is Yes/No with a question icon and the second button as default. Any answer
                ' but Yes exits with False, which Install_CreateMissingTables reads as success and
                ' moves on.
                If MsgBox(TranslateMes("@INSTALL_CLEAR%", "@DICTIONARY", Nothing, Nothing, Nothing, Nothing), 292, _
                            TranslateMes("@INSTALL_SV& &-", Nothing, Nothing, Nothing, Nothing, Nothing)) <> MsgBoxResult.Yes Then
                    Exit Function
                End If
            End If
        End If
        ' One config key, "lasAG_DICT", covers both dictionary tables.
        InstallCreate_DICT = InstallSqlBatch("lasAG_DICT")

    End Function
    Public Function InstallCreate_BLOB() As Boolean

        InstallCreate_BLOB = InstallSqlBatch(LS_BLOB_TABLENAME)

    End Function
    Public Function InstallCreate_HTREE() As Boolean

        InstallCreate_HTREE = InstallSqlBatch("lasAG_HTREE")

    End Function

    Public Function InstallCreate_RD() As Boolean

        ' The batch key "lasAG_RD" is not the same as the table name "lasAG_RDSTATE" used in the
        ' existence checks.
        InstallCreate_RD = InstallSqlBatch("lasAG_RD")

    End Function

    Public Function InstallClientRegisterIfRequired() As Boolean
        ' Stamps the register with the install date and time, and always returns False.
        Call ClientSetData("LS_SYS", "Installed", "Yes " & DateString & " " & TimeString)
        InstallClientRegisterIfRequired = False
    End Function


End Class

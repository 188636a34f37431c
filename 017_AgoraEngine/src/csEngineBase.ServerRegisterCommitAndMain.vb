' Maintains rows of the lasAG_SYSTEM table and runs the engine's startup sequence. Each row is
' keyed by KEY_ID and holds DAT_LONG plus text columns. Deletes and commits build SQL text with
' Scp-escaped values, pass it through sql_TableSchemaResolve and execute it on the command of
' _ServerRegDb. Each write returns False on success and True on failure, retrying itself up to
' three times before logging an error. Readers are walked with ServerRegisterMoveNext, which
' copies one row at a time into the shared curServerReg record until it sets Eof and closes the
' reader. Deletes and commits set curServerReg.Eof first, so after any write the shared record
' reads as ended.
Option Strict Off
Option Explicit On

Imports System
Imports System.Security.Cryptography
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices

Friend Partial Class csEngineBase
    Inherits csEngineBaseGlobals

    '
    '  Server Registry
    '
    ' ---------------
    ' delete a server register
    ' ---------------
    Public Function ServerRegisterDeleteExtended _
	   (ByRef KeyID As String, _
	    ByRef TypeNumber As LS_SERVER_REG_SEARCH, ByRef SearchNumber As Integer, _
	    ByRef TypeText1 As LS_SERVER_REG_SEARCH, ByRef SearchText1 As String, _
	    ByRef TypeText2 As LS_SERVER_REG_SEARCH, ByRef SearchText2 As String, _
	    ByRef TypeText3 As LS_SERVER_REG_SEARCH, ByRef SearchText3 As String, _
	    Optional ByVal RecursiveCall As Boolean = False) As Boolean

        ' Returns False when the DELETE runs and True when it fails; each filter whose type is
        ' IS_NONE is left out, and the others are ANDed onto the key condition.
        Dim qrys As String = ""
        Dim sqlError As String
        Dim sqlErrorNumber As Integer

        ' Marks the shared current record as ended, so an earlier read is not taken as still
        ' current after rows may have gone.
        curServerReg.Eof = True

        Try

            ' A trailing * turns the key into a prefix match: 'ABC*' becomes KEY_ID LIKE ('ABC%'),
            ' and a bare '*' becomes LIKE ('%'), matching every key. The test looks at the
            ' untrimmed key, while the prefix is cut from the trimmed one.
            If Right(KeyID, 1) = "*" Then
                qrys = "DELETE FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & _
                       Scp(Left$(KeyID.Trim, Len(KeyID.Trim) - 1)) & "%' )"
            Else
                qrys = "DELETE FROM lasAG_SYSTEM WHERE KEY_ID ='" & _
                       Scp(KeyID.Trim) & "'"
            End If

            Select Case TypeNumber
                Case LS_SERVER_REG_SEARCH.IS_NONE
                ' The operator text comes from ServerRegisterComparisationType, and the number is
                ' appended unquoted as a numeric literal.
                Case Else : qrys = qrys & " AND DAT_LONG " & _
                                   ServerRegisterComparisationType(TypeNumber) & _
                                   SearchNumber
            End Select

            Select Case TypeText1
                Case LS_SERVER_REG_SEARCH.IS_NONE
                ' Text values are right-trimmed and escaped with Scp before quoting; only the
                ' first three text columns can be filtered here.
                Case Else : qrys = qrys & " AND DAT_TEXT1 " & _
                                   ServerRegisterComparisationType(TypeText1) & _
                                   "'" & Scp(RTrim(SearchText1)) & "'"
            End Select

            Select Case TypeText2
                Case LS_SERVER_REG_SEARCH.IS_NONE
                Case Else : qrys = qrys & " AND DAT_TEXT2 " & _
                                   ServerRegisterComparisationType(TypeText2) & _
                                   "'" & Scp(RTrim(SearchText2)) & "'"
            End Select

            Select Case TypeText3
                Case LS_SERVER_REG_SEARCH.IS_NONE
                Case Else : qrys = qrys & " AND DAT_TEXT3 " & _
                                   ServerRegisterComparisationType(TypeText3) & _
                                   "'" & Scp(RTrim(SearchText3)) & "'"
            End Select

            ' The finished statement goes through schema resolution before it runs on the register
            ' database command.
            sql_TableSchemaResolve(qrys)
            sql_IDbCommandExecute(_ServerRegDb.IDbCommand, qrys)

            ServerRegisterDeleteExtended = False

        Catch ex As Exception

            'Obscure error with hard to reproduce situation

            If RecursiveCall Then
                ' A nested retry reports failure straight back without logging, leaving the outer
                ' call to count attempts and report.
                ServerRegisterDeleteExtended = True
                Exit Function
            End If

            sqlError = ex.Message
            sqlErrorNumber = ConnectionGetSQLErrorNumber(ex)

            If Not RecursiveCall Then
                ' Up to three nested attempts, each logged as a warning first; the first one that
                ' succeeds ends the call with False. Pauses after failed attempts grow 100, 200,
                ' then 300 ms.
                For reTry As Integer = 1 To 3 'Try 3 times

                    LogEvent("ServerRegisterDeleteExtended", "ReTry(" & reTry & ") " & sqlErrorNumber & " " & sqlError & vbLf & vbLf & qrys, LS_LOG_CATEGORY.IS_WARNING)


                    If Not ServerRegisterDeleteExtended(KeyID, TypeNumber, SearchNumber, _
                                                            TypeText1, SearchText1, _
                                                            TypeText2, SearchText2, _
                                                                            TypeText3, SearchText3, True) Then

                        ServerRegisterDeleteExtended = False

                        Exit Function
                    End If

                    System.GC.Collect()  'This forces garbage collection which releases unused objects

                    System.Threading.Thread.Sleep(reTry * 100)

                Next
            End If

            ' Reached only after all three retries failed: the error is logged, handed to
            ' ConnectionFailureCheck and reported as True.
            LogEvent("ServerRegisterDeleteExtended", sqlErrorNumber & " " & sqlError & vbLf & vbLf & qrys, LS_LOG_CATEGORY.IS_ERROR)

            ConnectionFailureCheck(sqlErrorNumber, sqlError, True, qrys)

            ServerRegisterDeleteExtended = True

        End Try

    End Function
    ''' <summary>
    ''' Deletes by key alone, with the same trailing-* prefix rule, False-on-success result and
    ''' three-try retry as ServerRegisterDeleteExtended.
    ''' </summary>
    Public Function ServerRegisterDelete(ByVal KeyID As String, Optional ByVal RecursiveCall As Boolean = False) As Boolean
        Dim qrys As String = ""
        Dim sqlError As String
        Dim sqlErrorNumber As Integer

        curServerReg.Eof = True

        Try
            Select Case True
                Case Right$(KeyID, 1) = "*"
                    qrys = "DELETE FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & _
                     Scp(Left$(KeyID.Trim, Len(KeyID.Trim) - 1)) & "%' )"
                Case Else
                    qrys = "DELETE FROM lasAG_SYSTEM WHERE KEY_ID ='" & _
                    Scp(KeyID.Trim) & "'"
            End Select

            sql_TableSchemaResolve(qrys)

            sql_IDbCommandExecute(_ServerRegDb.IDbCommand, qrys)

            Return False

        Catch ex As Exception

            'Obscure error with hard to reproduce situation

            If RecursiveCall Then
                Return True
            End If

            sqlError = ex.Message
            sqlErrorNumber = ConnectionGetSQLErrorNumber(ex)

            If Not RecursiveCall Then
                ' Same retry scheme: a nested call with RecursiveCall True, delays of 100, 200 and
                ' 300 ms, and success on the first attempt that returns False.
                For reTry As Integer = 1 To 3 'Try 3 times

                    LogEvent("ServerRegisterDelete", "ReTry(" & reTry & ") " & sqlErrorNumber & " " & sqlError & vbLf & vbLf & qrys, LS_LOG_CATEGORY.IS_WARNING)


                    If Not ServerRegisterDelete(KeyID, True) Then
                        Return False
                    End If

                    System.GC.Collect()  'This forces garbage collection which releases unused objects

                    System.Threading.Thread.Sleep(reTry * 100)

                Next
            End If

            LogEvent("ServerRegisterDelete", sqlErrorNumber & " " & sqlError & vbLf & vbLf & qrys, LS_LOG_CATEGORY.IS_ERROR)

            ConnectionFailureCheck(sqlErrorNumber, sqlError, True, qrys)

            Return True
        End Try

    End Function
    ' -------------------
    ' insert or update a register
    ' return true if error
    ' -------------------
    Public Function ServerRegisterCommit(ByRef KeyID As String, ByRef n1 As Integer, ByRef d1 As String, Optional ByRef d2 As String = "", Optional ByRef d3 As String = "", Optional ByRef d4 As String = "", Optional ByRef DontShowErrors As Boolean = False, Optional ByVal Mode As LS_SERVER_REG_COMMIT = LS_SERVER_REG_COMMIT.IS_AUTO, Optional ByVal RecursiveCall As Boolean = False) As Boolean
        ' Decides between INSERT and UPDATE, then writes the key with n1 and d1 to d4; the result
        ' starts as True, so every early exit reports failure until the write completes.
        Dim qrys As String = ""
        Dim IsLog As Boolean
        Dim ModeReal As LS_SERVER_REG_COMMIT
        Dim sqlError As String
        Dim sqlErrorNumber As Integer

        ServerRegisterCommit = True

        ' Keys starting with LE_USER_REG_LOG_FILE_TAG are log entries: their warnings are
        ' suppressed, and a failed write returns True at once without retries.
        IsLog = (Left$(KeyID, Len(LE_USER_REG_LOG_FILE_TAG)) = LE_USER_REG_LOG_FILE_TAG)

        'New EOF YesNo
        curServerReg.Eof = True

        ' The limits of 80 for the key, 100 for d1 and 40 for d2 to d4 only raise a warning; the
        ' write still goes ahead with the full values.
        If Len(KeyID.Trim) > 80 Then
            If Not IsLog Then SystemWarning("ServerRegisterCommit", "KeyID is too long in oServer.SetData [" & KeyID & "]")

        End If

        If Len(RTrim(d1)) > 100 Or Len(RTrim(d2)) > 40 Or Len(RTrim(d3)) > 40 Or Len(RTrim(d4)) > 40 Then
            If Not IsLog Then SystemWarning("ServerRegisterCommit", "Data is too long in oServer.SetData [" & KeyID & "] len data1=" & Len(RTrim((d1))))
        End If

        'Commit
        If KeyID.Trim = "" Then
            ' A blank key stops here with the default True result, before any SQL is run.
            If Not IsLog Then SystemWarning("ServerRegisterCommit", "oServer.SetData KeyID is blank!!")
            Exit Function
        End If

        Try

            ModeReal = LS_SERVER_REG_COMMIT.IS_AUTO

            Select Case Mode
                Case LS_SERVER_REG_COMMIT.IS_AUTO
                    ' AUTO probes for the key with a SELECT on the shared commit reader, which is
                    ' closed before reuse and right after the first Read. A row found means
                    ' UPDATE, and none found means INSERT.
                    ServerRegisterClose(_ServerRegisterCommitDR)
                    qrys = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID = '" & _
                           Scp(KeyID.Trim) & "'"
                    ServerRegisterOpenDataReader(_ServerRegisterCommitDR, qrys)
                    If Not _ServerRegisterCommitDR.Read Then ModeReal = LS_SERVER_REG_COMMIT.IS_INSERT Else ModeReal = LS_SERVER_REG_COMMIT.IS_UPDATE
                    ServerRegisterClose(_ServerRegisterCommitDR)
                Case LS_SERVER_REG_COMMIT.IS_INSERT
                    ModeReal = LS_SERVER_REG_COMMIT.IS_INSERT
                Case LS_SERVER_REG_COMMIT.IS_UPDATE
                    ModeReal = LS_SERVER_REG_COMMIT.IS_UPDATE
                ' Any other mode value falls back to INSERT.
                Case Else
                    ModeReal = LS_SERVER_REG_COMMIT.IS_INSERT
            End Select

            Select Case ModeReal
                Case LS_SERVER_REG_COMMIT.IS_INSERT
                    ' The INSERT gives no column list, so the values must follow the table's
                    ' column order: key, DAT_LONG, then four text columns.
                    qrys = "INSERT INTO lasAG_SYSTEM VALUES('" & _
                           Scp(KeyID.Trim) & "'," & n1 & ",'" & _
                           Scp(RTrim(d1)) & "','" & _
                           Scp(RTrim(d2)) & "','" & _
                           Scp(RTrim(d3)) & "','" & _
                           Scp(RTrim(d4)) & "' )"

                Case LS_SERVER_REG_COMMIT.IS_UPDATE
                    qrys = "UPDATE lasAG_SYSTEM SET DAT_LONG=" & n1 & _
                           ",DAT_TEXT1='" & Scp((RTrim(d1))) & _
                           "',DAT_TEXT2='" & Scp((RTrim(d2))) & _
                           "',DAT_TEXT3='" & Scp((RTrim(d3))) & _
                           "',DAT_TEXT4='" & Scp((RTrim(d4))) & _
                           "' WHERE KEY_ID='" & Scp(KeyID.Trim) & "'"
            End Select

            sql_TableSchemaResolve(qrys)
            If ModeReal = LS_SERVER_REG_COMMIT.IS_INSERT Then
                sql_IDbCommandExecute(_ServerRegDb.IDbCommand, qrys)
            Else
                sql_IDbCommandExecute(_ServerRegDb.IDbCommand, qrys)
            End If

            ServerRegisterCommit = False

        Catch ex As Exception

            sqlError = ex.Message
            sqlErrorNumber = ConnectionGetSQLErrorNumber(ex)

            'Make sure the data reader was cleared up, if this is a top level call
            ServerRegisterClose(_ServerRegisterCommitDR)

            'If this in a log file event, don't display error message
            If IsLog Then
                ServerRegisterCommit = True

                Exit Function
            End If

            ' Nested attempts report failure with True so that the outer loop decides whether to
            ' try again.
            If RecursiveCall Then
                ServerRegisterCommit = True

                Exit Function
            End If

            'For general use, this prevents obscure, hard to pinpoint errors which
            'sometimes arise for no reason. We try again three times.

            If Not RecursiveCall Then
                ' Each nested attempt repeats with the caller's Mode, so AUTO probes for the key
                ' again; unlike the deletes, these attempts are not logged as warnings.
                For reTry As Integer = 1 To 3 'Try 3 times


                    If Not ServerRegisterCommit(KeyID, n1, d1, d2, d3, d4, DontShowErrors, Mode, True) Then

                        ServerRegisterCommit = False

                        Exit Function
                    End If

                    System.GC.Collect()  'This forces garbage collection which releases unused objects

                    System.Threading.Thread.Sleep(reTry * 100)

                Next
            End If

            LogEvent("ServerRegisterCommit", sqlErrorNumber & " " & sqlError & vbLf & vbLf & qrys, LS_LOG_CATEGORY.IS_ERROR)


            ConnectionFailureCheck(sqlErrorNumber, sqlError, True, qrys)

            ' With DontShowErrors the failure is already logged and checked, and the function
            ' exits with its initial True result and no message.
            If DontShowErrors Then
                Exit Function
            End If

            If Not IsLog Then
                SystemWarning("ServerRegisterCommit", "Can't update server register in ServerRegisterCommit " & KeyID & vbLf & "Error=" & sqlErrorNumber & " " & sqlError & vbLf & "This can happen if the Database Server is not responding" & vbLf & "or the connection does not update permissions to the lasAG_* tables." & vbLf & qrys)
            End If
            ServerRegisterCommit = True

        End Try

    End Function
    ''' <summary>
    ''' Treats a closed reader as end of data; any exception, such as calling IsClosed on a reader
    ''' that is Nothing, also counts as end.
    ''' </summary>
    Public Function ServerRegisterEof(ByRef lcDR As System.Data.IDataReader) As Boolean
        Try

            Return (lcDR.IsClosed())
        Catch
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Advancing means reading the next row into curServerReg, so callers check curServerReg.Eof
    ''' afterwards.
    ''' </summary>
    Public Sub ServerRegisterMoveNext(ByRef lcDR As System.Data.IDataReader)
        ServerRegisterTransferData(lcDR)
    End Sub
    ''' <summary>
    ''' Closes an open reader and ignores any error from doing so; the variable itself is not set to
    ''' Nothing.
    ''' </summary>
    Public Sub ServerRegisterClose(ByRef lcDR As System.Data.IDataReader)
        Try
            If lcDR IsNot Nothing AndAlso Not lcDR.IsClosed Then

                lcDR.Close()

            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Ending a search only closes its reader.
    ''' </summary>
    Public Sub ServerRegisterExitFind(ByRef lcDR As System.Data.IDataReader)
        ServerRegisterClose(lcDR)
    End Sub
    Public Sub ServerRegisterTransferData(ByRef lcDR As System.Data.IDataReader)


        Dim sngTemp As String
        ' Every field is reset first, so a failed read leaves an empty record with Eof True rather
        ' than the previous row.
        curServerReg.Eof = True
        ' Values returned from the server
        curServerReg.KeyID = ""
        curServerReg.Dlong = 0
        curServerReg.Dtext1 = ""
        curServerReg.Dtext2 = ""
        curServerReg.Dtext3 = ""
        curServerReg.Dtext4 = ""
        curServerReg.ErrorOccured = False

        If lcDR.Read Then
            curServerReg.Eof = False
            ' Columns are read by position, matching SELECT * order: 0 is the key, 1 is DAT_LONG,
            ' and 2 to 5 are the text columns. Only the key is right-trimmed, DBNull texts stay
            ' empty strings, and column 1 has no null check.
            sngTemp = lcDR.Item(0)
            curServerReg.KeyID = RTrim(sngTemp)
            curServerReg.Dlong = lcDR.Item(1)
            If Not IsDBNull(lcDR.Item(2)) Then
                sngTemp = lcDR.Item(2)
                curServerReg.Dtext1 = sngTemp
            End If
            If Not IsDBNull(lcDR.Item(3)) Then
                sngTemp = lcDR.Item(3)
                curServerReg.Dtext2 = sngTemp
            End If
            If Not IsDBNull(lcDR.Item(4)) Then
                sngTemp = lcDR.Item(4)
                curServerReg.Dtext3 = sngTemp
            End If
            If Not IsDBNull(lcDR.Item(5)) Then
                sngTemp = lcDR.Item(5)
                curServerReg.Dtext4 = sngTemp
            End If
        Else
            ' At end of data the reader closes itself, so callers need not close it after a full
            ' walk.
            ServerRegisterClose(lcDR)
            curServerReg.Eof = True
        End If

    End Sub

    '
    '  Startup
    '

    ' ---------------
    ' This is the first function executed inside the LSEN_SRV.EXE program
    ' ---------------
    Public Sub Main()
        Dim item As String = ""

        ' Order of startup: engine context, cleared install flag, language, then the install check
        ' before any defaults are set.
        ec.Initialize()

        ec.InstallNotComplete = False

        Lang.Initialize()

        ' A True result from RegFind lets startup continue. Otherwise, when IsYes judges the
        ' InstallMode value as yes, the install is marked incomplete and startup stops before
        ' SystemDefaultsSet and LangDefaultsSet.
        If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "InstallMode", item) Then

        ElseIf IsYes(item) Then 'This means the intstallation is not complete....

            ec.InstallNotComplete = True

            Exit Sub

        End If

        SystemDefaultsSet()

        LangDefaultsSet()

    End Sub

End Class

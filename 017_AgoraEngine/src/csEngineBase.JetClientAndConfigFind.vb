' Reads and writes a client settings register, a configuration table and a language dictionary
' over one shared connection held in jet.db, which is opened on demand. Each data method calls
' JetEngineDatabaseOpen first when jet.IsOpen is False and stops if that fails. Nearly every
' method returns True for failure and False for success. Register rows are keyed by group and key
' ID; JetClientFindGroup opens the shared _JetClientDR reader and loads the first row into fields,
' MoveNext loads each later row, and the Group, KeyID and Dtext getters return the current row.
' Translation lookups cache the last code, text and language index so that a repeated request
' skips the query.
Option Strict Off
Option Explicit On


Imports System.Threading.Thread
Imports System.Diagnostics.Process
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Imports System.Text.RegularExpressions
Imports System.IO

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    'NOTES
    'database      : "*the code will dynamically substitute this with the cached name if the setting file has been read
    'system        : "*the code will dynamically substitute this with the Ccode object name if the setting file has been read
    'table         : "*the code will dynamically substitute this with the cached name if the setting file has been read
    'field         : Names can be anything but must not contain these 3 characters
    'Value         : These characters are significant in value and carried across  ' $ ' are translated to  quotes in engine




    Function JetEngineDatabaseOpen() As Boolean 'TRUE=ERROR
        ' Returns False when the connection is already open or the open succeeds, and True when
        ' the caller must stop. The order is install checks, then EngineDatabaseInitialize, then a
        ' write probe of the settings file, then the open retries, then the backup merge. Only
        ' after all of these is jet.IsOpen set, so the guard at the top short-circuits only after
        ' a complete open.
        Dim DBLocal As String
        Dim Err As Exception

        Try
            If jet.IsOpen Then Return False
            ' already running do not attempt to open or ask for database

            DBLocal = ""

            ' A low-level install in progress always fails the open, and it shows no message.
            If ec.LowLevelInstallInProgress Then Return True

            ' An incomplete install outside install mode fails every call. The reboot prompt
            ' appears only once, because jet.RebootMessageDone is latched, and not at all when
            ' ec.SilentRunning is set.
            If ec.InstallNotComplete And Not ec.InstallMode Then
                If jet.RebootMessageDone = False Then
                    jet.RebootMessageDone = True
                    If Not ec.SilentRunning Then
                        Beep()
                        MsgBox("Please reboot before using Vision", MsgBoxStyle.Critical, "Vision")
                    End If
                End If
                Return True
            End If

            EngineDatabaseInitialize()

            ' cancel was selected on file dialog. if Windows a dialog is not used so keep trying
            ' before even attempting JET is installed to do a file system fix up to check for access write
            If IsMONO() Then GoTo skippedJETFix
            ' This probe opens the file for shared binary write only to test permissions; nothing
            ' is written. It is skipped under Mono and when the file does not exist yet.
            If FileExistsCheck(jet.AccessFileName) = csEngineConstants.LS_LIBRARY.FILE_EXISTS Then
                Dim Filenum As Integer = FreeFile()
                Try
                    FileOpen(Filenum, jet.AccessFileName, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
                Catch ex As Exception
                    DBLocal = ex.Message
                    ' The exception text is logged together with the Windows user name and the
                    ' file path, so the permission problem can be traced without the dialog.
                    LogEvent("JetEngineDatabaseOpen", DBLocal & vbLf & "Can't open client settings database, most likey permissions problem." & vbLf & "Read Write Access is required for user " & WindowsGetUserName() & " to the directory" & vbLf & jet.AccessFileName, LS_LOG_CATEGORY.IS_WARNING)
                    If Not ec.SilentRunning Then
                        Beep()
                        Beep()
                        ' Information.Err is written out in full because the local exception
                        ' variable named Err hides the Visual Basic Err object inside this method.
                        MsgBox("The Windows user name " & WindowsGetUserName() & " does not have write permissions to the required files or directories." & vbLf & "Please correct the permissions on this directory and file using admin rights." & vbLf & jet.AccessFileName & vbLf & vbLf & Information.Err.Number & " " & Information.Err.Description, MsgBoxStyle.Critical, "Sorry, must abort program")
                    End If
                    ' The file number from FreeFile is released on both the failure path and the
                    ' success path.
                    FileClose(Filenum)
                    Return True
                End Try
                FileClose(Filenum)
            End If
skippedJETFix:

            ' not a daisey chain recursive call
            ' keep trying 4 times in case of an drive missing exception e.g. USB removal
            Dim RetryCount As Integer = 0
            ' This allows at most four attempts, with RetryCount going from 1 to 4.
            ' JetEngineDatabaseOpenOnly returning False means the open worked. After a failed
            ' attempt, a True result from the folder browse abandons the open, and so does a
            ' fourth failed attempt.
            While RetryCount <= 3
                RetryCount += 1
                If Not JetEngineDatabaseOpenOnly() Then
                    Exit While
                ElseIf EngineDatabaseBrowseForDir(False) OrElse RetryCount > 3 Then
                    Return True
                End If
            End While
            ' A leftover .bak copy beside the settings file is merged by JetMergeBackup before the
            ' connection is marked open.
            If FileExistsCheck(jet.AccessFileName & ".bak") = csEngineConstants.LS_LIBRARY.FILE_EXISTS _
                Then JetMergeBackup()

            ' The connection is marked open from this point, so later data calls no longer try to
            ' reopen it.
            jet.IsOpen = True

            ' The client register is installed here when it is missing, right after the open, so
            ' that later register reads find it.
            If ClientRegisterNotInstalled() Then InstallClientRegisterIfRequired()

            Return False


        Catch Err
            ' Any exception leaves jet.IsOpen False, so the next data call attempts the whole open
            ' sequence again.
            SystemError("Can't open client settings database in JetEngineDatabaseOpen", "File=" & jet.AccessFileName & vbLf & "Error=" & Err.Message)
            jet.IsOpen = False
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Looks up Code, trimmed and upper-cased, and returns its text through Text. It returns True
    ''' when the key is missing, when the chosen column is empty or on error. Item 2 is the base
    ''' text and item ec.Translation + 2 is the selected language, so Translation 3 reads item 5. An
    ''' index above 15 reads item 2.
    ''' </summary>
    Function JetTranslateGetRecord(ByVal Code As String, ByRef Text As String) As Boolean
        Dim SQL As String
        Dim TextCheck As String
        Dim p1 As Short

        Dim EmbeddedPositionV As Integer
        Dim EmbeddedPositionQA As Integer
        Dim EmbeddedPositionQueryAnalysis As Integer

        Dim Err As Exception

        ' The cache key holds both the normalised code and ec.Translation, so changing the
        ' language forces a new query. A hit always returns False, even when the cached text came
        ' from the fallback path.
        If _LanguageLastCode = Code.Trim.ToUpper And _LanguageLastTransIndex = ec.Translation Then
            Text = _LanguageLastText
            Return False
        End If
        Try
            ' The reader from the previous lookup is closed before the shared field is reused.
            sql_IDataReaderClose(_JetLangDictDR)
            SQL = "SELECT * FROM [##Language##] WHERE [##Code##]='" & sql_Quote(Code.Trim.ToUpper()) & "'"

            _JetLangDictDR = sql_IDataReaderOpen(jet.db.IdbConnection, sql_StoreFilter(SQL))

            ' A missing key yields "!!" followed by the raw code. It returns before the cache
            ' update, so the same missing key is queried again on every call.
            If Not _JetLangDictDR.Read Then
                ' language not found
                Text = "!!" & Code
                If ec.LanguageDebug <> 0 AndAlso ec.LanguageDebugShutup = 0 AndAlso Not ec.SilentRunning Then
                    Beep()
                    ' Choosing Cancel sets ec.LanguageDebugShutup, which stops the prompt for
                    ' every later missing key.
                    If MsgBox("Translation key not found" & vbLf & _
                               "Key='" & Code & "'", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Language Check") _
                           = MsgBoxResult.Cancel Then ec.LanguageDebugShutup = True
                End If
                If ec.Logging Then LogMessage("*LANGUAGE", "Key not found " & Code)
                Return True
            End If

            If ec.Translation <= 15 Then
                Text = _JetLangDictDR.Item(ec.Translation + 2).ToString
            Else
                Text = _JetLangDictDR.Item(2).ToString
            End If
            ' An empty or null translation falls back to column 2 and returns True. In debug
            ' mode the text becomes "??" followed by the trimmed code.
            If Text = "" And Not ec.Translation = LS_LANGUAGE.ENGLISH Then
                Text = _JetLangDictDR.Item(2).ToString
                If ec.LanguageDebug Then Text = "??" & Code.Trim
                If ec.Logging Then LogMessage("*LANGUAGE", "Translation not found for [" & Code & "]")
                JetTranslateGetRecord = True
            Else
                ' Debug mode replaces the text with a marker built from the code and its
                ' placeholders. For example, code "ab" with text containing %%1 and %%3 becomes
                ' "*ab P1='%%1' P3='%%3'".
                If ec.LanguageDebug Then
                    TextCheck = "*" & Trim(Code)
                    If InStr(Text, "%%1") Then TextCheck = TextCheck & " P1='%%1'"
                    If InStr(Text, "%%2") Then TextCheck = TextCheck & " P2='%%2'"
                    If InStr(Text, "%%3") Then TextCheck = TextCheck & " P3='%%3'"
                    If InStr(Text, "%%4") Then TextCheck = TextCheck & " P4='%%4'"
                    If InStr(Text, "%%5") Then TextCheck = TextCheck & " P5='%%5'"
                    Text = TextCheck

                End If
                ' The result is only assigned here; execution continues through branding and
                ' caching before the function exits.
                JetTranslateGetRecord = False
            End If

            'All rest of exit points should call finish

            With ec
                'Apply the Front End Specific customzation rules

                If .Branding.Enabled Then
                    'If the search string is present, replace it with the customization
                    If .Branding.NewName.Count Then
                        ' Each branding rule whose Like pattern matches the whole current text
                        ' replaces every occurrence of its ReplaceStr. The rules run in collection
                        ' order from item 1, so a later rule sees the output of earlier ones.
                        For p1 = 1 To .Branding.NewName.Count
                            With .Branding.NewName.Item(p1)
                                If Text Like .Pattern Then
                                    Text = Replace(Text, .ReplaceStr, .ReplaceWith)
                                End If
                            End With
                        Next
                    End If

                    'Some strings seem to hard code Vision in the language table
                    ' includes Vision on all languages

                    If Not .Branding.Name = "" Then

                        ' The first occurrence decides the outcome. If it starts the text or
                        ' follows a space, every occurrence is replaced. Otherwise none is; for
                        ' example, "MyVision and Vision" is left unchanged because the first match
                        ' follows "y".
                        If InStr(Text, "Vision") Then
                            EmbeddedPositionV = InStr(Text, "Vision")
                            If EmbeddedPositionV > 1 Then
                                If Not Mid(Text, EmbeddedPositionV - 1, 1) = " " Then GoTo DoneBranding
                                Text = Replace(Text, "Vision", .Branding.Name)
                            Else
                                Text = Replace(Text, "Vision", .Branding.Name)
                            End If
                        End If
DoneBranding:
                        ' "Q&A" follows the same first-occurrence rule as "Vision"; the GoTo skips
                        ' only this replacement and moves on to the next phrase.
                        If InStr(Text, "Q&A") Then
                            EmbeddedPositionQA = InStr(Text, "Q&A")
                            If EmbeddedPositionQA > 1 Then
                                If Not Mid(Text, EmbeddedPositionQA - 1, 1) = " " Then GoTo DoneQuAndA
                                Text = Replace(Text, "Q&A", .Branding.Name)
                            Else
                                Text = Replace(Text, "Q&A", .Branding.Name)
                            End If
                        End If
DoneQuAndA:
                        If InStr(Text, "Query & Analysis") Then
                            EmbeddedPositionQueryAnalysis = InStr(Text, "Query & Analysis")
                            If EmbeddedPositionQueryAnalysis > 1 Then
                                ' For this phrase the skip jumps to DoneBrandingQA, outside the
                                ' With block, and the caching below still runs.
                                If Not Mid(Text, EmbeddedPositionQueryAnalysis - 1, 1) = " " Then GoTo DoneBrandingQA
                                Text = Replace(Text, "Query & Analysis", .Branding.Name)
                            Else
                                Text = Replace(Text, "Query & Analysis", .Branding.Name)
                            End If
                        End If
                    End If
                End If
            End With

DoneBrandingQA:
            ' The cache stores the final text after branding, so a cache hit returns
            ' already-branded text.
            _LanguageLastCode = Code.Trim.ToUpper
            _LanguageLastText = Text
            _LanguageLastTransIndex = ec.Translation

            sql_IDataReaderClose(_JetLangDictDR)

        Catch Err

            ' On error the reader is closed and the cache is left unchanged, so the previous entry
            ' stays valid.
            sql_IDataReaderClose(_JetLangDictDR)
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message)
            Return True
        End Try
    End Function


    ''' <summary>
    ''' Returns the DText of one trimmed Group and KeyID pair in Value, with trailing spaces
    ''' removed. A matching row returns False even when its value is null, in which case Value is
    ''' "". No match or an error returns True with Value empty.
    ''' </summary>
    Function JetClientFind(ByVal Group As String, ByVal KeyID As String, ByRef Value As String) As Boolean

        Dim SQL As String
        Dim Err As Exception
        Try
            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Value = ""
                    Return True
                End If
            End If

            SQL = "SELECT [##DText##] FROM [##Register##] WHERE [##Group##]='" & sql_Quote(Group.Trim) & "' AND [##KeyID##] ='" & sql_Quote(KeyID.Trim) & "'"
            _JetClientDR = sql_IDataReaderOpen(jet.db.IdbConnection, sql_StoreFilter(SQL))
            ' Only the first matching row is read, and the shared reader is closed on both
            ' branches.
            If _JetClientDR.Read Then
                If IsDBNull(_JetClientDR.Item(0)) Then
                    Value = ""
                Else
                    Value = RTrim(_JetClientDR.Item(0))
                End If
                sql_IDataReaderClose(_JetClientDR)
                Return False
            Else
                Value = ""
                sql_IDataReaderClose(_JetClientDR)
                Return True
            End If

        Catch Err
            sql_IDataReaderClose(_JetClientDR)
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message)
            Value = ""
            Return True
        End Try
    End Function


#Region "Client Find by Group return"

    ''' <summary>
    ''' Starts a walk over register rows, sorted by group and then key ID, and loads the first row.
    ''' Passing exactly "&lt;ALL&gt;" (compared untrimmed) selects every group. It returns True when
    ''' no row exists or on error.
    ''' </summary>
    Function JetClientFindGroup(ByVal Group As String) As Boolean
        Dim FullSQL As String = "", Err As Exception
        Try
            ' The result defaults to True, so both the early Exit Function and the Catch path
            ' report failure.
            JetClientFindGroup = True
            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Exit Function
                End If
            End If

            FullSQL = "SELECT [##Group##],[##KeyID##],[##DText##] FROM [##Register##]"
            If Group <> "<ALL>" Then
                FullSQL &= " WHERE [##Group##]='" & sql_Quote(Group.Trim) & "'"
            End If

            ' ORDER BY 1,2 sorts by the first two selected columns, which are group and then key
            ' ID.
            FullSQL = sql_StoreFilter(FullSQL & " ORDER BY 1,2")
            sql_IDataReaderClose(_JetClientDR)
            _JetClientDR = sql_IDataReaderOpen(jet.db.IdbConnection, FullSQL)
            Return JetClientTransfer()

        Catch Err
            sql_IDataReaderClose(_JetClientDR)
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & FullSQL)
        End Try


    End Function


    ''' <summary>
    ''' The end of the walk is signalled by the reader being closed, which JetClientTransfer does
    ''' after the last row. If the reader field was never opened, the exception path also reports
    ''' the end.
    ''' </summary>
    Function JetClientFindGroupEof() As Boolean
        Try
            Return _JetClientDR.IsClosed
        Catch
            Return True
        End Try

    End Function

    ''' <summary>
    ''' The result is discarded, so callers test JetClientFindGroupEof after each move.
    ''' </summary>
    Sub JetClientFindGroupMoveNext()
        JetClientTransfer()
    End Sub
    ''' <summary>
    ''' Clears the three current-row fields, then reads the next row. It returns False with a row
    ''' loaded, or closes the reader and returns True at the end. Group and key ID are
    ''' right-trimmed, but DText is kept as stored.
    ''' </summary>
    Function JetClientTransfer() As Boolean
        _JetClientGroup = ""
        _JetClientKeyID = ""
        _JetClientValue = ""
        If _JetClientDR.Read Then

            _JetClientGroup = RTrim(_JetClientDR.Item(0))
            _JetClientKeyID = RTrim(_JetClientDR.Item(1))
            If Not IsDBNull(_JetClientDR.Item(2)) Then _JetClientValue = _JetClientDR.Item(2)
            Return False
        End If
        sql_IDataReaderClose(_JetClientDR)
        Return True
    End Function

    ''' <summary>
    ''' These getters return the row loaded last; after the end of the walk they return empty
    ''' strings.
    ''' </summary>
    Function JetClientFindGroupGroup() As String
        Return _JetClientGroup
    End Function
    Function JetClientFindGroupKeyID() As String
        Return _JetClientKeyID
    End Function
    Function JetClientFindGroupDtext() As String
        Return _JetClientValue
    End Function

#End Region
    ''' <summary>
    ''' Inserts the row or updates it when one already exists for the trimmed Group and KeyID. It
    ''' returns False when a row was written. Keys are checked before any query: more than 20
    ''' characters for the group, more than 42 for the key ID, or a blank part is rejected with a
    ''' warning and True.
    ''' </summary>
    Function JetClientSetData(ByVal Group As String, ByVal KeyID As String, ByVal Value As String, Optional ByVal IsRecursiveCall As Boolean = False) As Boolean

        Dim SQL As String = "", wherestr As String
        Dim x As Integer
        Dim p1 As IDbDataParameter, p2 As IDbDataParameter, p3 As IDbDataParameter
        Dim retryCount As Short
        Dim Err As Exception
        Try
            ' connect if not connected

            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Return True
                End If
            End If

            'JET ### handles the prob where the 2.5 insert lowers the case of the insert!!
            If Len(Group.Trim) > 20 Then
                SystemWarning("LsJet", "Group name is too long in ClientSetData [" & Group & "]")
                Return True
            ElseIf Len(KeyID.Trim) > 42 Then
                SystemWarning("LsJet", "KeyID name is too long in ClientSetData [" & KeyID & "]")
                Return True
            End If
            If Group.Trim = "" Or KeyID.Trim = "" Then
                SystemWarning("LsJet", "Group or KeyID are blank!! ClientSetData" & vbLf & "Group[" & Group & "] KeyID [" & KeyID & "]")
                Return True
            End If
            wherestr = "WHERE [##Group##]='" & sql_Quote(Group.Trim) & "' AND [##KeyID##] ='" & sql_Quote(KeyID.Trim) & "'"

            SQL = sql_StoreFilter("SELECT * FROM [##Register##] " & wherestr)

            sql_IDataReaderClose(_JetClientDR)       'need to use the same connection to update so close
            _JetClientDR = sql_IDataReaderOpen(jet.db.IdbConnection, SQL)   ' select
            ' Whether the row already exists selects UPDATE or INSERT. The INSERT gives its three
            ' values by position, so it depends on the table's column order being group, key ID,
            ' DText.
            If _JetClientDR.Read Then
                SQL = sql_StoreFilter("UPDATE [##Register##] SET [##Group##] = @p1, [##KeyID##] = @p2, [##DText##] = @p3 " & wherestr)
            Else
                SQL = sql_StoreFilter("INSERT INTO [##Register##] VALUES( @p1, @p2, @p3 )")
            End If

            sql_IDataReaderClose(_JetClientDR)       'need to use the same connection to update so close


            jet.db.IdbCommand.CommandText = SQL

            ' The parameters are attached to the shared jet.db.IdbCommand, whose CommandText was
            ' just replaced.
            p1 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p1", "Group", "", DbType.String, True)
            p2 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p2", "KeyID", "", DbType.String, False)
            p3 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p3", "DText", "", DbType.String, False)

            p1.Value = Group.Trim
            p2.Value = KeyID.Trim
            ' The value is trimmed only at its end, so leading spaces are kept while both keys are
            ' fully trimmed.
            p3.Value = Value.TrimEnd

            x = jet.db.IdbCommand.ExecuteNonQuery
            ' No affected row counts as an error, so a zero count returns True.
            Return x = 0


        Catch Err
            sql_IDataReaderClose(_JetClientDR)
            ' A failing recursive call returns True at once. The outer call therefore makes up to
            ' 10 more attempts 300 ms apart, about 3 seconds in all, and then warns with the first
            ' exception's message.
            If IsRecursiveCall Then Return True 'Give up already retried once

            'Wait a moment and try again up to 10 times SessionRetry
            For retryCount = 1 To 10
                If JetClientSetData(Group, KeyID, Value, True) Then    'True 10 times
                    Sleep(300)  'sleep 300 ms
                Else
                    Return False 'We recovered
                End If
            Next retryCount

            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & SQL)
            Return True  ' error
        End Try
    End Function

    ''' <summary>
    ''' Deleting a pair that does not exist returns True, because a zero row count is treated as
    ''' failure.
    ''' </summary>
    Function JetClientDelete(ByVal Group As String, ByVal KeyID As String) As Boolean ' true  error
        Dim xDelete As Integer, SQL As String = "", Err As Exception

        Try
            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Return True
                End If
            End If

            SQL = sql_StoreFilter("DELETE FROM [##Register##] WHERE [##Group##]='" & sql_Quote(Group.Trim) & "' AND [##KeyID##] ='" & sql_Quote(KeyID.Trim) & "'")

            jet.db.IdbCommand.CommandText = SQL
            xDelete = jet.db.IdbCommand.ExecuteNonQuery

            If xDelete = 0 Then Return True
            Return False        'ok

        Catch Err
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & SQL)
            Return True  ' error
        End Try

    End Function

    ''' <summary>
    ''' Deletes every register row of the trimmed group. An empty group, or any other group with no
    ''' rows, reports True.
    ''' </summary>
    Function JetClientDeleteGroup(ByVal Group As String) As Boolean
        Dim xDelete As Integer, SQL As String = "", Err As Exception

        Try
            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Return True
                End If
            End If

            SQL = sql_StoreFilter("DELETE FROM [##Register##] WHERE [##Group##]='" & sql_Quote(Group.Trim) & "'")

            jet.db.IdbCommand.CommandText = SQL
            xDelete = jet.db.IdbCommand.ExecuteNonQuery

            If xDelete = 0 Then Return True
            Return False

        Catch Err
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & SQL)
            Return True  ' error
        End Try

    End Function

#Region "Configuration Database Handler"


    ''' <summary>
    ''' Deletes one configuration row identified by the trimmed group, type and code; a zero row
    ''' count returns True.
    ''' </summary>
    Function JetConfigDelete(ByVal Group As String, ByVal xType As String, ByVal Code As String) As Boolean ' true  error

        Dim xDelete As Integer, SQL As String = "", Err As Exception

        Try
            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Return True

                End If
            End If
            'JET ### handles the prob where the 2.5 insert lowers the case of the insert!!
            SQL = sql_StoreFilter("DELETE FROM [##Config##] WHERE [##GROUP##]='" & sql_Quote(Group.Trim) & "' AND [##TYPE##] ='" & sql_Quote(xType.Trim) & "' AND  [##CODE##] ='" & sql_Quote(Code.Trim) & "'")

            jet.db.IdbCommand.CommandText = sql_StoreFilter(SQL)
            xDelete = jet.db.IdbCommand.ExecuteNonQuery

            If xDelete = 0 Then Return True
            Return False        'ok

        Catch Err
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & vbLf & SQL)
            Return True  ' error
        End Try


    End Function

    ''' <summary>
    ''' The outputs are cleared first, so callers get empty strings on any early return. A null
    ''' column gives "".
    ''' </summary>
    Function JetConfigFind(ByVal Group As String, ByVal xType As String, ByVal Code As String, ByRef Description As String, ByRef DataText As String, ByRef RemoveComments As Boolean) As Boolean
        ' true = error

        Dim SQL As String = ""
        Dim Err As Exception
        ' Column 3 supplies DataText, which sql_RemoveComments processes after right-trimming.
        ' Column 4 supplies the description.
        Try
            Description = ""
            DataText = ""

            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Return True
                End If
            End If
            SQL = sql_StoreFilter("SELECT * FROM [##Config##] WHERE [##GROUP##]='" & sql_Quote(Group.Trim) & "' AND [##TYPE##] ='" & sql_Quote(xType.Trim) & "' AND  [##CODE##] ='" & sql_Quote(Code.Trim) & "'")

            sql_IDataReaderClose(_JetConfigDR)
            _JetConfigDR = sql_IDataReaderOpen(jet.db.IdbConnection, SQL)
            ' Only the first matching row is used. A missing row closes the reader and returns
            ' True with both outputs empty.
            If _JetConfigDR.Read Then
                DataText = RTrim(_JetConfigDR.Item(3).ToString)
                ' this is where we remove comments
                sql_RemoveComments(DataText)
                Description = RTrim(_JetConfigDR.Item(4).ToString)
                sql_IDataReaderClose(_JetConfigDR)
                Return False
            End If
            sql_IDataReaderClose(_JetConfigDR)
            Return True

        Catch Err
            sql_IDataReaderClose(_JetConfigDR)
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & vbLf & SQL)
            Return True

        End Try

    End Function

    ''' <summary>
    ''' Starts a walk over configuration rows sorted by the first three columns, either for one
    ''' trimmed group or for all groups when "&lt;ALL&gt;" is passed. It returns whatever
    ''' JetConfigTransfer reports for the first row.
    ''' </summary>
    Function JetConfigGroupFind(ByVal Group As String) As Boolean
        ' true = error
        Dim FullSQL As String = ""
        Dim Err As Exception
        Try
            If Not jet.IsOpen Then
                If JetEngineDatabaseOpen() Then
                    Return True
                End If
            End If

            FullSQL = "SELECT * FROM [##Config##]"
            If Group <> "<ALL>" Then
                FullSQL &= " WHERE [##GROUP##]='" & sql_Quote(Group.Trim) & "'"
            End If

            ' The shared _JetConfigDR reader is closed before being reopened, so any configuration
            ' walk already in progress ends here.
            FullSQL = sql_StoreFilter(FullSQL & " ORDER BY 1,2,3")
            sql_IDataReaderClose(_JetConfigDR)
            _JetConfigDR = sql_IDataReaderOpen(jet.db.IdbConnection, FullSQL)
            Return JetConfigTransfer()

        Catch Err
            sql_IDataReaderClose(_JetConfigDR)
            SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Message & FullSQL)
            Return True
        End Try

    End Function

#End Region


End Class

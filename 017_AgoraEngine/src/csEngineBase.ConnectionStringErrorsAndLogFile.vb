' Connection setup, index validation, error and warning reporting, and log-file handling for the
' engine, all driven by the shared `ec` settings object and the `curcon` connection collection.
' Callers usually validate a connection with ConnectIndexErrorCheck and then build its string with
' ConnectMakeConnectionString. Warnings and errors go to a dialog, the silent-running buffer or
' the capture buffer, then to the log and event log. `ec.DontShowMessageAgain` is shared by
' SystemWarning and SystemError, so one tick of the checkbox silences dialogs from both.
' LogOpenFile prepares the temp-dir log that LogMessage and LogFlush use, while LogFileWrite keeps
' a separate Log.txt writer.
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Math
Imports Microsoft.VisualBasic


#End Region

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

#Region "Connect"

    ''' <summary>
    ''' Copies the connection's settings into its `.db` descriptor, then has dbLib build the
    ''' connection string for the engine types that have a builder call. Types with an empty Case
    ''' (MISAG, DBASE, FOXPRO, CACHE, CONCORDE, BTRIEVE, RETRIEVE, MICROFOCUS, XL, TEXT, PLUGIN) get
    ''' their fields copied but no string built.
    ''' </summary>
    Public Function ConnectMakeConnectionString(ByRef ConIndex As Short) As Boolean


        With curcon.Item(ConIndex)

            .db.UserID = .UserID
            ' DSN fills both DataSource and OdbcDSN, so one setting serves server-style and
            ' ODBC-style builders.
            .db.DataSource = .DSN
            .db.Database = .Database
            .db.Password = .Password
            .db.TimeOut = .QueryTimeOut
            .db.EngineType = .Engine
            .db.OdbcDSN = .DSN

            Select Case curcon.Item(ConIndex).Engine
                Case LS_CONNECTION.IS_MSSQL : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)
                Case LS_CONNECTION.IS_ORACLE
                    ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)
                Case LS_CONNECTION.IS_VISION_CACHE : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)

                Case LS_CONNECTION.IS_ACCESS : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)

                Case LS_CONNECTION.IS_DB2 : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)


                Case LS_CONNECTION.IS_MYSQL : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)


                Case LS_CONNECTION.IS_OTHER : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)
                Case LS_CONNECTION.IS_MSOLAP : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)

                Case LS_CONNECTION.IS_MISAG

                Case LS_CONNECTION.IS_DBASE

                Case LS_CONNECTION.IS_FOXPRO
                Case LS_CONNECTION.IS_SYBASE : ec.dbLib.sql_IDbConnectionStringMaker(.db, LS_CONNECTION.IS_NONE)
                Case LS_CONNECTION.IS_CACHE

                Case LS_CONNECTION.IS_CONCORDE

                Case LS_CONNECTION.IS_BTRIEVE
                Case LS_CONNECTION.IS_RETRIEVE

                Case LS_CONNECTION.IS_MICROFOCUS
                Case LS_CONNECTION.IS_XL

                Case LS_CONNECTION.IS_TEXT

                Case LS_CONNECTION.IS_PLUGIN

            End Select


            ' Runs for every engine type, including those with no string builder.
            .EngineName = ConnectGetEngineNameTag(ConIndex)


        End With

    End Function

#End Region

    ''' <summary>
    ''' Returns True when the index is unusable and False when it may be used. The valid range is 1
    ''' to curcon.Count: with three connections, 0 and 4 both fail. ErrorMessage is passed as the
    ''' procedure-name argument of SystemWarning, so it labels the warning rather than receiving
    ''' text.
    ''' </summary>
    Public Function ConnectIndexErrorCheck(ByRef ConIndex As Short, ByRef ErrorMessage As String) As Boolean

        ConnectIndexErrorCheck = False
        Try
            If (ConIndex < 1) Or (ConIndex > curcon.Count) Then
                SystemWarning(ErrorMessage, "Invalid connection Index " & ConIndex)
                ConnectIndexErrorCheck = True
                Exit Function

            End If

            ' An index that is in range still fails when the connection is switched off. The
            ' warning includes product code and DSN to identify which one.
            If Not curcon.Item(ConIndex).Enabled Then
                SystemWarning(ErrorMessage, "Connect is not enabled Index=" & ConIndex & vbLf & " Product=" & curcon.Item(ConIndex).ProductCode & " DSN=" & curcon.Item(ConIndex).DSN)
                ConnectIndexErrorCheck = True
                Exit Function
            End If

            ConnectIndexErrorCheck = False
        Catch
            ' Any exception while reading the collection is reported the same way as an
            ' out-of-range index.
            SystemWarning(ErrorMessage, "Invalid connection Index " & ConIndex)
            ConnectIndexErrorCheck = True
        End Try

    End Function

    ''' <summary>
    ''' Fatal path: report, force logging on, write and flush the entry, close files, then throw
    ''' through Err.Raise so the caller's error handling or the runtime ends the run.
    ''' </summary>
    Public Sub RaiseError(ByRef ErrorNo As Short, Optional ByRef m1 As String = "", Optional ByRef ErrMessage As String = "")

        ' Log the error in the event log
        If Not ec.SilentRunning Then
            MsgBox(ErrMessage & vbLf & "Sorry, will have to abort program", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LsEngine Internal Error ")
        Else : ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & ErrMessage & vbLf
        End If
        ' Logging is switched on even if disabled, so the fatal entry is always attempted.
        ec.Logging = True
        LogMessage("INTERNAL ERROR " & ErrorNo, ErrMessage)
        LogFlush()

        ' after that close any files
        On Error Resume Next
        SystemShutdown(ec.Application)
        ' Closes every file opened through the FileSystem API, including the LogOpenFile log.
        FileSystem.Reset()

        ' now abort program
        On Error GoTo 0
        Err.Raise(ErrorNo, , ErrMessage)

    End Sub

    ''' <summary>
    ''' Order matters: a capture buffer that is on swallows the warning before any dialog, log or
    ''' event entry.
    ''' </summary>
    Public Sub SystemWarning(ByRef ProcedureName As String, ByRef Message As String)
        Try
            IsMonoDebug(ProcedureName & vbLf & Message, "WARNING")

            If ec.LoggingErrorCapture Then
                ec.LoggingErrorCaptureBuffer = ec.LoggingErrorCaptureBuffer & ProcedureName & vbLf & Message & vbLf
                Return
            End If
            If Not ec.SilentRunning Then
                If Not ec.DontShowMessageAgain Then
                    Dim ERR1 As New csEngineFormSystemWarning
                    ERR1.ProductName = ProcedureName
                    ERR1.DetailedMessage = Message
                    ERR1.ComputerName = GetComputerName()
                    ERR1.Version = ApplicationVersion()


                    Dim DB1 As New fmSystemDialog
                    DB1.FormCategory = LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_WARNING
                    DB1.FormDetails = ERR1
                    DB1.ShowDialog()
                    ' The user's "don't show again" choice is stored globally and later suppresses
                    ' SystemError dialogs too.
                    ec.DontShowMessageAgain = ERR1.DontShowAgain
                End If
            Else
                ' Caps the silent buffer by clearing it, not trimming it. At 5001 characters it
                ' becomes empty, then only the new message is kept.
                If Len(ec.SilentRunningErrorMessage) > 5000 Then ec.SilentRunningErrorMessage = ""
                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & ProcedureName & " " & Message & vbLf
            End If

            LogMessage("SystemWarning", ProcedureName)
            LogMessage("", Message)
            LogFlush()

            LogEvent(ProcedureName, Message, LS_LOG_CATEGORY.IS_WARNING)

            ' Add User Logging
            UserSystemLoggingStateAdd("ERR", ec.SessionIdUserLogon, CurUser.Code, CurUser.ProfileCode, ProcedureName & " " & Message)

        Catch
            ' better not to display any error if there is one when trying to log the previous one
        End Try

    End Sub

    ''' <summary>
    ''' Works like SystemWarning but uses the error dialog category and the error event category,
    ''' and has no IsMonoDebug call.
    ''' </summary>
    Public Sub SystemError(ByRef ProcedureName As String, ByRef Message As String)

        Try
            If ec.LoggingErrorCapture Then
                ec.LoggingErrorCaptureBuffer = ec.LoggingErrorCaptureBuffer & ProcedureName & vbLf & Message & vbLf
                Return
            End If

            If Not ec.SilentRunning Then
                If Not ec.DontShowMessageAgain Then

                    Dim ERR1 As New csEngineFormSystemWarning
                    ERR1.ProductName = ProcedureName
                    ERR1.DetailedMessage = Message
                    ERR1.ComputerName = GetComputerName()
                    ERR1.Version = ApplicationVersion()

                    Dim DB1 As New fmSystemDialog
                    DB1.FormCategory = LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_ERROR
                    DB1.FormDetails = ERR1
                    DB1.ShowDialog()
                    ec.DontShowMessageAgain = ERR1.DontShowAgain
                End If
            Else
                If Len(ec.SilentRunningErrorMessage) > 5000 Then ec.SilentRunningErrorMessage = ""

                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & ProcedureName & " " & Message & vbLf
            End If

            LogMessage("SystemError", ProcedureName)
            LogMessage("", Message)
            LogFlush()

            LogEvent(ProcedureName, Message, LS_LOG_CATEGORY.IS_ERROR)

            ' Add User Logging
            UserSystemLoggingStateAdd("ERR", ec.SessionIdUserLogon, CurUser.Code, CurUser.ProfileCode, ProcedureName & " " & Message)

        Catch Ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the debug dialog is shown and the user cancels it. Capture mode and
    ''' silent running both return False. In capture mode no event-log entry is written.
    ''' </summary>
    Public Function WindowDebug(ByRef ProcedureName As String, ByRef Message As String) As Boolean

        If ec.LoggingErrorCapture Then
            ec.LoggingErrorCaptureBuffer = ec.LoggingErrorCaptureBuffer & ProcedureName & vbLf & Message & vbLf
            WindowDebug = False
        Else
            Dim ERR1 As New csEngineFormDebug
            ERR1.ProductName = ProcedureName
            ERR1.DetailedMessage = Message


            LogEvent(ProcedureName, Message, LS_LOG_CATEGORY.IS_INFO)


            ' Check if running in silent mode.
            If ec.SilentRunning Then
                WindowDebug = False
            Else
                Dim DB1 As New fmSystemDialog
                DB1.FormCategory = LS_ENGINE_WIN_DIALOG_CAT.IS_DEBUG
                DB1.FormDetails = ERR1
                DB1.ShowDialog()
                WindowDebug = DB1.Cancelled


            End If
        End If

    End Function

#Region "Logging"

    ''' <summary>
    ''' Returns False on success and True on failure. The file is opened in Output mode, which
    ''' truncates any previous log of the same name.
    ''' </summary>
    Public Function LogOpenFile() As Boolean

        Dim i As Short

        ' Set log file name
        If ec.LoggingFile = "" Then ec.LoggingFile = "LsEngine.log"

        ' Open Log file
        Try
            ec.LoggingFileNo = FreeFile()
            FileSystem.FileOpen(ec.LoggingFileNo, GetTempDir() & ec.LoggingFile, OpenMode.Output)
        Catch ex As Exception
            ' If the main name cannot be opened, for example because another instance holds it,
            ' the numbered names LsEngine.log1 to LsEngine.log10 are tried in turn.
            For i = 1 To 10
                FileSystem.FileClose(ec.LoggingFileNo)
                Err.Clear()
                ec.LoggingFileNo = FreeFile()
                Try
                    FileSystem.FileOpen(ec.LoggingFileNo, GetTempDir() & ec.LoggingFile & i, OpenMode.Output)
                    ' Stores the suffixed name so later reopens, such as in LogFlush, use the file
                    ' that actually opened.
                    ec.LoggingFile = ec.LoggingFile & i
                    Exit For
                Catch
                    ' After the tenth failed name, logging is disabled and failure is returned.
                    If i = 10 Then
                        SystemError("LogOpenFile", "Can't open log file" & vbLf & "Error " & Err.Number & " " & Err.Description & vbLf & GetTempDir() & ec.LoggingFile)
                        ec.Logging = False
                        Return True
                    End If
                End Try
            Next

        End Try

        ' Fetch Memory object
        If ec.LoggingMemory Then
            Try
                ' Binds to the local WMI namespace through a moniker. If that fails, memory
                ' figures are left out of the log instead of failing the open.
                ec.LoggingMemoryObject = GetObject("winmgmts:\\.\root\cimv2")
            Catch ex As Exception
                ec.LoggingMemory = False
            End Try
        End If

        Try
            ' Print log header message
            PrintLine(ec.LoggingFileNo, New String("="c, 78))
            ' The header line carries the computer name, two tab stops, and the current date and
            ' time.
            PrintLine(ec.LoggingFileNo, "Sample Systems log for PC [" & GetComputerName() & "]", TAB(), _
                            TAB(), DateString, TimeString)
            If ec.LoggingMemory Then
                PrintLine(ec.LoggingFileNo, "Memory AvailableKBytes " & LogMemoryGet() & "K")
            End If

            PrintLine(ec.LoggingFileNo, New String("="c, 78))
            Return False

        Catch ex As Exception
            SystemError("LogOpenFile", "Can't open log file" & vbLf & "Error " & Err.Number & " " & Err.Description & vbLf & GetTempDir() & ec.LoggingFile)
            ec.Logging = False
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Returns the AvailableKBytes value of the first WMI memory row. It returns "??" when memory
    ''' logging is off, when no row comes back, or when any step errors.
    ''' </summary>
    Public Function LogMemoryGet() As String

        Dim queryCollection As Object
        Dim m As Object


        On Error GoTo Hell

        If ec.LoggingMemory Then
            queryCollection = ec.LoggingMemoryObject.ExecQuery("Select AvailableKBytes from Win32_PerfRawData_PerfOS_Memory", , 48)
            For Each m In queryCollection
                Return m.AvailableKBytes
            Next
        End If

Hell:
        Return "??"

    End Function

    ''' <summary>
    ''' RaiseError, SystemWarning and SystemError call this after writing their log lines.
    ''' </summary>
    Public Sub LogFlush()

        ' Disable log
        Exit Sub

        If ec.Logging = False Then Exit Sub
        If ec.LoggingFileNo = 0 Then Exit Sub

        On Error GoTo Hell

        ' Closing and reopening in Append mode forces buffered output to disk while keeping the
        ' same file number.
        FileSystem.FileClose(ec.LoggingFileNo)
        FileSystem.FileOpen(ec.LoggingFileNo, GetTempDir() & ec.LoggingFile, OpenMode.Append)
Hell:



    End Sub

    ''' <summary>
    ''' Writes to Log.txt in the engine database directory, which is separate from the temp-dir log.
    ''' The writer is created on first use and kept open in `_LogWriter` for later calls.
    ''' </summary>
    Public Sub LogFileWrite(ProducureName As String, Message As String, Optional Category As LS_LOG_CATEGORY = LS_LOG_CATEGORY.IS_INFO)


        Dim l As String
        Dim lt As String

        Try

            ' Open log file is not open
            If _LogWriter Is Nothing Then
                _LogFileName = FilePathGroom(EngineDatabaseDirGet(False) & "Log.txt", False)
                ' CreateText overwrites any existing Log.txt, so each session starts a fresh file.
                _LogWriter = System.IO.File.CreateText(_LogFileName)
            End If


            ' Process the level name
            l = "   "

            ' Maps the category to a three-letter tag so the columns line up. Info and unknown
            ' categories get three blanks.
            Select Case Category
                Case LS_LOG_CATEGORY.IS_INFO
                Case LS_LOG_CATEGORY.IS_WARNING : l = "WRN"
                Case LS_LOG_CATEGORY.IS_ERROR : l = "ERR"
                Case LS_LOG_CATEGORY.IS_AUDIT_SUCCESS : l = "SUC"
                Case LS_LOG_CATEGORY.IS_AUDIT_FAIL : l = "FAL"
                Case LS_LOG_CATEGORY.IS_DEBUG : l = "BUG"

                Case LS_LOG_CATEGORY.IS_STAT : l = "STA"
                Case LS_LOG_CATEGORY.IS_DATA : l = "DAT"

                Case Else : l = "   "

            End Select

            ' create date and time prefix
            lt = Format(Now(), "HHmmss.ff ")

            ' Example line: "140307.25 WRN", a tab, the procedure name, a tab, then the message.
            ' Any write failure is silently ignored.
            _LogWriter.WriteLine(lt & l & vbTab & ProducureName & vbTab & Message)

        Catch
        End Try


    End Sub


#End Region


End Class

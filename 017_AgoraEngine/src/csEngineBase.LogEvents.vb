Imports System
Imports System.IO
Imports System.Diagnostics


Partial Class csEngineBase
    Inherits csEngineBaseGlobals

    Public Sub LogEvent(ByVal ProducureName As String, ByVal Message As String, Optional ByVal Category As LS_LOG_CATEGORY = LS_LOG_CATEGORY.IS_INFO)
        'SAMPLE EVENTS
        'To use try tip, you need to add or use an existing event log source for your application
        'Use a source with your company name / or some other name that uniquely describes your application
        'that way you will easily find your logs in the event viewer
        'Only once (on the first run of your application you need the try catch to register your source,
        'by default it throws an exception instead of overwriting the event log source, so its a one time
        'step to register, try catch will not overburden your performance)
        Try

            ' On Mono the event log is bypassed and the entry goes to the log file with its own
            ' category.
            If IsMONO() Then
                Me.LogFileWrite(ProducureName, Message, Category)
                Exit Sub
            End If

            ' CreateEventSource throws if the source already exists, hence the check first;
            ' lacking rights to either call, the Catch sends the entry to the log file instead.
            If EventLog.SourceExists("Vision") = False Then EventLog.CreateEventSource("Vision", "VisionLog")
            ec.LogEvent.Source = "Vision"
            Dim Cat As EventLogEntryType = EventLogEntryType.Information
            ' EventLogEntryType has only five kinds, so IS_DEBUG reuses Information, IS_STAT
            ' SuccessAudit and IS_DATA FailureAudit.
            Select Case Category
                Case LS_LOG_CATEGORY.IS_INFO
                    Cat = EventLogEntryType.Information
                Case LS_LOG_CATEGORY.IS_WARNING
                    Cat = EventLogEntryType.Warning
                Case LS_LOG_CATEGORY.IS_ERROR
                    Cat = EventLogEntryType.Error
                Case LS_LOG_CATEGORY.IS_AUDIT_SUCCESS
                    Cat = EventLogEntryType.SuccessAudit
                Case LS_LOG_CATEGORY.IS_AUDIT_FAIL
                    Cat = EventLogEntryType.FailureAudit
                Case LS_LOG_CATEGORY.IS_DEBUG
                    Cat = EventLogEntryType.Information
                Case LS_LOG_CATEGORY.IS_STAT
                    Cat = EventLogEntryType.SuccessAudit
                Case LS_LOG_CATEGORY.IS_DATA
                    Cat = EventLogEntryType.FailureAudit
                Case Else
                    Cat = EventLogEntryType.Information
            End Select

            ' Procedure name and message form one entry, split by a line feed.
            ec.LogEvent.WriteEntry(ProducureName & vbLf & Message, Cat)

        Catch ex As Exception
            'Couldnt write the log, print it to file
            Me.LogFileWrite("LogEvent", "Can't create window event log " & ex.Message, LS_LOG_CATEGORY.IS_INFO)
            ' On the file fallback the original category is dropped and IS_INFO is written.
            Me.LogFileWrite(ProducureName, Message, LS_LOG_CATEGORY.IS_INFO)
        End Try
    End Sub
    Public Sub LogMessage(ByRef ProducureName As String, ByRef Message As String)

        ' Only LogMessage checks ec.Logging; LogEvent writes whatever the setting.
        If ec.Logging = False Then Exit Sub

        LogEvent(ProducureName, Message, LS_LOG_CATEGORY.IS_INFO)

    End Sub
    Public Sub LogCloseFile()

        Try
            ' The writer and the numbered file close in separate Try blocks, so a failure in one
            ' does not stop the other.
            If _LogWriter IsNot Nothing Then _LogWriter.Close()
        Catch
        End Try


        Try
            If ec.LoggingFileNo Then
                If ec.LoggingMemory = True Then
                    ' The memory figure is logged before the file is closed and the memory object
                    ' released.
                    LogMessage("Close Log", "Memory =" & LogMemoryGet() & "K")
                End If
                FileSystem.FileClose({ec.LoggingFileNo})
                ec.LoggingMemoryObject = Nothing
            End If
            ' Reset to 0 even when nothing was open, so a second call leaves the file alone.
            ec.LoggingFileNo = 0
        Catch
        End Try


    End Sub
    Public Sub LogNest()

        If ec.Logging = False Then Exit Sub

        ec.LoggingIndent += 1

    End Sub
    Public Sub LogExitNest()

        If ec.Logging = False Then Exit Sub

        ' An unmatched exit logs a row of 30 asterisks and clamps the indent at 0.
        ec.LoggingIndent -= 1
        If ec.LoggingIndent < 0 Then
            LogMessage("Nest Error", New String("*"C, 30))
            ec.LoggingIndent = 0
        End If

    End Sub


End Class

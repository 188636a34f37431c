''' <summary>
''' Watches a set of files by polling them on a BackgroundWorker thread every 100 ms. It reports
''' changes to each file's last-write time and, for OpenUntilClosed files, the moment the file can
''' be opened for reading again. Callers add files with StartMonitoringFile and start the loop with
''' Initialise; Finish clears the shared flag, so the loop exits after its current pass. The
''' monitored list is shared by the caller and the worker, so every access locks it. Both events are
''' raised on the worker thread.
''' </summary>
Public Class FileMonitor

    Public Event FileCloseDetected(ByVal ClosedList As List(Of FileMonitorItem))
    Public Event FileUpdateDetected(ByVal UpdateList As List(Of FileMonitorItem))

    Private _MonitoredFiles As List(Of FileMonitorItem) = New List(Of FileMonitorItem)
    Private _BackgroundWorker As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
    Private _BackgroundWorkerIsMonitoring As Boolean = False

    ''' <summary>
    ''' Adds nothing and returns False for an empty path, a file that does not exist, or a path
    ''' already monitored. It also refuses an OpenUntilClosed file that can currently be read, since
    ''' the next poll would report that file as closed at once.
    ''' </summary>
    Public Function StartMonitoringFile(ByVal FilePath As String, ByVal FileType As FileMonitorFileOpenStyle, ByVal Guid As String) As Boolean

        If FilePath = "" Then
            Return False
        End If

        If Not System.IO.File.Exists(FilePath) Then
            Return False
        End If

        If Me.FindItemIndexByFilePath(FilePath) <> -1 Then
            Return False
        End If

        If FileType = FileMonitorFileOpenStyle.OpenUntilClosed Then
            If Not Me.FileIsOpen(FilePath) Then
                Return False
            End If
        End If

        ' FileMonitorItem is a value type, so the fields are set on a local and the whole copy is
        ' added. The stored write time is the baseline the worker compares against.
        Dim NewItem As FileMonitorItem
        NewItem.FilePath = FilePath
        NewItem.FileType = FileType
        NewItem.DateLastModified = System.IO.File.GetLastWriteTime(FilePath)
        NewItem.Guid = Guid

        SyncLock _MonitoredFiles
            _MonitoredFiles.Add(NewItem)
        End SyncLock

        Return True

    End Function

    Public Function FindItemIndexByFilePath(ByVal FilePath As String) As Integer

        ' Returning from inside the SyncLock still releases the lock.
        SyncLock _MonitoredFiles
            For i As Integer = 0 To _MonitoredFiles.Count - 1
                If _MonitoredFiles.Item(i).FilePath = FilePath Then
                    Return i
                End If
            Next i
        End SyncLock

        Return -1

    End Function

    ''' <summary>
    ''' Any failure to open for reading counts as open, so a missing or access-denied file also
    ''' returns True.
    ''' </summary>
    Public Function FileIsOpen(ByVal FilePath As String) As Boolean

        Try
            Dim hndFile As IO.FileStream = IO.File.OpenRead(FilePath)
            hndFile.Close()
            Return False

        Catch EXC As Exception

            Return True

        End Try

    End Function

    Public Sub Initialise()

        AddHandler _BackgroundWorker.DoWork, AddressOf BackgroundWorkerFileClose_DoWork
        ' The flag is set before RunWorkerAsync so that the loop condition is already true when
        ' DoWork starts.
        Me.IsMonitoringForFileClose = True
        _BackgroundWorker.RunWorkerAsync()

    End Sub

    Public Sub Finish()

        _BackgroundWorkerIsMonitoring = False

    End Sub

    Private Property IsMonitoringForFileClose() As Boolean
        Get
            Return _BackgroundWorkerIsMonitoring
        End Get
        Set(ByVal value As Boolean)
            _BackgroundWorkerIsMonitoring = value
        End Set
    End Property

    Public Sub BackgroundWorkerFileClose_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim ChangedList As New List(Of FileMonitorItem)
        Dim CloseList As New List(Of FileMonitorItem)
        Dim NewDateLastModified As DateTime
        Dim NewItem As FileMonitorItem
        Dim CloseDetected As Boolean

        'Do work until quit.
        Do While _BackgroundWorkerIsMonitoring = True

            'This list is built from both controls and connections.  These can update, but we need to update the existing list, not add additional items.
            SyncLock _MonitoredFiles
            ' Walks the list backwards, so RemoveAt(i) only shifts entries that have already been
            ' visited.
            For i As Integer = _MonitoredFiles.Count - 1 To 0 Step -1

                CloseDetected = False

                NewDateLastModified = System.IO.File.GetLastWriteTime(_MonitoredFiles.Item(i).FilePath)

                If _MonitoredFiles.Item(i).DateLastModified <> NewDateLastModified Then
                    ' The list returns a copy of the structure, so the new time is written back.
                    ' Otherwise the same change would be reported on every pass.
                    NewItem = _MonitoredFiles.Item(i)
                    NewItem.DateLastModified = NewDateLastModified
                    _MonitoredFiles.Item(i) = NewItem
                    ChangedList.Add(_MonitoredFiles.Item(i))
                End If

                Select Case _MonitoredFiles.Item(i).FileType
                    Case FileMonitorFileOpenStyle.OpenUntilClosed
                        CloseDetected = Not FileIsOpen(_MonitoredFiles.Item(i).FilePath)
                    ' Files of this style are never removed by the loop; only their updates are
                    ' reported.
                    Case FileMonitorFileOpenStyle.VisionExecutiveStyle
                        'ignore files in these modules
                End Select

                If CloseDetected Then

                    'Add to close list.
                    CloseList.Add(_MonitoredFiles.Item(i))

                    'Remove from monitor list.
                    _MonitoredFiles.RemoveAt(i)

                End If

            Next i
            End SyncLock

            If ChangedList.Count <> 0 Then
                ' Handlers get the worker's own list, which is cleared right after they return, so
                ' a handler must copy any items it wants to keep.
                RaiseEvent FileUpdateDetected(ChangedList)
                ChangedList.Clear()
            End If

            'Check whether any have closed.
            If CloseList.Count <> 0 Then
                RaiseEvent FileCloseDetected(CloseList)
                CloseList.Clear()
            End If

            'Suspend this thread for 100 msec.
            System.Threading.Thread.Sleep(100)

        Loop

    End Sub

End Class

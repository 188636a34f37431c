' Watches one folder and raises events only for file names kept in a shared list, each event
' carrying the caller's key. Setting Path configures the folder watcher and subscribes the
' handlers. AddFileWatch and RemoveFileWatch edit the list under a lock, and the handlers search
' that list under the same lock before raising events. Names are compared case-insensitively with
' the event name, which is relative to the watched folder.
Imports System.Runtime.InteropServices
Imports System.IO


''' <summary>
''' Exposes this class's events to COM clients through the named dispatch interface, whose members
''' match the events below by name and signature.
''' </summary>
<ComSourceInterfaces("prilelio.IAgoraFileWatcherEvents")> _
Public Class Sentry
    Implements IAgoraFileWatcher
    Public Event FileChanged As FileChangedhandler
    Public Event FileRenamed As FileRenamedhandler
    Public Event FileCreated As FileChangedhandler
    Public Event FileDeleted As FileChangedhandler

    Private watchfolder As System.IO.FileSystemWatcher = New System.IO.FileSystemWatcher

    ''' <summary>
    ''' Holds MyFile entries, at most one per name ignoring case, because AddFileWatch skips
    ''' duplicates.
    ''' </summary>
    Private watchlist As ArrayList = New ArrayList

    Private Class MyFile
        Public FileName As String
        Public Key As Object
    End Class


    Public Sub RemoveFileWatch(ByVal fname As String) Implements IAgoraFileWatcher.RemoveFileWatch
        Dim fil As MyFile
        Dim found

        SyncLock watchlist
        For Each fil In watchlist
            ' Lower-casing both sides lets "Data.TXT" remove an entry stored as "data.txt"; an
            ' unknown name leaves the list unchanged.
            found = LCase(fil.FileName) = LCase(fname)
            If found Then
                Exit For
            End If
        Next fil

        If found Then
            watchlist.Remove(fil)
        End If
        End SyncLock


    End Sub

    Public Sub AddFileWatch(ByVal fname As String, ByVal Key As Object) Implements IAgoraFileWatcher.AddFileWatch

        Try


            SyncLock watchlist
            For Each existing As MyFile In watchlist
                ' A name already present in any case returns here without replacing its key, so
                ' adding "A.txt" after "a.txt" keeps the first key.
                If LCase(existing.FileName) = LCase(fname) Then
                    Exit Sub
                End If
            Next


            Dim fil As New MyFile
            fil.FileName = fname
            fil.Key = Key

            watchlist.Add(fil)
            End SyncLock

        Catch ex As Exception

        End Try
    End Sub

    Property Path() As String Implements IAgoraFileWatcher.Path
        Get
            Return watchfolder.Path
        End Get
        Set(ByVal Value As String)
            setup(Value)
        End Set
    End Property

    ''' <summary>
    ''' Events start only once Path has been set, since EnableRaisingEvents is turned on only here.
    ''' </summary>
    Private Sub setup(ByVal Path As String)

        watchfolder.Path = Path
        watchfolder.NotifyFilter = (NotifyFilters.FileName Or NotifyFilters.LastWrite)
        watchfolder.NotifyFilter = (watchfolder.NotifyFilter Or NotifyFilters.DirectoryName)
        watchfolder.NotifyFilter = (watchfolder.NotifyFilter Or NotifyFilters.LastAccess)
        ' Removing the handlers first means setting Path again does not attach second copies,
        ' which would raise every event twice.
        RemoveHandler watchfolder.Changed, AddressOf Me.logchange
        RemoveHandler watchfolder.Created, AddressOf Me.logchange
        RemoveHandler watchfolder.Deleted, AddressOf Me.logchange
        RemoveHandler watchfolder.Renamed, AddressOf Me.logrename
        AddHandler watchfolder.Changed, AddressOf Me.logchange
        AddHandler watchfolder.Created, AddressOf Me.logchange
        AddHandler watchfolder.Deleted, AddressOf Me.logchange
        AddHandler watchfolder.Renamed, AddressOf Me.logrename
        watchfolder.EnableRaisingEvents = True

    End Sub

    ' Define the event handlers.
    Private Sub logchange(ByVal source As Object, _
    ByVal e As System.IO.FileSystemEventArgs)

        ' Specify what is done when a file is changed, created, or deleted.

        Dim fil As MyFile
        Dim found As Boolean
        SyncLock watchlist
        For Each fil In watchlist
            ' e.Name is relative to Path, so an entry registered as "report.txt" matches a change
            ' to the file report.txt directly inside the watched folder.
            found = LCase(fil.FileName) = LCase(e.Name)
            If found = True Then
                Exit For
            End If
        Next
        End SyncLock

        If found = False Then
            Exit Sub
        End If


        ' Raises with the stored name and key rather than e.Name, so the caller gets back the
        ' spelling it registered.
        Select Case (e.ChangeType)
            Case WatcherChangeTypes.Changed
                RaiseEvent FileChanged(fil.FileName, fil.Key)
            Case WatcherChangeTypes.Created
                RaiseEvent FileCreated(fil.FileName, fil.Key)
            Case WatcherChangeTypes.Deleted
                RaiseEvent FileDeleted(fil.FileName, fil.Key)

        End Select
    End Sub

    Private Sub logrename(ByVal source As Object, _
   ByVal e As System.IO.RenamedEventArgs)
        Dim fil As MyFile
        Dim found As Boolean

        SyncLock watchlist
        For Each fil In watchlist
            found = LCase(fil.FileName) = LCase(e.OldName)
            If found = True Then
                Exit For
            End If
        Next
        End SyncLock

        If found = False Then
            Exit Sub
        End If

        Select Case e.ChangeType

            Case WatcherChangeTypes.Renamed
                RaiseEvent FileRenamed(e.OldName, e.Name)
            Case Else


        End Select

        ' Storing the new name keeps later events on the renamed file matching with the same key;
        ' renaming "a.txt" to "b.txt" raises FileRenamed("a.txt", "b.txt"), and the entry then
        ' answers to "b.txt".
        fil.FileName = e.Name

    End Sub

End Class

Public Delegate Sub FileChangedhandler(ByVal filename As String, ByVal Key As Object)

Public Delegate Sub FileRenamedhandler(ByVal oldfilename As String, ByVal newfilename As String)

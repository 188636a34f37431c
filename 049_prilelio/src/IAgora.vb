' Declares the contract for watching named files in one folder: the caller sets the folder path
' and registers file names with a key, and the event interface reports changes back with that key.
Imports System.Runtime.InteropServices

Public Interface IAgoraFileWatcher

    Sub AddFileWatch(ByVal fname As String, ByVal Key As Object)

    Sub RemoveFileWatch(ByVal fname As String)

    Property Path() As String

End Interface

<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> Public Interface IAgoraFileWatcherEvents

    Sub FileChanged(ByVal filename As String, ByVal Key As Object)

    Sub FileCreated(ByVal filename As String, ByVal Key As Object)

    Sub FileDeleted(ByVal filename As String, ByVal Key As Object)

    Sub FileRenamed(ByVal oldfilename As String, ByVal newfilename As String)

End Interface

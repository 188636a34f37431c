' Waits for a workbook file to be rewritten, then raises Fire with the path, GUIDs and transfer
' flag given to the constructor. The constructor records the file's last-write time and starts a
' one-shot timer. Each tick holds the shared application mutex. If the file's write time has not
' moved past the recorded one, the tick sleeps a second and re-arms the timer. After four such
' retries, Fire is raised on the fifth tick whatever the file's state. Fire handlers therefore run
' while the mutex is held.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Timers

Public Class WorkbookTimer

    Public Event Fire(ByVal FullPath As String, ByVal WorkbookGuid As String, ByVal IsTransferInProgress As Boolean, ByVal WorkbookFileGuid As String)

    Private WithEvents _Timer As Timer
    Private _AttemptCounter As Integer
    Private _WorkbookFullPath As String
    Private _WorkbookDateTime As DateTime
    Private _WorkbookGuid As String
    Private _WorkbookFileGuid As String
    Private _IsTransferInProgress As Boolean
    Private _IsGotMutex As Boolean
    Private FireCount As Long

    Sub New(ByVal FullPath As String, _
            ByVal WorkbookGuid As String, _
            ByVal IsTransferInProgress As Boolean, _
            ByVal WorkbookFileGuid As String)

        _WorkbookFullPath = FullPath
        _WorkbookGuid = WorkbookGuid
        _WorkbookFileGuid = WorkbookFileGuid
        _IsTransferInProgress = IsTransferInProgress
        _WorkbookDateTime = GetDateTime(FullPath)

        _Timer = New Timer(1000)
        _Timer.AutoReset = False
        _Timer.Enabled = True
        ' This overrides the 1000 ms given to the constructor, so the first check happens almost
        ' at once rather than a second later.
        _Timer.Interval = 1
        _Timer.Start()

    End Sub


    Private Sub _Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _Timer.Elapsed

        ' Each tick waits on the shared mutex. The Finally block releases it and clears
        ' _IsGotMutex.
        If Not _IsGotMutex Then
            SytarelMain.MutexSytarelApplication.WaitOne()
        End If
        _IsGotMutex = True

        _AttemptCounter += 1

        Try
            ' The times are compared as "yyyyMMddHHmmss" strings, whose ordinal order matches
            ' chronological order at one-second resolution. A rewrite within the same second as
            ' the recorded time therefore counts as unchanged and keeps retrying.
            If (GetDateTime(_WorkbookFullPath).ToString("yyyyMMddHHmmss") <= _WorkbookDateTime.ToString("yyyyMMddHHmmss") And _AttemptCounter < 5) Then
                System.Threading.Thread.Sleep(1000)
                _Timer.Interval = 1000
                _Timer.Start()
            Else
                Try
                    FireCount += 1
                    RaiseEvent Fire(_WorkbookFullPath, _WorkbookGuid, _IsTransferInProgress, _WorkbookFileGuid)
                Catch ex As Exception
                    SytarelMain.oAgora.Debug.Diagnostic(ex.Message)
                End Try
                _Timer.Stop()
                ' The counter is reset so the same instance would again allow four retries if the
                ' timer were restarted.
                _AttemptCounter = 0
            End If

        Finally
            Try
                SytarelMain.MutexSytarelApplication.ReleaseMutex()
            Catch
            End Try
            _IsGotMutex = False
        End Try

    End Sub

    Private Function GetDateTime(ByVal FullPath As String) As DateTime
        ' Any exception yields the default DateTime. It formats earlier than any real time, so
        ' ticks keep retrying until the attempt limit fires the event.
        Try
            Return File.GetLastWriteTime(FullPath)
        Catch
        End Try
    End Function

End Class

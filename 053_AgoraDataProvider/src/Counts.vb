' Holds process-wide state: a call counter, a shared connection pool and a switch that gates
' writes to the Windows Application event log. Log does nothing unless Logging has been set to
' True. When it is on, Log names an event source after the title, registers that source on the
' local machine if needed, and writes the entry.
Imports System.Data.SqlClient

Module Counts
    Private mCounter As Integer = 0
    Public gPool As New LsAgConnectionPool(True)
    Private mLogging As Boolean = False
    Property Logging As Boolean
        Get
            Return mLogging
        End Get
        Set(value As Boolean)
            mLogging = value
        End Set
    End Property
    ''' <summary>
    ''' Pre-increments, so the first call returns 1, the next 2, and so on for the life of the
    ''' process.
    ''' </summary>
    Public Function GetNextCounter() As Integer
        mCounter = mCounter + 1
        Return mCounter
    End Function

    Public Sub Log(Title As String, blurb As String, Optional ByVal Id As String = "")
        If mLogging <> True Then
            Exit Sub
        End If

        Dim myEventLog As EventLog
        Try

            Dim TitleID As String = Title
            ' Title "Query" with Id "7" gives the source "Query(7)"; the default empty Id leaves
            ' the title unchanged.
            If Id.Length > 0 Then
                TitleID = TitleID & "(" & Id & ")"
            End If
            Dim sLogName As String = "Application"
            Dim mSrc As String = "."
            Dim eventDescription As String = blurb

            If Not EventLog.SourceExists(TitleID, mSrc) Then

                EventLog.CreateEventSource(TitleID, sLogName, mSrc)
            End If
            Dim Logs = EventLog.GetEventLogs(mSrc)
            ' The entry is written only when a log whose display name is "Application" is found;
            ' any failure, such as lacking rights to create a source, is swallowed by the empty
            ' Catch.
            For Each myEventLog In Logs
                If myEventLog.LogDisplayName = sLogName Then
                    EventLog.WriteEntry(TitleID, eventDescription)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub


End Module

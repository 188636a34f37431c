' Writes messages to the local Application event log under a fixed source and registers that
' source first if it is missing. Any exception while registering or writing is swallowed, so
' logging never interrupts the caller.
Option Strict On
Option Explicit On

Module Utilities

    Public Sub Log(ByVal blurb As String)
        Try
            Dim appName As String = "Fenteno Reporting Services Extension"
            Dim logName As String = "Application"
            Dim machineName As String = "."

            If Not EventLog.SourceExists(appName, machineName) Then
                EventLog.CreateEventSource(appName, logName, machineName)
            End If
            Using el As New EventLog(logName, machineName, appName)
                el.WriteEntry(blurb)
            End Using
        Catch ex As Exception

        End Try
    End Sub
End Module

''' <summary>
''' Admin window that pulls one report from the Agora admin service and lays it out in three detail
''' list views: service state, active sessions and worker threads. Form load, the settings dialog
''' and the restart button each end by calling cmRefresh_Click directly, so that one method is the
''' only place the lists are rebuilt. The Fenteno updates button works apart from the report. It
''' opens its own gateway session on the shared Common.oAgora object, runs a logon and a start step,
''' then shows the updates window modally. Once the session has started, every exit path tries to
''' shut it down.
''' </summary>
Public Class wnStandard

    Private Sub cmRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmRefresh.Click

        Try
            'get the data
            Dim o As Agora.Admin.csDtoAdminReportList = Common.Agora_Admin.AdminSessionReportGet

            ' ListView.Clear removes columns as well as items, which is why each column set is
            ' added again below. Clearing before the Nothing check leaves three empty lists when
            ' no report comes back.
            lvSessions.Clear()
            lvSessions.View = View.Details
            lvWorkers.Clear()
            lvWorkers.View = View.Details
            lvState.Clear()
            lvState.View = View.Details
            If o Is Nothing Then Return

            Dim li As ListViewItem

            With lvState.Columns
                .Add("Property", 250, HorizontalAlignment.Left)
                .Add("Value", 250, HorizontalAlignment.Right)
            End With

            'state
            li = lvState.Items.Add("Version Build")
            li.SubItems.Add(o.VersionBuild)

            li = lvState.Items.Add("Version Fenteno Base")
            li.SubItems.Add(o.VersionFentenoBase)

            li = lvState.Items.Add("Service Started at")
            ' Only the service start time uses a four-digit year. The session timestamps below use
            ' two digits.
            li.SubItems.Add(Format(o.StartedAt, "yyyy-MM-dd HH:mm:ss"))

            'thread counts
            li = lvState.Items.Add("Thread Count")
            ' The thread rows all come from the worker block. The min row shows LimitBalance, not
            ' a separate minimum field.
            li.SubItems.Add(o.Worker.Count)

            li = lvState.Items.Add("Thread Max")
            li.SubItems.Add(o.Worker.LimitMax)

            li = lvState.Items.Add("Thread Min")
            li.SubItems.Add(o.Worker.LimitBalance)

            'session include sessions count, last terminated and avg connections
            li = lvState.Items.Add("Sessions Active Count")
            li.SubItems.Add(o.Sessions.Active.Count)

            li = lvState.Items.Add("Sessions Terminated Count")
            li.SubItems.Add(o.Sessions.Terminated.SessionsCount)

            li = lvState.Items.Add("Sessions Terminated Total Seconds")
            ' Format "0.0" rounds to one decimal, so 1234.567 seconds shows as 1234.6.
            li.SubItems.Add(Format(o.Sessions.Terminated.SessionsAccessSeconds, "0.0"))

            li = lvState.Items.Add("Sessions Most so far")
            li.SubItems.Add(o.Sessions.MostSoFar)

            li = lvState.Items.Add("Sessions Default Timeout minutes")
            li.SubItems.Add(o.Sessions.DefaultTimeOutMinutes)

            'alrivik
            Dim i As Integer
            ' Product rows are optional. Any exception here, such as Products or its Item array
            ' being Nothing, is swallowed, so the session and worker lists are still built.
            Try
                For i = 0 To o.Products.Item.Length - 1
                    With o.Products.Item(i)
                        ' The label joins code and description with a slash, and the value cell
                        ' holds version, a space, then build date.
                        li = lvState.Items.Add("Fenteno " & .Code & "/" & .Description)
                        li.SubItems.Add(.Version & " " & Format(.BuildDate, "yy/MM/dd HH:mm:ss"))
                    End With
                Next
            Catch ex As Exception

            End Try

            'sessions
            With lvSessions.Columns
                ' There are 24 columns, so each session row must end with 24 cells, counting its
                ' first one, for the timeout value to land under its own header.
                .Add("Start Time", 110, HorizontalAlignment.Left)
                .Add("Last Access", 110, HorizontalAlignment.Left)
                .Add("ID", 120, HorizontalAlignment.Left)
                .Add("Client Ref", 200, HorizontalAlignment.Left)
                .Add("Last Procedure", 100, HorizontalAlignment.Left)
                .Add("Logon Status", 70, HorizontalAlignment.Left)
                .Add("Elapsed Sec", 70, HorizontalAlignment.Right)
                .Add("Last Access Sec", 70, HorizontalAlignment.Right)
                .Add("Total Secs", 70, HorizontalAlignment.Right)
                .Add("Access Count", 70, HorizontalAlignment.Right)
                .Add("Trans Count", 70, HorizontalAlignment.Right)
                .Add("Data Count", 70, HorizontalAlignment.Right)
                .Add("SL Count", 70, HorizontalAlignment.Right)
                .Add("SL Per Second", 70, HorizontalAlignment.Right)
                .Add("SR Count", 70, HorizontalAlignment.Right)
                .Add("SR Per Second", 70, HorizontalAlignment.Right)
                .Add("SR Trans Count", 70, HorizontalAlignment.Right)
                .Add("DR Count", 70, HorizontalAlignment.Right)
                .Add("DR Per Second", 70, HorizontalAlignment.Right)
                .Add("DR Trans Count", 70, HorizontalAlignment.Right)
                .Add("DL Count", 70, HorizontalAlignment.Right)
                .Add("DL Per Second", 70, HorizontalAlignment.Right)
                .Add("DL Trans Count", 70, HorizontalAlignment.Right)
                .Add("Timeout Min.", 70, HorizontalAlignment.Right)
            End With
            Try
                If o.Sessions.Active.Count > 0 Then

                    ' The loop end comes from UBound of the Item array, not from Active.Count.
                    ' Count only decides whether the loop runs at all.
                    For i = 0 To UBound(o.Sessions.Active.Item, 1)
                        With o.Sessions.Active.Item(i)
                            Dim il As ListViewItem = lvSessions.Items.Add(Format(.Access.StartTime, "yy/MM/dd HH:mm:ss"))
                            il.SubItems.Add(Format(.Access.LastTime, "yy/MM/dd H:mm:ss"))
                            il.SubItems.Add(.SessionID)
                            il.SubItems.Add(.ClientReference)
                            il.SubItems.Add(.Access.LastProcName)

                            ' A killed logon replaces the On/Off text with the kill time.
                            If .LogonKilled Then
                                il.SubItems.Add("Killed at " & Format(.LogonKilledAt, "yy/MM/dd HH:mm:ss"))
                            Else
                                ' IIf returns Object, which is passed to SubItems.Add as its
                                ' string argument.
                                il.SubItems.Add(IIf(.LogonDone, "On", "Off"))
                            End If
                            il.SubItems.Add(.Access.ElapsedSecSinceStart)
                            il.SubItems.Add(.Access.ElapsedSecLastAccess)
                            il.SubItems.Add(Format(.Access.TotalSeconds, "0.0"))
                            il.SubItems.Add(.Access.Count)
                            il.SubItems.Add(.Access.TransactionCount)
                            il.SubItems.Add(.Access.DataFieldCount)

                            ' Only Queries(1) to Queries(4) are read, in column order. If one
                            ' fails, the later query cells of that row are left blank.
                            If Not .Access.Queries Is Nothing Then
                                Try
                                    'select
                                    With .Access.Queries(1)
                                        il.SubItems.Add(.Count)
                                        ' VB's / always divides in floating point, so 30 queries
                                        ' over 12 seconds shows as 2.50.
                                        il.SubItems.Add(Format(.Count / .Seconds, "0.00"))
                                    End With
                                    'select read
                                    With .Access.Queries(2)
                                        il.SubItems.Add(.Count)
                                        il.SubItems.Add(Format(.Count / .Seconds, "0.00"))
                                        il.SubItems.Add(.TransactionCount)
                                    End With
                                    'data read
                                    With .Access.Queries(3)
                                        il.SubItems.Add(.Count)
                                        il.SubItems.Add(Format(.Count / .Seconds, "0.00"))
                                        il.SubItems.Add(.TransactionCount)
                                    End With
                                    'data list
                                    With .Access.Queries(4)
                                        il.SubItems.Add(.Count)
                                        il.SubItems.Add(Format(.Count / .Seconds, "0.00"))
                                        il.SubItems.Add(.TransactionCount)
                                    End With
                                Catch ex As Exception
                                    ' SubItems counts the first cell, so the fixed cells reach 12,
                                    ' then Queries(1) brings 14, (2) 17, (3) 20 and (4) 23. If
                                    ' Queries(3) throws after Queries(2) finished at 17, blanks
                                    ' fill up to 23, and the timeout below becomes cell 24.
                                    Do While il.SubItems.Count < lvSessions.Columns.Count - 1
                                        il.SubItems.Add("")
                                    Loop
                                End Try
                            End If
                            ' The timeout is always the last cell of the row, matching the final
                            ' Timeout Min. column.
                            il.SubItems.Add(.Access.TimeoutMinutes.ToString)
                        End With
                    Next
                End If
            Catch ex As Exception
                ' A session failure is shown as information and stops only the session list. Rows
                ' added before the failure stay, and the worker list is still built.
                MsgBox(ex.Message, MsgBoxStyle.Information)
            End Try

            'worker
            With lvWorkers.Columns
                .Add("ID", 70, HorizontalAlignment.Left)
                .Add("Status", 100, HorizontalAlignment.Left)
                .Add("Start Status", 100, HorizontalAlignment.Left)
                .Add("Paging", 100, HorizontalAlignment.Left)
                .Add("Connection Failure", 130, HorizontalAlignment.Left)
            End With
            ' Same pattern as sessions: Count guards the loop and UBound of Item sets its end.
            If o.Worker.Count > 0 Then
                For i = 0 To UBound(o.Worker.Item, 1)
                    With o.Worker.Item(i)
                        li = lvWorkers.Items.Add(.ID.ToString)
                        li.SubItems.Add(.Status.ToString)
                        li.SubItems.Add(.StartStatus.ToString)
                        li.SubItems.Add(.QueryPagingActive.ToString)
                        li.SubItems.Add(.ConnectionFailure.ToString)
                    End With
                Next
            End If

        Catch ex As Exception
            ' Failures outside the inner handlers end up here, such as the report call itself or a
            ' Nothing worker block. Lists filled before the failure stay as they are.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmSettings.Click

        Try
            Dim o As New wnSettings
            ' The dialog result is ignored, so the lists are refreshed even when the settings
            ' window is cancelled.
            o.ShowDialog()
            Call cmRefresh_Click(Nothing, Nothing)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub wnStandard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            'suffix the url
            Text = Text & " " & Common.Agora_Fenteno.Url
            ' The default stays in place when reading the version throws, because the inner Catch
            ' swallows the failure.
            _VersionBuild = "unknown"
            Try
                _VersionBuild = Common.Agora_Fenteno.VersionBuild
            Catch
            End Try

            ' Fills all three lists on first show.
            Call cmRefresh_Click(Nothing, Nothing)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private _VersionBuild As String = ""

    Private Sub cmRestartServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmRestartServer.Click

        Try

            Beep()
            ' DefaultButton2 makes No the default, so pressing Enter does not restart. The service
            ' URL in the title shows which service would be reset.
            If MsgBox("Restart the Web Service", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Common.Agora_Fenteno.Url) = MsgBoxResult.Yes Then
                Cursor.Current = Cursors.WaitCursor
                ' DoEvents lets the wait cursor paint before the blocking Reset call.
                Application.DoEvents()
                Call Common.Agora_Fenteno.Reset("")
                ' cmRefresh_Click reports its own errors, so a failed refresh does not reach the
                ' Catch below. Only a Reset failure does.
                Call cmRefresh_Click(Nothing, Nothing)
                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception
            ' The normal cursor reset above is skipped when Reset throws, so it is restored here.
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmFentenoUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmFentenoUpdates.Click

        Dim sError As String = ""

        Try

            ' The gateway object is created once and kept on Common, so later clicks reuse it.
            If Common.oAgora Is Nothing Then
                Common.oAgora = New Global.Agora.Gateway.csAgora
            End If

            ' The identity string has the form product/computer@domain:user.
            Dim oSystemUser As String = Application.ProductName _
                                    & "/" & SystemInformation.ComputerName _
                                    & "@" & SystemInformation.UserDomainName _
                                    & ":" & SystemInformation.UserName

            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            'SessionStart
            Dim oCommon As String = Replace(Common.Agora_Fenteno.Url.ToLower, ".admin", ".alrivik")
            If Not Common.oAgora.System.SessionStart( _
              Global.Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, sError, _
              Common.Agora_Fenteno.Url, oSystemUser) Then
                MessageBox.Show(sError, "Error Start", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Disabling the button stops further session attempts from this window after a
                ' failed start.
                cmFentenoUpdates.Enabled = False
                Return
            End If

            Dim o As New Global.Agora.CommonUI.UserLogon(Common.oAgora)
            ' Once SessionStart has succeeded, a logon that does not go through must still shut
            ' the session down before returning.
            If Not o.Show Then
                'failed to connect the database
                If Not Common.oAgora.System.SessionShutdown(sError) Then
                    Common.oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Failed to shutdown")
                End If
                Return
            End If

            'initiate common stuff
            If Not Common.oAgora.Fenteno.System.Start(sError) Then
                MessageBox.Show(sError, "Error User Logon", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Call Common.oAgora.System.SessionShutdown(sError)
                Return
            End If

            Cursor.Current = Cursors.Default
            Application.DoEvents()

            Dim oFentenoUpdates As New wnFentenoUpdates
            oFentenoUpdates.ShowDialog()

            ' Shutdown runs after the modal updates window closes, so the session lasts exactly as
            ' long as that window.
            Call Common.oAgora.System.SessionShutdown(sError)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Try
                ' This shutdown is best effort and its errors are swallowed, so only the original
                ' error message is shown.
                Call Common.oAgora.System.SessionShutdown(sError)
            Catch
            End Try
        Finally
            ' Finally resets the cursor on every exit, including the early Returns above that skip
            ' the reset on the success path.
            Cursor.Current = Cursors.Default
        End Try

    End Sub
End Class

' Main window: it opens a session against the service named in cbWebServiceURL, runs the logon
' dialog and the Fenteno start, and only then enables the sample buttons, each of which opens its
' own modal window. Session state lives in shared fields such as oAgora, SessionID and
' BusinessUnit, which the handlers read and reset. Ending the session, closing the window and a
' declined logon each go through SessionShutdown. A separate test handler opens two independent
' sessions of its own and runs one query in each.
Namespace Sample2
Public Class MainMenu

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ' ################## Samples ####################

    ' ################# Open / close force ####################

    Private Sub cmSample1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample1.Click
        ' Each click builds a new window, and ShowDialog blocks until the user closes it, so only
        ' one sample runs at a time from this menu.
        Dim oPV As wnSample1
        oPV = New wnSample1
        oPV.ShowDialog()
    End Sub

    Private Sub cmSample2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample2.Click
        Dim oPV As wnSample2
        oPV = New wnSample2
        oPV.ShowDialog()
    End Sub

    Private Sub cmSample3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample3.Click
        Dim oPV As wnSample3
        oPV = New wnSample3
        oPV.ShowDialog()
    End Sub

    Private Sub cmSample4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample4.Click
        Dim oPV As wnSample4
        oPV = New wnSample4
        oPV.ShowDialog()
    End Sub

    Private Sub cmSample5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample5.Click
        Dim oPV As wnSample5
        oPV = New wnSample5
        oPV.ShowDialog()
    End Sub

    Private Sub cmSample6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample6.Click
        Dim oPV As wnSample6
        oPV = New wnSample6
        oPV.ShowDialog()
    End Sub

    Private Sub cmSessionStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSessionStart.Click
        Dim strErrorMsg As String
        Dim strUser As String
        Dim oLogon As Agora.CommonUI.UserLogon
        Try
            strErrorMsg = ""
            ' Both controls stay disabled while the start runs, so a second click cannot begin
            ' another session; the session-start failure and the exception handler re-enable the
            ' start button.
            cmSessionStart.Enabled = False
            gbSamples.Enabled = False
            ' The user string joins product, machine, domain and account; for example, product
            ' Sample2 on machine PC1 in domain CORP for account user1 gives
            ' "Sample2/PC1@CORP:user1".
            strUser = System.Windows.Forms.Application.ProductName & "/" & _
                      System.Windows.Forms.SystemInformation.ComputerName & _
                       "@" & System.Windows.Forms.SystemInformation.UserDomainName & _
                    ":" & System.Windows.Forms.SystemInformation.UserName
            ' The service address is whatever text the combo box holds, so a typed address is used
            ' just like a listed one; on failure the shared SessionID is blanked so other code
            ' sees no session.
            If oAgora.System.SessionStart(Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, strErrorMsg, cbWebServiceURL.Text, strUser) = False Then
                MessageBox.Show(strErrorMsg, "Error Start", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txSessionID.Text = ""
                SessionID = ""
                cmSessionStart.Enabled = True
                Exit Sub
            End If

            Try
                LbVersionBuild.Text = ""
                ' A failure while reading the version only changes the label and does not abort
                ' the start.
                LbVersionBuild.Text = "Version Build: " & oAgora.System.AssemblyVersion()
            Catch
                LbVersionBuild.Text = "Version unknown"
            End Try

            txSessionID.Text = oAgora.System.SessionID
            SessionID = oAgora.System.SessionID

            ' Show form to user
            oLogon = New Agora.CommonUI.UserLogon(oAgora)
            ' A declined logon reuses the end-session handler to shut the new session down and put
            ' the buttons back into the no-session state.
            If oLogon.Show() = False Then
                cmSessionEnd_Click(Nothing, Nothing)
                Exit Sub

            End If
            If oAgora.Fenteno.System.Start(strErrorMsg) = False Then
                MessageBox.Show(strErrorMsg, "Starting Alrivik", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The samples unlock only after the session start, the logon and the Fenteno start
            ' have all succeeded.
            cmSessionStart.Enabled = False
            cmSessionEnd.Enabled = True
            gbSamples.Enabled = True

        Catch ex As Exception
            ' The error is reported under the class and method name; the samples group stays
            ' disabled and only the start button is re-enabled.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            cmSessionStart.Enabled = True
        End Try
    End Sub

    Private Sub cmSessionEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSessionEnd.Click
        Dim strErrorMsg As String
        strErrorMsg = ""
        ' A failed shutdown is only reported; the controls are reset to the no-session state
        ' either way.
        If oAgora.System.SessionShutdown(strErrorMsg) = False Then
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Failed to shutdown")
        End If
        txSessionID.Text = ""
        LbVersionBuild.Text = ""
        gbSamples.Enabled = False
        cmSessionEnd.Enabled = False
        cmSessionStart.Enabled = True
    End Sub

    Private Sub MainMenu_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim strErrorMsg As String

        Try
            ' Shutdown runs on close whatever the session state, and its result and any exception
            ' are ignored, so closing the window cannot fail because of it.
            With oAgora.System
                strErrorMsg = ""
                .SessionShutdown(strErrorMsg)
            End With
        Catch
        End Try

    End Sub
    Private Sub MainMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gbSamples.Enabled = False
        cmSessionEnd.Enabled = False

        LbVersionBuild.Text = ""

        cbWebServiceURL.Items.Add("LocalClient")
        cbWebServiceURL.Items.Add("http://gateway-host.example/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Items.Add("http://localhost/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Items.Add("http://demo-host.example/Agora.WS/Alrivik.asmx")

        ' The first list entry is selected by default.
        cbWebServiceURL.Text = "LocalClient"
        ' Setting this text raises TextChanged, which also fills the shared BusinessUnit.
        TxTestBusinessUnit.Text = "PK1"
    End Sub

    Private Sub cmTest2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTest2.Click
    End Sub

    Private Sub cmTest1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTest1.Click
        Dim strFentenoReturn As String
        Dim strErrorMsg As String = ""
        strFentenoReturn = ""
        Dim oDTO As Agora.Engine.csDtoRecordSet
        Dim strConn(2) As String
        Dim i As Integer
        Dim strSQL As String
        Dim oList As Agora.Engine.csDtoQueryFeedBackList
        Dim k, l As Short
        ' This local array hides the shared oAgora inside the method, which is why the error
        ' handler below names mdSample.oAgora explicitly; the loop fills only indexes 1 and 2.
        Dim oAgora(2) As Agora.Gateway.csAgora

        ' This opens two separate scheduler sessions, each logged on as guest with its own Fenteno
        ' start, so that one query can run in each.
        For i = 1 To 2
            oAgora(i) = New Agora.Gateway.csAgora

            ' Unlike the main session, these sessions pass an empty user string and log on as
            ' guest directly instead of through the logon dialog.
            If oAgora(i).System.SessionStart(Agora.Engine.csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, strErrorMsg, cbWebServiceURL.Text, "") = False Then
                MessageBox.Show(strErrorMsg, "Error Start", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txSessionID.Text = ""
                SessionID = ""
                cmSessionStart.Enabled = True
                Exit Sub
            End If
            strConn(i) = oAgora(i).System.SessionID
            ' Any result other than OK shows the message and stops the test before any query runs.
            If oAgora(i).Users.Logon("guest", "", Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, strErrorMsg, strFentenoReturn) <> Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK Then
                MessageBox.Show(strErrorMsg, "Error User Logon", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If oAgora(i).Fenteno.System.Start(strErrorMsg) = False Then
                MessageBox.Show(strErrorMsg, "Error User Logon", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next
        oDTO = Nothing
        Try

            ' test readonly
            strSQL = "select * from [SS4.CA] where [DbC]='DEM'"
            ' ExecuteSQL returns a feedback list; when it has items, each is shown as its user
            ' message above its developer message.
            oList = oAgora(1).Fenteno.Query.ExecuteSQL(strSQL, oDTO)
            If oList.Item Is Nothing = False Then
                For k = 0 To oList.Item.Length - 1
                    MsgBox(oList.Item(k).UserMessage & vbLf & oList.Item(k).DeveloperMessage)
                Next
            End If

            ' test read write
            strSQL = "select * from [SS4.BA] where [DbC]='DEM'"
            ' This query runs on the second session, so the two queries go through separate
            ' sessions.
            oList = oAgora(2).Fenteno.Query.ExecuteSQL(strSQL, oDTO)
            If oList.Item Is Nothing = False Then
                For l = 0 To oList.Item.Length - 1
                    MsgBox(oList.Item(l).UserMessage & vbLf & oList.Item(l).DeveloperMessage)
                Next
            End If

        Catch ex As Exception
            ' mdSample.oAgora is the shared session, not the local array declared in this method.
            mdSample.oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub TxTestBusinessUnit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxTestBusinessUnit.TextChanged
        ' Blank or space-only input falls back to PK1; for example, "  " trims to "" and becomes
        ' PK1, the same default set at load.
        BusinessUnit = Trim(TxTestBusinessUnit.Text)
        If BusinessUnit = "" Then
            BusinessUnit = "PK1"
        End If
    End Sub

End Class
End Namespace

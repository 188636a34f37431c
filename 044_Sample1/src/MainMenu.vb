Namespace Sample1
Public Class MainMenu

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmSample1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample1.Click
        ' ShowDialog is modal, so the session cannot be ended from this menu while a sample window
        ' is open.
        Dim fm As wnSample1 = New wnSample1
        fm.ShowDialog()
    End Sub

    Private Sub cmSample2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample2.Click
        Dim fm As wnSample2 = New wnSample2
        fm.ShowDialog()
    End Sub

    Private Sub cmSample3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample3.Click
        Dim fm As wnSample3 = New wnSample3
        fm.ShowDialog()
    End Sub

    Private Sub cmSample4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample4.Click
        Dim fm As wnSample4 = New wnSample4
        fm.ShowDialog()
    End Sub
    Private Sub cmSample5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample5.Click
        Dim fm As wnSample5 = New wnSample5
        fm.ShowDialog()
    End Sub
    Private Sub cmSample6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample6.Click
        Dim fm As wnSample6 = New wnSample6
        fm.ShowDialog()
    End Sub

    Private LoggedOnUserHash As String = ""
    ''' <summary>
    ''' Hashes the UTF-8 bytes of the text with SHA-256 and returns them as Base64, so the 32-byte
    ''' digest always comes back as a 44-character string ending in one "=".
    ''' </summary>
    Private Function CreateLogonSHA256HashKey(ByVal StringBuffer As String) As String
        Dim aEncoding As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim aByteBuffer() As Byte = aEncoding.GetBytes(StringBuffer)

        Dim sha256 As System.Security.Cryptography.SHA256Managed = New System.Security.Cryptography.SHA256Managed()
        Dim aByteHash() As Byte = sha256.ComputeHash(aByteBuffer)
        Return Convert.ToBase64String(aByteHash)
    End Function

    Private Sub cmSessionStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSessionStart.Click
        Dim ErrMessage As String = ""
        Dim LogonMessage = ""
        Dim LogonDetails = ""
        Dim SessionStarted As Boolean = False

        Try
            ' Both are disabled while the service calls run so a second click cannot start another
            ' session. They are re-enabled only once the logon succeeds.
            cmSessionStart.Enabled = False
            gbSamples.Enabled = False

            'Set WS url 
            mdSample.Fenteno.Url = cbWebServiceURL.Text

            'Note A user ID should be allocated in the users table of the form (WST_.....) this is not an 
            'ending user or a regular agora user. This ID maybe a specific system ID or perhaps a Login 
            'using the session ID that has been obtained from a ASP.NET SESSION object
            'The following is just a simple system description and the computername be used as a user ID
            'The Web Service object is created out side this procedure and has persistance.
            Dim SessionDescription As String = String.Concat(Application.ProductName & _
            "/" & _
            SystemInformation.ComputerName & _
            "@" & _
            SystemInformation.UserDomainName & ":" & _
            SystemInformation.UserName)
            ' Set UP WebService Connection
            mdSample.Fenteno.Timeout = -1 'Infinit
            'Must Ensure that the WeBservice is at the correct version
            Try
                ' A failed version query only changes the label. It does not stop the session from
                ' starting.
                LbVersionBuild.Text = ""
                LbVersionBuild.Text = "Version Build: " & mdSample.Fenteno.VersionBuild()
            Catch ex As Exception
                LbVersionBuild.Text = "Version unknown"
            End Try


            ' Use SessionStart
            Dim SessionStart As Agora.WS.LS_SESSION_START = mdSample.Fenteno.SessionStart(mdSample.SessionID, SessionDescription, _
                   Agora.WS.LS_SESSION_CONTROL.ASSIGN_ID, "", ErrMessage)
            ' On failure the session ID is cleared and the samples group stays disabled, so no
            ' sample can run without a session.
            If SessionStart <> Agora.WS.LS_SESSION_START.OK Then
                MsgBox(ErrMessage & vbLf & vbLf & SessionStart.ToString, MsgBoxStyle.Critical)
                txSessionID.Text = ""
                mdSample.SessionID = ""
                cmSessionStart.Enabled = True
                Exit Sub
            End If

            txSessionID.Text = mdSample.SessionID
            SessionStarted = True

            ' Setup as Default Sessio ID
            mdSample.SessionID = mdSample.SessionID

            'Set Language (Neutral Culture)
            mdSample.Fenteno.LanguageSet(mdSample.SessionID, Agora.WS.LS_LANGUAGE.ENGLISH)

            ' ********************************************************************************
            ' Note Real User must be Logged on to be able to access the Agora Context Information
            ' **************************************************************************************************************************************************
            ' Initially Note Guest Access is required to be enabled or there is a need to ensure the user is validated (see Use Following)
            ' Logoff not used as only a reference usage to protect across multiple clients 
            ' ******************************************************************
            Dim UserID = Me.txUserCode.Text
            ' The canon is the upper-cased user ID, the password as typed and the session ID,
            ' joined by dots, e.g. "GUEST.pw.<session id>". It must be built after SessionStart
            ' has filled mdSample.SessionID, and the same credentials give a different hash in
            ' each session.
            Dim UserPassword As String = Me.txUserPassword.Text

            ' Create Canon from which can perform message digest
            Dim Canon As String = UCase(UserID) & "." & UserPassword & "." & mdSample.SessionID 'Guest is a special system user ID

            ' Get SHA256 Message Digest  
            Dim CanonHashKey As String = CreateLogonSHA256HashKey(Canon)
            ' Login (BU optional)
            Dim UserLogon As Agora.WS.LS_USER_VALIDATE = mdSample.Fenteno.UserLogon(mdSample.SessionID, CanonHashKey, "", 0, _
                              Agora.WS.LS_USER_VALIDATE_MODE.NORMAL, LogonMessage, LogonDetails)
            If UserLogon = Agora.WS.LS_USER_VALIDATE.OK Then
                ' The logon hash is kept because UserLogoff must be sent the same hash. An empty
                ' value means no user is logged on, which is what the end-session handler checks.
                LoggedOnUserHash = CanonHashKey
                If LogonMessage <> "" Then 'Error Message 
                    MsgBox(LogonMessage, MsgBoxStyle.Information, mdSample.Fenteno.LanguageTransMes(mdSample.SessionID, "@LOGON"))
                End If
            Else 'Error of some sort 
                ' Cleared before the session is ended below, so no logoff is attempted for a user
                ' whose logon failed.
                LoggedOnUserHash = ""
                MsgBox(LogonMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mdSample.Fenteno.LanguageTransMes(mdSample.SessionID, "@LOGON"))
                ' Ends the half-started session and, through its Finally block, disables the
                ' samples and re-enables Start Session.
                cmSessionEnd_Click(Nothing, Nothing)
                cmSessionStart.Enabled = True
                Exit Sub
            End If
            ' **************************************************************************************************************************************************
            cmSessionStart.Enabled = False
            cmSessionEnd.Enabled = True

            gbSamples.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            If SessionStarted Then
                cmSessionEnd_Click(Nothing, Nothing)
            End If
            cmSessionStart.Enabled = True
        End Try
    End Sub

    Private Sub cmSessionEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSessionEnd.Click
        Dim ErrMessage As String = ""
        Dim ErrExtendedMessage As String = ""

        Try
            LbVersionBuild.Text = ""
            ' If User logged be sure to Logoff 
            If LoggedOnUserHash <> "" Then 'User Was Logged On 
                mdSample.Fenteno.UserLogoff(mdSample.SessionID, LoggedOnUserHash, ErrMessage, ErrExtendedMessage)
                If ErrMessage <> "" Then
                    MsgBox(ErrMessage, MsgBoxStyle.Exclamation, "User Logoff")
                End If
            End If
            txSessionID.Text = ""
            ' Terminate is tried even when the logoff reported an error.
            Dim SessionTerminate As Agora.WS.LS_SESSION_TERMINATE = mdSample.Fenteno.SessionTerminate(mdSample.SessionID)
            If SessionTerminate <> Agora.WS.LS_SESSION_TERMINATE.OK Then
                MsgBox(SessionTerminate.ToString, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        Finally
            ' These run whether or not the service calls threw, so the form always returns to its
            ' logged-off state.
            gbSamples.Enabled = False
            cmSessionEnd.Enabled = False
            cmSessionStart.Enabled = True
            ' Drops any cookies the proxy held, so the next session starts without them.
            mdSample.Fenteno.CookieContainer = Nothing
        End Try
    End Sub

    Private Sub MainMenu_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Terminate Session
        Try
            mdSample.Fenteno.SessionTerminate(mdSample.SessionID)
        Catch ex As Exception
            ' The form is closing, so a service that cannot be reached is ignored.
        End Try
        ' Note Web Service Aborts are automatically Logged off
    End Sub

    Private Sub MainMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gbSamples.Enabled = False
        cmSessionEnd.Enabled = False
        LbVersionBuild.Text = ""
        ' The last address entered is used as typed when a session starts. These entries are only
        ' choices.
        cbWebServiceURL.Items.Add("http://localhost/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Items.Add("http://localhost:1586/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Items.Add("http://server.example/Agora.WS/Alrivik.asmx")
        ' The default address is the proxy's, which comes from the web-service URL setting.
        cbWebServiceURL.Text = mdSample.Fenteno.Url
        TxTestBusinessUnit.Text = "PK1"

    End Sub

    Private Sub cmSample7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSample7.Click
        Dim fm As wnSample7 = New wnSample7
        fm.ShowDialog()
    End Sub

    Private Sub TxTestBusinessUnit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxTestBusinessUnit.TextChanged
        ' Blank or whitespace-only input falls back to "PK1", the same value Load puts in the box,
        ' so BusinessUnit is never empty.
        mdSample.BusinessUnit = Trim(TxTestBusinessUnit.Text)
        If mdSample.BusinessUnit = "" Then
            mdSample.BusinessUnit = "PK1"
        End If
    End Sub
End Class
End Namespace

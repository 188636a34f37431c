' Checks and loads the e-mail settings for the setup form. Check_Fields validates the on-screen
' fields for the selected mail system before they are accepted. EmailPopulate reads each stored
' "LS_MAL" setting into the late-bound mail object, substituting a default whenever
' EngineBase.ClientFind returns True. It then sets TestPassed through EmailCheckAllData, so a
' stored test flag only holds while the loaded values are still complete.
Option Strict Off
Option Explicit On

Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required fields are checked in screen order. The first blank one shows a translated message,
    ''' takes focus and returns False, so the user fixes one field at a time. SMTP does not require
    ''' a password but Lotus does. If none of the three option buttons is checked, for example for
    ''' VIM, no field is checked and the result is True.
    ''' </summary>
    Private Function Check_Fields() As Boolean
        ' Comparing True to each Checked property is just a test of which option button is
        ' selected.
        Const CK_OK As Boolean = True
        Const ERROR_WITH_FIELD As Boolean = False
        If CK_OK = optMAPI.Checked Then
            If Trim(txtProfile.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@USER_PROF_REQ"), MsgBoxStyle.Information, Me.Text)
                txtProfile.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If
        ElseIf CK_OK = optSMTP.Checked Then

            If Trim(txtServer.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@SERVER_NAME_RE"), MsgBoxStyle.Information, Me.Text)
                txtServer.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If
            If Trim(txtReplyAddress.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@REPLY_ADD_REQ"), MsgBoxStyle.Information, Me.Text)
                txtReplyAddress.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If
            If Trim(txtLogon.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@EMAIL_SET_ERR1"), MsgBoxStyle.Information, Me.Text)
                txtLogon.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If
        ElseIf CK_OK = optLotus.Checked Then
            If Trim(txtServer.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@SERVER_NAME_RE"), MsgBoxStyle.Information, Me.Text)
                txtServer.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If

            If Trim(txtReplyAddress.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@REPLY_ADD_REQ"), MsgBoxStyle.Information, Me.Text)
                txtReplyAddress.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If

            If Trim(txtLogon.Text) = "" Then
                ' Unlike the other messages, this one passes a second key, which becomes part of
                ' the generic mandatory-field message.
                MsgBox(EngineBase.TranslateMes("@MANDATORY_FLD", "@LOGON"), MsgBoxStyle.Information, Me.Text)
                txtLogon.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If
            If Trim(txtPassword.Text) = "" Then
                MsgBox(EngineBase.TranslateMes("@EMAIL_SET_ERR2"), MsgBoxStyle.Information, Me.Text)
                txtPassword.Focus()
                Check_Fields = ERROR_WITH_FIELD
                Exit Function
            End If
        End If

        Check_Fields = True
    End Function

    Private Sub cmdAssistProfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAssistProfile.Click

        ' The wait cursor covers the profile lookup and is reset once the lookup returns.
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Dim KeyFound As String
        KeyFound = EngineBase.oEmailSettings.GetProfile()
        ' A Nothing result leaves the text the user already typed untouched.
        If Not IsNothing(KeyFound) Then txtProfile.Text = KeyFound

        Me.Cursor = Windows.Forms.Cursors.Default

    End Sub
    Private Sub cmdAssistServer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAssistServer.Click

    End Sub

    ''' <summary>
    ''' Runs in a fixed sequence: mail system first, then the common fields, then the Lotus
    ''' overrides (which depend on MailSystem), and TestPassed last, because it validates everything
    ''' loaded before it.
    ''' </summary>
    Public Sub EmailPopulate(ByRef oEMail As Object)

        Dim KeyFound As String = ""

        ' A True result from ClientFind takes the fallback branch. Here that means SMTP is the
        ' default mail system.
        If EngineBase.ClientFind("LS_MAL", "MailClient", KeyFound) = True Then
            oEMail.MailSystem = LS_EMAIL_TYPE.IS_SMTP
        Else

            ' Both names and numeric codes are accepted, compared without regard to case or
            ' padding. For example, " smtp " and "10" both give SMTP. Lotus has no numeric alias.
            Select Case Trim(UCase(KeyFound))
                Case "MAPI", "1"
                    oEMail.MailSystem = LS_EMAIL_TYPE.IS_MAPI
                Case "SMTP", "10"
                    oEMail.MailSystem = LS_EMAIL_TYPE.IS_SMTP
                Case "VIM", "2"
                    oEMail.MailSystem = LS_EMAIL_TYPE.IS_VIM
                Case "LOTUS"
                    oEMail.MailSystem = LS_EMAIL_TYPE.IS_LOTUS
                Case Else
                    ' An unrecognised value is reported through SystemWarning and then treated as
                    ' SMTP, so loading carries on.
                    EngineBase.SystemWarning("EmailPopulate", "Mail setting in check " & KeyFound)
                    oEMail.MailSystem = LS_EMAIL_TYPE.IS_SMTP
            End Select
        End If

        If EngineBase.ClientFind("LS_MAL", "Timeout", KeyFound) = True Then
            oEMail.Timeout = 30
        Else
            ' Val returns 0 for text that does not start with a number, so "abc" gives a timeout
            ' of 0 rather than the default of 30.
            oEMail.Timeout = Val(KeyFound)
        End If

        If EngineBase.ClientFind("LS_MAL", "ProfileName", KeyFound) = True Then
            oEMail.ProfileName = ""
        Else
            oEMail.ProfileName = KeyFound
        End If

        If EngineBase.ClientFind("LS_MAL", "SMTPServer", KeyFound) = True Then
            oEMail.servername = ""
        Else
            oEMail.servername = KeyFound
        End If


        If EngineBase.ClientFind("LS_MAL", "SMTPPort", KeyFound) = True Then
            oEMail.SMTPPortNumber = 25
        Else
            ' CShort raises an exception when the stored text is not numeric or lies outside the
            ' Short range (for example "70000"), and this ends the whole populate.
            oEMail.SMTPPortNumber = CShort(KeyFound)
        End If

        If EngineBase.ClientFind("LS_MAL", "POPPort", KeyFound) = True Then
            oEMail.POPPortNumber = 110
        Else
            oEMail.POPPortNumber = CShort(KeyFound)
        End If

        If EngineBase.ClientFind("LS_MAL", "MAIL_USERNAME", KeyFound) = True Then
            oEMail.UserName = ""
        Else
            oEMail.UserName = KeyFound
        End If

        If EngineBase.ClientFind("LS_MAL", "MAIL_PASSWORD", KeyFound) = True Then
            oEMail.Password = ""
        Else
            ' The stored password is passed through SecretDecode before it is assigned, and the
            ' same is done for the Lotus password below.
            oEMail.Password = EngineBase.SecretDecode((KeyFound))
        End If

        If EngineBase.ClientFind("LS_MAL", "MAIL_REPLY", KeyFound) = True Then
            oEMail.ReplyAddress = ""
        Else
            oEMail.ReplyAddress = KeyFound
        End If
        'Lotus Notes Section
        If oEMail.MailSystem = LS_EMAIL_TYPE.IS_LOTUS Then
            If EngineBase.ClientFind("LS_MAL", "LOTUS_SERVER", KeyFound) = True Then
                ' For Lotus, these keys replace the server, user, password and reply values read
                ' above. Nothing here still counts as blank in EmailCheckAllData, because Trim
                ' turns Nothing into "".
                oEMail.servername = Nothing
            Else
                oEMail.servername = KeyFound
            End If
            If EngineBase.ClientFind("LS_MAL", "LOTUS_FILE", KeyFound) = True Then
                oEMail.UserName = Nothing
            Else
                ' LOTUS_FILE is stored in UserName, which is the field EmailCheckAllData checks
                ' for Lotus.
                oEMail.UserName = KeyFound
            End If
            If EngineBase.ClientFind("LS_MAL", "LOTUS_PASSWORD", KeyFound) = True Then
                oEMail.Password = ""
            Else
                oEMail.Password = EngineBase.SecretDecode((KeyFound))
            End If
            If EngineBase.ClientFind("LS_MAL", "LOTUS_REPLY", KeyFound) = True Then
                oEMail.ReplyAddress = ""
            Else
                oEMail.ReplyAddress = KeyFound
            End If
        End If

        ' TestPassed becomes True only when the stored flag is a yes and EmailCheckAllData accepts
        ' the loaded values. A missing flag, or any other value, gives False.
        If EngineBase.ClientFind("LS_MAL", "PassedTest", KeyFound) = True Then
            oEMail.TestPassed = False
        ElseIf EngineBase.IsYes(KeyFound) = True Then
            oEMail.TestPassed = EmailCheckAllData(oEMail)
        Else
            oEMail.TestPassed = False
        End If

        oEMail.MailLanguage = EngineBase.ec.Translation

    End Sub
    ''' <summary>
    ''' Mirrors Check_Fields but works on the loaded object rather than the controls, so there are
    ''' no messages and the result is just pass or fail. A MailSystem outside the four cases passes.
    ''' </summary>
    Private Function EmailCheckAllData(ByRef oEMail As Object) As Boolean

        Select Case oEMail.MailSystem
            Case LS_EMAIL_TYPE.IS_MAPI
                ' An empty Then branch means success, and control drops to the True at the end.
                If Trim(oEMail.ProfileName) <> "" Then
                Else
                    EmailCheckAllData = False
                    Exit Function
                End If

            Case LS_EMAIL_TYPE.IS_SMTP

                ' SMTP also needs both ports to be non-zero. For example, a stored SMTPPort of "0"
                ' becomes 0 through CShort and fails here, while a missing key defaults to 25 and
                ' passes.
                If Trim(oEMail.servername) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf Trim(oEMail.UserName) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf oEMail.POPPortNumber = 0 Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf oEMail.SMTPPortNumber = 0 Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf Trim(oEMail.ReplyAddress) <> "" Then
                Else
                    EmailCheckAllData = False
                    Exit Function
                End If

            ' VIM needs only a user name and a server.
            Case LS_EMAIL_TYPE.IS_VIM
                If Trim(oEMail.UserName) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf Trim(oEMail.servername) <> "" Then
                Else
                    EmailCheckAllData = False
                    Exit Function
                End If
            Case LS_EMAIL_TYPE.IS_LOTUS
                ' Lotus requires the password as well, matching the Lotus branch of Check_Fields.
                If Trim(oEMail.servername) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf Trim(oEMail.UserName) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf Trim(oEMail.ReplyAddress) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                ElseIf Trim(oEMail.Password) = "" Then
                    EmailCheckAllData = False
                    Exit Function
                End If

        End Select

        EmailCheckAllData = True

    End Function
End Class

Imports Microsoft.Win32

#Region " Agora MapiHandler Class "
''' <summary>
''' Sends one email through the late-bound "MAPI.Session" COM object. The constructor logs on,
''' creates a message in the outbox, and adds one recipient, the subject, the body and the
''' attachments. Send then sends the message and logs off in every case, so each instance sends
''' once. Failures reach the caller as a plain Exception that carries only the original message.
''' </summary>
Public Class MapiHandler

    Public Sub Send()

        Try

            mNewMessage.Send()

        Catch ex As Exception

            Throw New System.Exception(ex.Message)

        Finally

            ' Logoff runs on success and on failure, which ends the session that the constructor
            ' opened.
            mSession.Logoff()

        End Try

    End Sub

    ''' <summary>
    ''' These are Object fields, so every member call on them is resolved at run time.
    ''' </summary>
    Dim mOutBox As Object
    Dim mNewMessage As Object
    Dim mRecipients As Object
    Dim mOneRecip As Object
    Dim mSession As Object
    Dim mAttachments As Object

    Public Sub New(ByVal sendto As String, ByVal subject As String, ByVal body As String, ByVal attachments As System.Collections.ArrayList)

        Try

            Dim fname As String
            Dim i As Integer
            i = 0
            mSession = StartMessagingAndLogon()
            mOutBox = mSession.Outbox()
            mNewMessage = mOutBox.Messages.Add

            ' to add recipient
            mRecipients = mNewMessage.Recipients
            mOneRecip = mRecipients.Add

            With mOneRecip
                .Name = sendto
                .Type = 1
                .Resolve()
            End With


            ' add subject and the text body
            With mNewMessage

                .Subject = subject
                .Text = body

                mAttachments = .Attachments
                ' Each entry must be a file path string. The attachment is named by the file name
                ' alone, and i numbers the attachments from 1.
                For Each fname In attachments
                    i = i + 1
                    mAttachments.Add(System.IO.Path.GetFileName(fname), i, 1, fname)
                Next

            End With


        Catch ex As Exception

            ' If the failure came after logon, the session is closed before the exception is
            ' thrown again. If logon itself failed, mSession is still Nothing.
            If Not mSession Is Nothing Then
                mSession.Logoff()
            End If
            Throw New System.Exception(ex.Message)

        End Try

    End Sub

    Private Function StartMessagingAndLogon() As Object

        Const cDefaultProfile As String = "DefaultProfile"
        Dim reg As String
        Dim mySession As Object
        Dim Profile As String

        StartMessagingAndLogon = Nothing
        mySession = Nothing

        Try

            mySession = CreateObject("MAPI.Session")
            ' The first attempt uses the default profile and shows no dialog.
            mySession.Logon(ShowDialog:=False, NewSession:=True)  ' using default profile

        Catch ex As Exception

            Select Case Err.Number

                Case -2147221231 ' "Bad or missing profile"
                    ' we will try different profile

                    Select Case System.Environment.OSVersion.Version.Major
                        ' Major versions 5 and 6 use the same key; any other version throws
                        ' instead of retrying.
                        Case 5  ' windows 2000 the new registry storage, this path works on Win2000
                            reg = "Software\Microsoft\Windows NT\CurrentVersion\Windows Messaging Subsystem\Profiles"
                        Case 6 ' Vista or Server 2008
                            reg = "Software\Microsoft\Windows NT\CurrentVersion\Windows Messaging Subsystem\Profiles"
                        Case Else
                            Throw New System.Exception("Unidentified or unsupported operating system.  " & vbCrLf & "Unable to log onto messaging subsystem.")
                    End Select

                    ' using default profile
                    Profile = RegValue(reg, cDefaultProfile)
                    ' The retry names the profile read from the user's registry. If this call
                    ' fails, its exception leaves the function without further handling.
                    mySession.Logon(ProfileName:=Profile, ShowDialog:=False)

                Case Else

                    Throw New System.Exception("An error occured while attempting to connect to the email system on this computer." & vbCrLf & _
                     "Error Number: " & Err.Number & vbCrLf & _
                     "Description: " & Err.Description)

            End Select

        End Try

        StartMessagingAndLogon = mySession

    End Function

    ''' <summary>
    ''' Reads a value under HKEY_CURRENT_USER. Returns "" if the key is missing or reading fails; if
    ''' the value name is absent, GetValue yields Nothing.
    ''' </summary>
    Private Function RegValue(ByVal Key As String, ByVal ValueName As String) As String

        Dim k As RegistryKey
        Dim ker As RegistryKey

        k = Registry.CurrentUser
        RegValue = ""

        Try

            ker = k.OpenSubKey(Key)
            If Not ker Is Nothing Then
                RegValue = ker.GetValue(ValueName)
                ker.Close()
            End If

        Catch er As Exception

            Exit Function

        Finally
        End Try

    End Function

End Class
#End Region ' MapiHandler Class

' Wraps one session with the Agora web service behind a System.Data ConnectionState. The
' constructor reads settings from a semicolon-separated connection string and then starts a
' session at once, so each instance holds a session id from creation. Setting State to Open logs
' the user on with a SHA-256 key built from the username, password and session id. Setting Closed
' or Broken logs off, and Broken also ends the session. A close asked for while Fetching is true
' is held back and carried out when Fetching goes false; MyAgoraClass is the service client each
' connection owns.
Imports Agora.DataProvider.Agora.WS.Fenteno

Class InternalConnection

#Region "Class fields"

    ''' <summary>
    ''' Used as the service address when the connection string has no URL key.
    ''' </summary>
    Private mURL As String = "LocalClient"
    Private mUserName As String = ""
    Private mPassword As String = ""
    Private mSilentLogon As Boolean
    Private mSilentRunning As Boolean = True
    Private mConnectionString As String
    Private mLanguage As LS_LANGUAGE = LS_LANGUAGE.ENGLISH
    Private mPooled As Boolean = False
    Private mDebugging As Boolean = False
    Private mState As ConnectionState = ConnectionState.Closed
    Private mId As Integer
    Private mSessionId As String = ""
    Private mClientReference As String = ""
    Private mAgora As MyAgoraClass
    Private mAvailable As Boolean = False 'NB. This is when the connection is fully operational only (ie. not busy)
    Private mLoggedOn As Boolean = False
    Private mLogTitle As Object = "INTERNAL CONNECTION "
    ''' <summary>
    ''' Passed to UserLogon; stays 0 unless the TIMEOUT key sets it, and a value outside the Int16
    ''' range leaves it unchanged.
    ''' </summary>
    Private mTimeoutInMinutes As Int16 = 0
    Private mIntegratedSecurity As Boolean = False
    ''' <summary>
    ''' True when a Close arrived while Fetching was set; the Fetching setter then closes once
    ''' fetching ends.
    ''' </summary>
    Private mProvisionallyClosed As Boolean = False
    Private mFetching As Boolean = False

#End Region

#Region "Class constructor and destructor"
    ''' <summary>
    ''' Order matters: the client must exist before Start uses it, and the string must be parsed
    ''' before Start so that URL, username and language are set. Any failure is re-raised as a new
    ''' exception carrying only the message.
    ''' </summary>
    Public Sub New(ConnectionString As String, Id As Integer, mdefaultuid As String, mdefaultpwd As String)

        Try
            Me.mId = Id

            Me.mAgora = New MyAgoraClass(Me)
            If Me.mAgora Is Nothing Then
                Throw New Exception("Unable to instantiate Agora web services client stubs: Agora.WS.Fenteno.Alrivik")
            End If

            Me.mConnectionString = ConnectionString

            ParseConnectionString(mConnectionString)

            Me.mSessionId = Start(Me.mURL, Me.mUserName, mPassword)

        Catch ex As Exception
            Throw New Exception(ex.Message) 'Cannot instantiate a connection, re-raise the problem
        End Try

    End Sub
#End Region

#Region "Class properties"
    Public Property Fetching As Boolean
        Get
            Return Me.mFetching
        End Get
        Set(value As Boolean)
            Me.mFetching = value
            ' Turning Fetching off completes a close that the State setter deferred; turning it on
            ' never closes anything.
            If Me.mFetching = False And Me.mProvisionallyClosed Then
                Me.Close()
            End If
        End Set
    End Property


    Public Property Available As Boolean
        Get
            Return Me.mAvailable
        End Get
        Set(value As Boolean)
            Me.mAvailable = value
        End Set
    End Property

    Public ReadOnly Property SessionId As String
        Get
            Return Me.mSessionId
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return Me.mId
        End Get
    End Property

    Public ReadOnly Property ConnectionString As String
        Get
            Return Me.mConnectionString
        End Get
    End Property

    Public Property State As ConnectionState
        Get
            Return Me.mState
        End Get
        Set(value As ConnectionState)
            Dim mErrorType As String = ""
            Dim mError As String = ""
            Dim mAttempts As Int16 = 0
            ' Static, so this counter keeps its value across calls on the same instance. The
            ' session loop, the logon retries and the logoff retries all share it. It is reset to
            ' 0 after a logon succeeds, when logon gives up, and after the close path.
            Static I As Int16

            'This section handles error recovery and opening of other connections.
            'if we dont have a session, open a new one.
            Do While Me.mSessionId = "" And I <= 3
                I += 1
                Me.mSessionId = Me.Start(Me.mURL, Me.mUserName, Me.mPassword)
            Loop

            If Me.mSessionId = "" Then 'we cant get a session for some reason, give up.
                Throw New Exception("Unable to change state - Cannot start engine")
            End If

            ' The service receives this key, not the raw password. Example: user "bob", password
            ' "x" and session "S1" hash the text "BOB.x.S1". The same key is reused for logoff on
            ' this session.
            Dim mpwd As String = Me.CreateLogonSHA256HashKey(UCase(Me.Username) & "." & Me.Password & "." & Me.mSessionId)

            Select Case value
                Case ConnectionState.Open
                    ' Opening a connection that is already logged on skips logon but still records
                    ' Open below.
                    If Me.mLoggedOn = False Then
                        Counts.Log(Me.mLogTitle, "InternalConnection: OPening connection and logging on user:" & Me.Username,
                                        Me.mId.ToString)

                        Dim retval As LS_USER_VALIDATE
                        Try
                            retval = Me.mAgora.UserLogon(Me.mSessionId, mpwd, "", Me.mTimeoutInMinutes, LS_USER_VALIDATE_MODE.NORMAL, mError, mErrorType)
                            Select Case retval
                                Case LS_USER_VALIDATE.OK
                                    'we are good to continue
                                Case Else
                                    Throw New Exception(mError)
                            End Select
                        Catch localex As Exception
                            'This catches cases such as a session having been killed due to inactivity on the web service server.
                            'We just attempt to fix it by:
                            I += 1
                            If I < 3 Then
                                Me.KillSession()
                                Me.mSessionId = Me.Start(Me.mURL, Me.mUserName, Me.mPassword)
                                Threading.Thread.Sleep(100)
                                Me.State = ConnectionState.Open
                                Exit Property
                            Else
                                I = 0

                                'this gives up trying to open a session as there is some problem.
                                Me.State = ConnectionState.Broken
                                ' By now the recursive Broken call has logged off and killed the
                                ' session. Only the message of the logon error is kept.
                                Throw New Exception(localex.Message)
                            End If
                        End Try
                        I = 0

                        Me.mLoggedOn = True
                        ' Cleared on open and set again by a normal close; per the field note it
                        ' means not busy.
                        Me.Available = False

                        Counts.Log(Me.mLogTitle, "InternalConnection: Connection opened", Me.mId.ToString)
                    End If
                Case ConnectionState.Closed, ConnectionState.Broken
                    Counts.Log(Me.mLogTitle & "Closed/broken connection " & value.ToString & vbNewLine & "sessionid = " & mSessionId,
               Me.mId.ToString)

                    ' Only Closed is deferred; Broken always runs at once, even while fetching. On
                    ' deferral mState is left unchanged.
                    If value = ConnectionState.Closed AndAlso Me.Fetching Then
                        Me.mProvisionallyClosed = True
                        Counts.Log(Me.mLogTitle & "Provisionally closed" & vbNewLine & "sessionid = " & mSessionId,
Me.mId.ToString)
                        Exit Property
                    Else
                        Me.mProvisionallyClosed = False
                        ' Reads the getter, that is, the state before this change.
                        If value = ConnectionState.Closed And Me.State = ConnectionState.Broken Then
                            'we cant close a connection that is broken
                            value = ConnectionState.Broken
                        End If

                        'attempt to logoff, retry if there is a problem.
                        If Me.mLoggedOn Then
                            Do While Me.mAgora.UserLogoff(Me.mSessionId, mpwd, mError, mError) = False And I <= 3
                                I += 1
                                Threading.Thread.Sleep(100)
                            Loop

                        End If

                        I = 0
                        Me.mLoggedOn = False

                        ' Only Broken ends the session, so a normal close keeps the session id for
                        ' a later Open. KillSession errors are ignored.
                        If value = ConnectionState.Broken Then
                            'kill the session
                            Try
                                Me.KillSession()
                            Catch ex As Exception
                            End Try
                        End If

                        ' A Closed connection is available for reuse; a Broken one is not.
                        Me.Available = Not (value = Data.ConnectionState.Broken)
                    End If
            End Select

            ' Reached for Open, whether or not logon was needed, and for any close that was not
            ' deferred.
            Me.mState = value
        End Set
    End Property

    Public ReadOnly Property Password As String
        Get
            Return Me.mPassword
        End Get
    End Property

    Public ReadOnly Property Username As String
        Get
            Return Me.mUserName
        End Get
    End Property

    Public ReadOnly Property AgoraGateway As Alrivik
        Get
            Return Me.mAgora
        End Get
    End Property
#End Region

#Region "Class private methods"
    ''' <summary>
    ''' Maps a language keyword to LS_LANGUAGE in three stages: exact names and codes, then prefix
    ''' patterns, then a number from 0 to 17 cast directly. Anything else, including a null keyword
    ''' that throws, gives ENGLISH. Example: "en-nz" has no exact match but matches EN*, giving
    ''' ENGLISH; "5" gives the value 5; "40" gives ENGLISH.
    ''' </summary>
    Private Function GetLanguage(Keyword As String) As LS_LANGUAGE
        Dim I As Integer
        Dim mKeyword As String

        Try
            Select Case Trim(Keyword.ToUpper)
                Case "ENGLISH", "EN", "EN-US", "EN-AU", "EN-GB" : Return LS_LANGUAGE.ENGLISH
                Case "JAPANESE", "JA", "JP" : Return LS_LANGUAGE.JAPANESE
                Case "FRENCH", "FR" : Return LS_LANGUAGE.FRENCH
                Case "GERMAN", "DE" : Return LS_LANGUAGE.GERMAN
                Case "ITALIAN", "IT" : Return LS_LANGUAGE.ITALIAN
                Case "SPANISH", "ES" : Return LS_LANGUAGE.SPANISH
                Case "CHINESE_S", "CHS", "ZH-CHS", "ZH-CN" : Return LS_LANGUAGE.CHINESE_S
                Case "CHINESE_T", "CHT", "ZH-TW", "ZH-CHT" : Return LS_LANGUAGE.CHINESE_T
                Case "KOREAN", "KR", "KO" : Return LS_LANGUAGE.KOREAN
                Case "PORTUGUESE", "PT" : Return LS_LANGUAGE.PORTUGUESE
                Case "INDONESIAN", "ID" : Return LS_LANGUAGE.INDONESIAN
                Case "GREEK", "EL" : Return LS_LANGUAGE.GREEK
                Case "OTHER_1", "O1" : Return LS_LANGUAGE.OTHER_1
                Case "OTHER_2", "O2" : Return LS_LANGUAGE.OTHER_2
                Case "OTHER_3", "O3" : Return LS_LANGUAGE.OTHER_3
                Case "OTHER_4", "O4" : Return LS_LANGUAGE.OTHER_4

                Case Else
                    mKeyword = Trim(Keyword.ToUpper)
                    Select Case True
                        Case mKeyword Like "EN*" : Return LS_LANGUAGE.ENGLISH
                        Case mKeyword Like "JP*" : Return LS_LANGUAGE.JAPANESE
                        Case mKeyword Like "ES*" : Return LS_LANGUAGE.SPANISH
                        Case mKeyword Like "DE*" : Return LS_LANGUAGE.GERMAN
                        Case mKeyword Like "FR*" : Return LS_LANGUAGE.FRENCH
                        Case mKeyword Like "IT*" : Return LS_LANGUAGE.ITALIAN
                        ' Exact cases run first, so only longer or unlisted forms reach these
                        ' patterns. Example: "ZH-CN-X" gives CHINESE_S.
                        Case mKeyword Like "ZH-C*" : Return LS_LANGUAGE.CHINESE_S
                        Case mKeyword Like "ZH-T*" : Return LS_LANGUAGE.CHINESE_T
                        Case mKeyword Like "KO*" : Return LS_LANGUAGE.KOREAN
                        Case mKeyword Like "ID*" : Return LS_LANGUAGE.INDONESIAN
                        Case mKeyword Like "EL*" : Return LS_LANGUAGE.GREEK
                        Case mKeyword Like "PT*" : Return LS_LANGUAGE.PORTUGUESE
                        Case Else
                            ' IsNumeric tests the untrimmed keyword, and CInt rounds. Example:
                            ' "2.7" gives 3.
                            If IsNumeric(Keyword) Then
                                I = CInt(Val(Keyword))
                                If I < 0 Or I > 17 Then
                                    GetLanguage = LS_LANGUAGE.ENGLISH
                                Else
                                    GetLanguage = I
                                End If
                            Else
                                GetLanguage = LS_LANGUAGE.ENGLISH
                            End If
                    End Select
            End Select
            Exit Function

        Catch ex As Exception
            Return LS_LANGUAGE.ENGLISH
        End Try

    End Function

    ''' <summary>
    ''' A later duplicate of a key overwrites the earlier one, and entries without "=" are skipped.
    ''' Example: "url=a=b" stores the URL "a=b".
    ''' </summary>
    Private Sub ParseConnectionString(pConnectionstring As String)


        Dim mArray() As String = Split(Me.mConnectionString, ";")
        Dim mID As String
        Dim mValue As String

        ' A bad value, such as a non-boolean for POOLED or a TIMEOUT outside the Int16 range,
        ' is skipped silently. The other keys are still read.
        Try
            Dim I As Integer
            For I = 0 To mArray.Length - 1
                ' Keys are upper-cased and trimmed but values are not. All the text after
                ' the first "=" is kept as the value.
                If InStr(mArray(I), "=") Then
                    mID = UCase(Split(mArray(I), "=")(0))
                    mValue = Strings.Mid(mArray(I), InStr(mArray(I), "=") + 1)
                    Try
                    Select Case Trim(mID)

                        Case "INTEGRATED_SECURITY", "INTEGRATEDSECURITY", "INTEGRATED SECURITY"
                            Me.mIntegratedSecurity = CBool(mValue)

                        Case "USERNAME"
                            Me.mUserName = mValue

                        Case "PASSWORD"
                            Me.mPassword = mValue

                        Case "SILENTLOGON"
                            Me.mSilentLogon = CBool(mValue)

                        Case "SILENTRUNNING"
                            Me.mSilentRunning = CBool(mValue)

                        Case "URL"
                            Me.mURL = mValue

                        Case "LANGUAGE"
                            Me.mLanguage = Me.GetLanguage(mValue)

                        Case "POOLED"
                            Me.mPooled = CBool(mValue)

                        Case "DEBUGGING"
                            Me.mDebugging = CBool(mValue)

                        Case "LOGGING"
                            ' Stored on Counts rather than on this connection.
                            Counts.Logging = CBool(mValue)

                        Case "TIMEOUT"
                            Me.mTimeoutInMinutes = CShort(CInt(mValue))

                    End Select
                    Catch
                    End Try
                End If
            Next I
            ' Runs after the loop, so integrated security overrides USERNAME and PASSWORD whatever
            ' their order in the string.
            If Me.mIntegratedSecurity = True Then
                Me.mUserName = "<USE_INTEGRATED_SECURITY>"
                Me.mPassword = ""
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Goes through the State setter, so it logs off and may be deferred while fetching. Any error
    ''' is swallowed.
    ''' </summary>
    Public Sub Close()

        Try
            Me.State = ConnectionState.Closed
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Masks the password value for display. Each match of "password", optional spaces, "=",
    ''' letters, digits or underscores, and then ";" or the end becomes "password=???;". With no
    ''' match the mask is appended instead. Example: "User=a;Password=x1" gives
    ''' "User=a;password=???;".
    ''' </summary>
    Private Function ObfuscatePassword(str As String) As String
        Dim pattern As String = "password((\s)*)=((\s)*)(?<PWD>((\w|\d)*))(;|$)"
        Dim rgx As New Text.RegularExpressions.Regex(pattern, Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim mtch As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(str, pattern, Text.RegularExpressions.RegexOptions.IgnoreCase)
        If mtch.Success Then
            Return Text.RegularExpressions.Regex.Replace(str, pattern, "password=???;", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            Return str & ";password=???"
        End If
    End Function

    ''' <summary>
    ''' Encodes the text as UTF-8, hashes it with SHA-256 and returns the 32 bytes as 44 Base64
    ''' characters.
    ''' </summary>
    Private Function CreateLogonSHA256HashKey(ByVal StringBuffer As String) As String
        Dim StringU() As Byte = System.Text.Encoding.UTF8.GetBytes(StringBuffer)
        Dim hashValue() As Byte
        Dim hash As New Security.Cryptography.SHA256Managed

        hashValue = hash.ComputeHash(StringU)

        Return Convert.ToBase64String(hashValue)
    End Function

    ''' <summary>
    ''' Starts a new service session and returns its id without storing it; callers assign the
    ''' result to mSessionId.
    ''' </summary>
    Private Function Start(URL As String, Optional UserName As String = "",
                    Optional Password As String = "") As String


        Dim mError As String = "", mErrorType As String = ""
        Dim mSessionId As String = ""
        Dim ping As String

        Try
            Try

                ' Names this machine, its domain and the user; it is sent with SessionStart.
                Me.mClientReference = "Agora.Data.Provider 1.1/" & Windows.Forms.SystemInformation.ComputerName & "@" &
                    Windows.Forms.SystemInformation.UserDomainName & ":" & UserName

                Me.mAgora.Url = URL

                ping = Me.mAgora.Ping("Agora.Data.Provider 1.1")

                Me.mAgora.Timeout = -1

                ' SessionStart fills the local mSessionId, which shadows the field of the same
                ' name.
                If Me.mAgora.SessionStart(mSessionId, Me.mClientReference, LS_SESSION_CONTROL.ASSIGN_ID, "", mError) <> LS_SESSION_START.OK Then
                    Throw New Exception(mError)
                End If

                If mSessionId = "" Then
                    Throw New Exception("ERROR STARTING SESSION - SESSION ID IS BLANK")
                End If

                Counts.Log(Me.mLogTitle, "InternalConnection: Starting Session Complete. SessionId=[" & mSessionId & "]", Me.mId.ToString)

                ' The connection-string language is applied to each new session, so retries keep
                ' it.
                Me.mAgora.LanguageSet(mSessionId, Me.mLanguage)

                Return mSessionId

            Catch ex As Exception
                Counts.Log(Me.mLogTitle & "START ERROR", "InternalConnection: VISION START EXCEPTION:" & ex.Message, Me.mId.ToString)

                ' The state is marked Broken before this exception is re-thrown.
                Me.mState = ConnectionState.Broken
                Throw ex
            End Try

        Finally
        End Try

    End Function

    ''' <summary>
    ''' Terminates only when a session id is present. If SessionTerminate throws, the id stays set
    ''' because the clearing line is skipped.
    ''' </summary>
    Friend Sub KillSession()

        Try
            If Me.mSessionId <> "" Then
                Dim mterm As LS_SESSION_TERMINATE = Me.mAgora.SessionTerminate(Me.mSessionId)
                Me.mSessionId = ""
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class

''' <summary>
''' The service client that each InternalConnection creates for itself; it keeps a reference to the
''' connection that owns it.
''' </summary>
Class MyAgoraClass
    Inherits Agora.WS.Fenteno.Alrivik

    Public IsDisposed As Boolean = False
    Private mParent As InternalConnection

    Public Sub New(Parent As InternalConnection)
        MyBase.New()
        Me.mParent = Parent
    End Sub

End Class

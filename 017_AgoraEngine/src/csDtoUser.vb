option Explicit On

Imports System.Diagnostics

''' <summary>
''' Holds the logon state of the users of this engine: Logon validates a user or a data link token,
''' runs the serialisation checks and adds an entry with one product item per enabled connection to
''' the shared session list curUserSession. Logoff and the inactivity sweep end those entries
''' through _Logoff. Initialize must run before any other member, because every method goes through
''' the Engine and Alchemy references it stores.
''' </summary>
<Serializable()> Public Class csDtoUser

    ''' <summary>
    ''' Result codes of Validate and Logon. Several names share one value, so a caller testing OK
    ''' also matches IS_VALID, VA_SUCCESS, ls_ok and eVALIDATE. Validate relies on OK being 0: on
    ''' any path that assigns nothing, the function returns the default 0, which is OK.
    ''' </summary>
    Enum LS_USER_VALIDATE
		OK = 0
        NAME_IS_BLANK = 1
        NAME_NOT_FOUND = 2
        NAME_MUST_BE_SUPERUSER = 3
        NAME_CAN_NOT_BE_SUPERUSER = 4
        NAME_NOT_ALLOCATED_TO_APPLICATION = 5
        PASSWORD_IS_INVALID = 6
        PASSWORD_IS_MANDATORY = 7
        PASSWORD_TOO_MANY_ATTEMPTS = 8
        PASSWORD_HAS_EXPIRED = 9
        CORRUPT_DATA = 10
        SERIALISATION_KEY_INVALID = 11
        SERIALISATION_EXPIRED = 12
        SERIALISATION_ACCESS_DENIED_TO_APPLICATION = 13
		SERIALISATION_LICENSEE_NO_IS_NOT_UNIFORM = 14
		SERIALISATION_EXPIRES_SOON = 15
		INTERNAL_ERROR = 16
		' Names the logon dialog (011) uses: the same results under its spelling, and the fatal end of
		' a last logon attempt.
		IS_VALID = OK
		VA_SUCCESS = OK
		VA_INTERNAL_ERROR = INTERNAL_ERROR
		IS_PASSWORD_CHANGE = PASSWORD_HAS_EXPIRED
		VA_ERROR_FATAL = 17
		' Names the setup (034) uses: its success, its starting value before a logon answers and
		' the result it gives when the logon call throws (values the engine never returns).
		ls_ok = OK
		eVALIDATE = OK
		ls_invalid_unknown = 18
		ls_type_invalid = 19
	End Enum

	''' <summary>
	''' Validate compares the mode only with NORMAL and ADMIN_ONLY, and Logon only with ADMIN_ONLY.
	''' The other modes therefore behave as "no super user rule" in Validate and take the non-admin
	''' branch in Logon.
	''' </summary>
	Enum LS_USER_VALIDATE_MODE
		NORMAL = 0
		ADMIN_ONLY = 1
		ADMIN_OR_NORMAL = 2
		' Modes the logon dialog (011) asks for: its default request and the system service's logon.
		ST_ADMIN_REQUEST = 3
		ST_SYSTEM_SERVICE = 4
		' The query tool's (051) silent logon: no admin requirement.
		VALIDATE_MODE_NONE = NORMAL
		' The setup's (034) logons: the administrator (super user) first, then any user code.
		validate_template_name = ADMIN_ONLY
		validate_user_code = NORMAL
	End Enum
	Enum LS_USER_CATEGORY
		NORMAL = 0
		ADMIN = 1
	End Enum

	''' <summary>
	''' Both references are set by Initialize, and every member below uses them without a null test.
	''' </summary>
	Dim Engine As csEnginePublic
    Dim Alchemy As csAlchemyPublic

    ''' <summary>
    ''' Whether a normal logoff keeps the session item for reuse. Logon reads this once, on the
    ''' first logon, from the LS_SYS setting FentenoUserSessionCaching. _UserStateCachingSet records
    ''' that the reading has been done.
    ''' </summary>
    Public _UserStateCaching As Boolean = False
	Public _UserStateCachingSet As Boolean = False

	Public RemoteSecurity As csDtoUserRemoteSecurity

	''' <summary>
	''' Stores the engine, the Alchemy layer and the remote security object. It must be called
	''' before Logon, Logoff or any lookup, or those members fail on a null reference.
	''' </summary>
	Friend Sub Initialize(ByRef pEngine As csEnginePublic _
                        , ByRef pAlchemy As csAlchemyPublic _
                        , ByRef pUserRemoteSecurity As csDtoUserRemoteSecurity)
        Me.Alchemy = pAlchemy
        Engine = pEngine
		RemoteSecurity = pUserRemoteSecurity
    End Sub

    ''' <summary>
    ''' Logs off every active session whose last activity is older than its own timeout. Returns
    ''' False if any single _Logoff fails, but still goes on with the remaining sessions. Entries of
    ''' the session list are 1-based.
    ''' </summary>
    Public Function LogoffInActiveUserSessions() As Boolean
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

        Dim mTimeOut As Date = Now
        ' Any session active within the last 59 seconds cannot have reached even a one-minute
        ' timeout, so the loop skips it before doing the timeout arithmetic.
        Dim mOldest As Date = mTimeOut.AddSeconds(-59)
        Try

			LogoffInActiveUserSessions = True

			If curUserSession Is Nothing Then
                LogoffInActiveUserSessions = True
                Exit Function
            End If

            For I As Integer = 1 To curUserSession.Count
                With curUserSession.Item(I)
                    If .Active = False Then Continue For
                    If .LastActivity >= mOldest Then Continue For 'Performance Fudge to avoid performing the below calculations
                    ' A timeout of zero or less is replaced by 120 minutes. The new value is
                    ' written back to the session, so later sweeps see the default.
                    If .TimeOutMinutes <= 0 Then .TimeOutMinutes = 120
                    ' Example: with a 30-minute timeout, a last activity of 10:00 and a current
                    ' time of 10:31, the cut-off is 10:01. The last activity is not after 10:01,
                    ' so the session is logged off. At 10:29 the cut-off would be 09:59 and the
                    ' session would be kept.
                    mTimeOut = Now.AddMinutes(-.TimeOutMinutes)
                    If .LastActivity > mTimeOut Then Continue For
                End With
                'Timed out
                If Not _Logoff(I, False, "", "") Then
                    LogoffInActiveUserSessions = False
                End If
            Next

        Catch ex As Exception
			Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
			LogoffInActiveUserSessions = False
        End Try
    End Function

	''' <summary>
	''' Ends the caller's own session. UserCode may be the user code, compared without regard to
	''' case, or the UserHash that Logon stored. Only an active session whose SessionID equals the
	''' current engine session ID matches. Returns False with a translated message when no session
	''' matches.
	''' </summary>
	Public Function Logoff(UserCode As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
		Dim mIndex As Integer = -1
		Dim I As Integer

		Try

			Message = ""
			DeveloperMessage = ""

			Try
				' The search holds the list lock, so concurrent logons cannot replace items while
				' it runs. The lock is released before _Logoff, which takes it again for its own
				' changes.
				SyncLock curUserSession.ThreadLockObject
					For I = 1 To curUserSession.Count
						With curUserSession.Item(I)
							If UCase(.UserCode) = UCase(UserCode) Or .UserHash = UserCode Then
								If .Active Then
									If .SessionID = Engine.System.SessionId Then
										mIndex = I
										Exit For
									End If
								End If
							End If
						End With
					Next
				End SyncLock
			Catch ex2 As Exception
				Throw ex2
			End Try

			' With a blank user code, the session that Logon last made current
			' (gUserSessionCurrent) is used. It is used only if it is still active and belongs to
			' the same engine session ID. Zero means no current session.
			If mIndex = -1 _
			And Trim(UserCode) = "" _
			And Alchemy.AlchemyBase.gUserSessionCurrent <> 0 _
			Then
				With curUserSession.Item(Alchemy.AlchemyBase.gUserSessionCurrent)
					If .Active Then
						If .SessionID = Engine.System.SessionId Then
							mIndex = Alchemy.AlchemyBase.gUserSessionCurrent
						End If
					End If
				End With
			End If

			If mIndex = -1 Then
				Logoff = False
				Dim mDetails As String() = {Engine.Language.TransMes("@LOGOFF& &-"), vbLf, Engine.Language.TransMes("@INVALID_ID", UserCode.ToString), vbLf, Engine.Language.TransMes("@SESSION_ID", Engine.System.SessionId)}
                Message = String.Concat(mDetails)
                DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & Message & vbLf & "This may be because the user is invalid,blank, never logged on"
                Engine.Debug.Log("ERROR", DeveloperMessage)
                Exit Function
            End If

            Logoff = _Logoff(mIndex, False, Message, DeveloperMessage)

        Catch ex As Exception
            DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
            Message = DeveloperMessage
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Logoff = False
        End Try

    End Function
    ''' <summary>
    ''' Ends the session at the given index. First, when the Alchemy layer has started and products
    ''' are defined, it runs each logged-on product's SQL user logoff statement. Then it ends the
    ''' engine security logon. Finally it either replaces the item with a blank one (full logoff) or
    ''' only marks it inactive. A full logoff is forced when caching is off or the session came from
    ''' a data link token. Returns False on an out-of-range index or an exception.
    ''' </summary>
    Public Function _Logoff(ByVal SessionIndex As Integer, ByVal FullFentenoLogoff As Boolean, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
		Dim I As Integer
        Dim mCJobKillStatement As String
		
		Try

            Message = ""
            DeveloperMessage = ""

            If SessionIndex < 0 Or SessionIndex > curUserSession.Count Then
                Message = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & "SessionIndex is out of bounds " & SessionIndex
                DeveloperMessage = Message
                _Logoff = False
                Exit Function
            End If

            ' A token session carries credentials for one data link, so its item is never left
            ' behind for reuse. It is always wiped.
            If _UserStateCaching = False Or curUserSession.Item(SessionIndex).UserTokenDataLinkSpecific <> "" Then
                FullFentenoLogoff = True
            End If

            'LOGOUT OF SESSION
            '- only logoff alrivik if necessary (active sessions may have their on function below to logoff)
            'For Server/Desktop

            If Alchemy.AlchemyBase.curAlchemy.StartDone _
            And curAlchemyDef.ProductCount > 0 Then

                'ALREADY CONNECTED TO A DATABASE AND HAVE alrivik SO WILL NEED TO LOGOUT
                Dim curUser As csUserSessionProductList
                curUser = curUserSession.Item(SessionIndex).Product
                ' The session's product items are matched to the product definitions by position.
                ' When the counts differ, that matching is impossible. The session's security
                ' logon is ended, the item is replaced and success is returned, without running
                ' any SQL logoff statement.
                If curUser.Count <> curAlchemyDef.ProductCount Then
                    Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "The user session index mismatch with fenteno definition" & vbLf & curUser.Count & "<>" & curAlchemyDef.ProductCount & vbLf & "User=" & curUserSession.Item(SessionIndex).UserCode & " IsAdmin=" & curUserSession.Item(SessionIndex).IsAdmin & "SessionIndex=" & SessionIndex & " SessionID=" & curUserSession.Item(SessionIndex).SessionID)
                    With curUserSession.Item(SessionIndex)
                        If .SessionIdLogon <> 0 Then
                            Engine.User.Logoff(.SessionIdLogon, .UserCode, .UserProfileCode, "", LS_APPLICATION.IS_NONE)
                        End If
                    End With
                    Try
						SyncLock curUserSession.ThreadLockObject
							curUserSession.Item(SessionIndex) = New csUserSessionItem
						End SyncLock
					Catch ex2 As Exception
						Throw ex2
					End Try
					_Logoff = True
                    Exit Function
                End If
                curUser = Nothing

                If Engine.Debug.Logging Then Engine.Debug.Log("Logoff", "Start User=" & curUserSession.Item(SessionIndex).UserCode & " SessionID=" & curUserSession.Item(SessionIndex).SessionID)

                Try
                    If FullFentenoLogoff Then
                        For I = 1 To curUserSession.Item(SessionIndex).Product.Count
                            With curUserSession.Item(SessionIndex).Product.Item(I)
                                If .Code <> curAlchemyDef.Product(I).Code Then
                                    If curAlchemyDef.Product(I).ForceTermination = True Then
                                        GoTo One
                                    Else
                                        Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "The user session index mismatch with fenteno definition [" & .Code & "<>" & curAlchemyDef.Product(I).Code & "]")
                                    End If
                                Else
                                    If .LogonDone = True Then
                                        ' The user logoff SQL runs only for a product the session
                                        ' logged on to, whose definition is enabled with an
                                        ' initialised connection and not marked for forced
                                        ' termination. A blank SqlUserLogoff statement runs
                                        ' nothing.
                                        If curAlchemyDef.Product(I).Enabled = True _
                                        And curAlchemyDef.Product(I).Connection.Initialised = True _
                                        And curAlchemyDef.Product(I).ForceTermination = False _
                                        Then
                                            mCJobKillStatement = Trim(curAlchemyDef.Product(I).Connection.SqlUserLogoff)
                                            If mCJobKillStatement <> "" Then
                                                Alchemy.AlchemyBase.AlchemyProductSqlTerminate2(I, mCJobKillStatement)
                                            End If
                                        End If
                                    End If
                                End If
                            End With
One:
                        Next
                    End If
                Catch ex As Exception
                    DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
                    Message = DeveloperMessage
                    Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                End Try
            End If


            With curUserSession.Item(SessionIndex)
                ' SessionIdLogon is non-zero only when Logon opened an engine security logon
                ' (report desk or query services). Only then is there something to end here.
                If .SessionIdLogon = 0 Then
                Else
                    If Engine.Debug.Logging Then Engine.Debug.Log("Logoff", "End User=" & .UserCode)
                    Engine.User.Logoff(.SessionIdLogon, .UserCode, .UserProfileCode, "", LS_APPLICATION.IS_NONE)
                End If
            End With

			Try
				SyncLock curUserSession.ThreadLockObject
					' A full logoff replaces the item with a new, empty one. A partial logoff
					' keeps the item with its user code, password and product list, but clears the
					' session IDs and marks it inactive. Because it is inactive, the inactivity
					' sweep and Logoff no longer match it.
					If FullFentenoLogoff Then
						curUserSession.Item(SessionIndex) = New csUserSessionItem
					Else
						With curUserSession.Item(SessionIndex)
							.SessionID = ""
							.SessionIdLogon = 0
							.LogonDone = False
							.LastActivity = Now
							.LogonDateTime = Now
							.Active = False
						End With
					End If
				End SyncLock
			Catch ex2 As Exception
				Throw ex2
			End Try

			_Logoff = True

        Catch ex As Exception
            DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
            Message = DeveloperMessage
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            _Logoff = False
        End Try
    End Function
    ''' <summary>
    ''' True only when the text contains a ";" or "|" separator and both "DATALINK=" and "TOKEN="
    ''' appear, in any case. Without a separator the function assigns nothing, and a Boolean
    ''' function then returns False.
    ''' </summary>
    Private Function _IsUserDataLinkToken(pUserCode As String) As Boolean
        If (InStr(pUserCode, ";") <> 0 Or InStr(pUserCode, "|") <> 0) Then
            If (InStr(pUserCode.ToUpper, "DATALINK=") <> 0 And InStr(pUserCode.ToUpper, "TOKEN=") <> 0) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Logs a user on and makes the new session current. There are three ways in. In start-up mode
    ''' only the super user is taken. A data link token logs on as the guest user, or as the super
    ''' user if the guest user is missing. Otherwise the user code is validated, either as a logon
    ''' hash or with the password, and then the serialisation and licence checks are run. The
    ''' session is then added to curUserSession, and on a fresh session one product item is built
    ''' per enabled connection. Any failure returns a code other than OK, with Message for the user
    ''' and DeveloperMessage for logging.
    ''' </summary>
    Public Function Logon(pUserCode As String, pUserPassword As String, Mode As LS_USER_VALIDATE_MODE, TimeOutMintues As Integer, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
        Dim mUserCode As String = ""
        Dim mUserPassword As String = ""
        Dim mUserProfileCode As String = ""
        Dim mTokenUserCode As String = ""
        Dim mTokenWinUserCode As String = ""
        Dim mAdditionalUserLogon As String = ""  'Versions of user details on the products
        Dim mAdditionalPassword As String = ""
        Dim mTokenWinDomain As String = ""
        Dim mTables As String = ""
        Dim mUserOptions As String = ""
        Dim mUserTokenDataLinkSpecific As String = ""
        Dim mUserTokenValues() As Integer
        Dim mValidate As LS_USER_VALIDATE
        Dim mSuperOnly As Boolean
        Dim mDoSecurity As Boolean = False
        Dim mTokenIsAdmin As Boolean
        Dim mTokenCorruptData As Boolean
        Dim mAccessDeniedLocal As Boolean
        ' Six slots for the per-product limit values that UserProfileMappingGet fills for each
        ' product.
        ReDim mUserTokenValues(5)
        ' Start-up mode is signalled through the incoming DeveloperMessage. The caller passes
        ' "StartUpMode" there together with a blank user code, and in that case only the super
        ' user may log on.
        mSuperOnly = (Trim(DeveloperMessage = "StartUpMode") And Trim(pUserCode) = "")
        Dim torvoDexTokenLogon As Boolean = False
        Dim mTokenDataLink As String = "" 'Wind this sucker through the alrivik
        Try
            ' Token format example: "DataLink=SALES:EU|Token=abc". The "|" separator is chosen
            ' because it appears, giving mTokenDataLink "SALES:EU" and mUserTokenDataLinkSpecific
            ' "abc". The value is everything after the first "=" of each pair. The space appended
            ' before Mid keeps the start position within the string when the "=" is last, and Trim
            ' then removes that space.
            If _IsUserDataLinkToken(pUserCode) Then
                Dim delimeter As String = "|"
                If InStr(pUserCode, "|") <> 0 Then
                    delimeter = "|"
                Else
                    delimeter = ";"
                End If
                Dim mTokenKVPs = Split(pUserCode, delimeter)

                For i = 0 To mTokenKVPs.Length - 1
                    Select Case True
                        Case Trim(mTokenKVPs(i).ToUpper()) Like "DATALINK=*"
                            mTokenDataLink = Trim(Mid(mTokenKVPs(i) & " ", InStr(mTokenKVPs(i), "=") + 1))

                        Case Trim(mTokenKVPs(i).ToUpper()) Like "TOKEN=*"
                            mUserTokenDataLinkSpecific = Trim(Mid(mTokenKVPs(i) & " ", InStr(mTokenKVPs(i), "=") + 1))
                    End Select

                Next

                torvoDexTokenLogon = True
            End If
            ' Engine.Client.Find returns True when the setting does not exist, so a missing
            ' setting turns caching on. A stored value turns it on only when it starts with "Y" or
            ' "y".
            If _UserStateCachingSet = False Then
                _UserStateCachingSet = True
                _UserStateCaching = False
                Dim mFentenoUserSessionCaching As String = "Yes"
                If Engine.Client.Find("LS_SYS", "FentenoUserSessionCaching", mFentenoUserSessionCaching) = True Then
                    'Not set
                    _UserStateCaching = True
                Else
                    _UserStateCaching = (Left(mFentenoUserSessionCaching.ToUpper, 1) = "Y")
                End If
            End If

            Message = ""
            DeveloperMessage = ""

            Logon = LS_USER_VALIDATE.OK

            ' Engine.User.Find returns True when the user is not found, here and everywhere in
            ' this class. A missing super user therefore stops a start-up logon with
            ' NAME_NOT_FOUND.
            If mSuperOnly Then
                'ONLY IF ADMINSTRATOR (first time)
                If Engine.User.Find(Engine.User.SuperUser) Then
                    Message = Engine.Language.TransMes("@SPN_EXC_LON_B1", Engine.User.SuperUser)
                    DeveloperMessage = Message & vbLf & "Alrivik can not initialize correctly without this user!"
                    Logon = LS_USER_VALIDATE.NAME_NOT_FOUND
                    Exit Function
                End If
                mUserCode = Engine.User.Code
                mUserPassword = Engine.User.Password
            Else
                ' A token logon skips Validate, the inactivity sweep and every serialisation
                ' check. Its access is limited later, in the product loop, to the one data link
                ' named in the token.
                If torvoDexTokenLogon Then
                    If Engine.User.Find(Engine.User.GuestUser) Then
                        Engine.User.Find(Engine.User.SuperUser)
                    End If
                    mUserCode = Engine.User.Code
                    mUserPassword = Engine.User.Password


                Else
                    ' Timed-out sessions are cleared before each interactive logon, so their slots
                    ' in the session list can be reused.
                    LogoffInActiveUserSessions()
                    'ALLOW THIS IF WE ARE USING HASH CODES TO VALIDATE USER
                    If _ValidateHash(pUserCode, mUserCode, mUserPassword, "") Then
                        'OK
                    Else
                        mValidate = Validate(pUserCode, pUserPassword, Mode, False, Message)
                        If mValidate <> LS_USER_VALIDATE.OK Then
                            DeveloperMessage = Message
                            Logon = mValidate

                            Exit Function
                        End If
                        ' On the password path the session stores the code exactly as it was
                        ' typed. The user record is then positioned with it, for the checks and
                        ' the profile code that follow.
                        mUserCode = pUserCode
                        mUserPassword = pUserPassword

                    End If

                    If Engine.User.Find(mUserCode) Then
                        Message = Engine.Language.TransMes("@SPN_EXC_LON_B1", mUserCode)
                        DeveloperMessage = Message & vbLf & "Validate was successful but then could not find user!"
                        Logon = LS_USER_VALIDATE.NAME_NOT_FOUND
                        Exit Function
                    End If

                    ' The serialisation state is refreshed here, before the curSerialisation flags
                    ' below are read.
                    Engine.EngineBase.SerialOverallCheck()
                    If Mode = LS_USER_VALIDATE_MODE.ADMIN_ONLY Then
                        'ONLY IF ADMINSTRATOR (first time)
                        If UCase(mUserCode) <> UCase(Engine.User.SuperUser) Then
                            Message = Engine.Language.TransMes("@LOGON_SUPER", Engine.User.SuperUser)
                            DeveloperMessage = Message
                            Logon = LS_USER_VALIDATE.NAME_MUST_BE_SUPERUSER
                            Exit Function
                        End If
                    Else
                        ' The expiry and force-change flags are read from the user record that the
                        ' Find above positioned.
                        If Engine.User.PasswordHasExpired Or Engine.User.PasswordForceChange Then
                            Message = Engine.Language.TransMes("@PASSWORD_EXPIR")
                            DeveloperMessage = Message
                            Logon = LS_USER_VALIDATE.PASSWORD_HAS_EXPIRED
                            Exit Function
                        End If
                        ' A BrandID of zero means the serialisation is not tied to a brand. A
                        ' different non-zero brand blocks the logon unless the serialisation is in
                        ' developer mode, in which case the mismatch is only logged.
                        If Engine.EngineBase.curSerialisation.BrandID <> 0 _
                                            AndAlso Engine.EngineBase.curSerialisation.BrandID <> Engine.EngineBase.ec.Branding.Id Then
                            If Engine.EngineBase.curSerialisation.DeveloperMode Then
                                'Debug not a problem
                                Engine.Debug.Log("UserLogon", "Vision brand id's do not match that's OK because they are serialised for Developer")
                            Else
                                'Won't run in PRODUCTION UNLESS SERIALISED ON THIS PARTICULAR BRAND
                                Message = Engine.Language.TransMes("@VIS_SERIAL_INV") & vbLf & vbLf & Engine.Language.TransMes("@PRIM_PROD") & vbLf & Engine.Language.TransMes("@COPYRIGHT")
                                DeveloperMessage = "The serialisation branding id does not match the install branding id, please clear out the serialsations and redo them."
                                Logon = LS_USER_VALIDATE.SERIALISATION_KEY_INVALID
                                Exit Function
                            End If
                        End If

                        'NOT ADMINISTRATOR BUT SERIALISATION POSSIBILTY THAT COULD BE DIFFERENT
                        'ONLY CHECK SERIALISATION IF NOT A FENTENO
                        If Engine.EngineBase.curSerialisation.SerialKeyInvalid Then
                            Message = Engine.Language.TransMes("@VIS_SERIAL_INV")
                            DeveloperMessage = Message
                            Logon = LS_USER_VALIDATE.SERIALISATION_KEY_INVALID
                            Exit Function
                        End If

                        ' In demo mode only the user allocation and module check runs. The expiry,
                        ' application access, user allocation and licensee number checks are
                        ' skipped.
                        If Engine.EngineBase.curSerialisation.DemoMode Then
                            Engine.EngineBase.SerialLogonUserAllocAndModulesCheck(mUserCode)
                        Else
                            If Engine.EngineBase.curSerialisation.ExpiredWarningRequired Then
                                Message = Engine.Language.TransMes("@VIS_EXPIRED")
                                DeveloperMessage = Message
                                Logon = LS_USER_VALIDATE.SERIALISATION_EXPIRED
                                Exit Function
                            End If

                            If Engine.EngineBase.curSerialisation.ApplicationAccessDenied Then
                                Message = Engine.Language.TransMes("@LOGON_APP_NG")
                                DeveloperMessage = Message
                                Logon = LS_USER_VALIDATE.SERIALISATION_ACCESS_DENIED_TO_APPLICATION
                                Exit Function
                            End If
                            If Engine.EngineBase.SerialUserDeniedAccessToApplication(mUserCode, Message, Engine.EngineBase.ec.Application) Then
                                DeveloperMessage = Message
                                Logon = LS_USER_VALIDATE.NAME_NOT_ALLOCATED_TO_APPLICATION
                                Exit Function
                            End If

                            ' The setup application may log on even when the licensee numbers are
                            ' not uniform, so that the serialisations can still be corrected.
                            If Engine.EngineBase.curSerialisation.LicenseeNoIsNotUniform Then
                                If Engine.EngineBase.ec.Application <> LS_APPLICATION.IS_SETUP Then
                                    Message = Engine.Language.TransMes("@LICENSEE_NO_ER", Engine.EngineBase.curSerialisation.LicenseeNo) & vbLf & vbLf & Engine.Language.TransMes("@VIS_SERIAL_INV")
                                    DeveloperMessage = Message
                                    Logon = LS_USER_VALIDATE.SERIALISATION_LICENSEE_NO_IS_NOT_UNIFORM
                                    Exit Function
                                End If
                            End If

                            ' The expiry-soon warning fills Message but leaves the result at OK,
                            ' so the logon goes ahead and the caller can show the text. Zero days
                            ' or fewer uses the "expired" wording instead of the day count.
                            If Engine.EngineBase.curSerialisation.ExpirySoonWarningRequired Then
                                If Engine.EngineBase.curSerialisation.ExpirySoonDays < 1 Then
                                    Message = Engine.Language.TransMes("@EXPIRED%", Engine.EngineBase.curSerialisation.ExpiryProductDescription) & vbLf
                                Else
                                    Message = Engine.Language.TransMes("@VIS_EXPIRIES", Engine.EngineBase.curSerialisation.ExpiryProductDescription, Engine.EngineBase.curSerialisation.ExpirySoonDays.ToString) & vbLf
                                End If
                                DeveloperMessage = Message
                            End If

                            Engine.EngineBase.SerialLogonUserAllocAndModulesCheck(mUserCode)
                            ' A concurrent-use limit found here only copies Message into
                            ' DeveloperMessage. It does not stop the logon.
                            If Engine.EngineBase.SerialUserDeniedAccessToProductModuleConcurrentMaxCheck(mUserCode, Message) Then
                                DeveloperMessage = Message
                            End If

                            'NOT REGISTERED
                            Select Case Engine.System.ApplicationID
                                Case LS_APPLICATION.IS_REPORT_DESK
                                    Dim mComputerName As String = ""
                                    If Engine.EngineBase.UserLogonAlreadyLoggedOnAnotherComputer(mUserCode, mComputerName, True) Then
                                        Message = Engine.Language.TransMes("@LOGON_COMP_NG", mComputerName, mUserCode)
                                        DeveloperMessage = Message
                                        Logon = LS_USER_VALIDATE.PASSWORD_IS_MANDATORY
                                        Exit Function
                                    End If
                                    If Engine.EngineBase.UserLogonCountCurrentGet(Engine.System.ApplicationID) >= Engine.EngineBase.UserLogonCountMaxGet(Engine.System.ApplicationID) Then
                                        Message = Engine.Language.TransMes("@LOGON_USR_MAX") & vbLf
                                        DeveloperMessage = Message
                                        Logon = LS_USER_VALIDATE.SERIALISATION_LICENSEE_NO_IS_NOT_UNIFORM
                                        Exit Function
                                    End If
                                    mDoSecurity = True
                                Case LS_APPLICATION.IS_FENTENO_QUERY_SERVICES
                                    mDoSecurity = True
                                Case Else
                            End Select
                        End If
                    End If

                    'This may be the guest account which will be ok but should check
                    If Not Engine.System.SilentRunning Then
                        DefaultUserSet(mUserCode)
                    End If
                End If
            End If

            Dim mUserSessionItem As csUserSessionItem = Nothing
            Try
                ' The shared connection pool and session list are created on first use under the
                ' shared lock. The profile code comes from the user record that the earlier Find
                ' calls left current.
                SyncLock curShareThreadLockObject
                    If curSubConnectionPool Is Nothing Then
                        curSubConnectionPool = New csAlriVikubConnectionPoolList
                    End If

                    If curUserSession Is Nothing Then
                        If curUserSession Is Nothing Then
                            curUserSession = New csUserSessionList
                        End If
                    End If

                    mUserProfileCode = Me.Engine.EngineBase.CurUser.ProfileCode
                End SyncLock
            Catch ex As Exception
                DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
                Message = DeveloperMessage
                Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                Logon = LS_USER_VALIDATE.INTERNAL_ERROR
                Exit Function
            End Try


            Try
                SyncLock curUserSession.ThreadLockObject
                    ' The last argument allows Add to reuse an existing item. It is True only when
                    ' caching is on and this is not a token logon, so every token logon gets a
                    ' separate item.
                    mUserSessionItem = curUserSession.Add(mUserCode, mUserPassword, mUserProfileCode, _UserStateCaching And Not torvoDexTokenLogon)
                End SyncLock
            Catch ex As Exception
                DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
                Message = DeveloperMessage
                Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                Logon = LS_USER_VALIDATE.INTERNAL_ERROR
                Exit Function
            End Try


            Dim curUser As csUserSessionItem = mUserSessionItem
            With curUser
                .Active = True
                ' Timeouts of zero or less get the same 120-minute default that the inactivity
                ' sweep uses.
                If TimeOutMintues <= 0 Then
                    Dim mDefault = 120
                    .TimeOutMinutes = mDefault
                Else
                    .TimeOutMinutes = TimeOutMintues
                End If

                ' This becomes the current session, which Logoff falls back to when it is given a
                ' blank user code.
                Alchemy.AlchemyBase.gUserSessionCurrent = .Index

                .SessionID = Engine.System.SessionId
                _LogonDatabaseKey = ""
                If mDoSecurity Then
                    Try
                        ' The key is cleared before the call and passed by reference. Only the
                        ' report desk and the query services get a SessionIdLogon; all other
                        ' applications keep the value already on the item.
                        .SessionIdLogon = Engine.User.Logon("", Engine.System.ApplicationID, _LogonDatabaseKey)
                    Catch ex As Exception
                        DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
                        Message = DeveloperMessage
                        Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                        Logon = LS_USER_VALIDATE.INTERNAL_ERROR
                        Exit Function
                    End Try
                End If
                ' The engine's current security logon ID follows the session that has just logged
                ' on, as the LogonSessionIndex setter also keeps it in step.
                Engine.System.SessionIdUserLogon = .SessionIdLogon

                .UserCode = mUserCode
                .UserPassword = mUserPassword
                .UserTokenDataLinkSpecific = mUserTokenDataLinkSpecific
                ' The super user test ignores case, so "ADMIN" and "admin" would both set IsAdmin
                ' when the super user code is either. A token logon clears the flag again in the
                ' product loop.
                .IsAdmin = UCase(mUserCode) = UCase(Engine.User.SuperUser)
                .UserProfileCode = mUserProfileCode

                ' The hash is built from the upper-cased user code, the password and the session
                ' ID. It is the same value _ValidateHash computes in its upper-case form, so a
                ' client can send it back as the user code for a logon or a logoff within the same
                ' engine session.
                .UserHash = _UserLogonHash(UCase(.UserCode), .UserPassword, .SessionID)
                .LogonDateTime = Now
                .UseDateTime = .LogonDateTime
                .LastActivity = .LogonDateTime

                ' A reused item keeps the product list it already has. Only a cloned item gets new
                ' Alchemy SQL session IDs, and a plain reuse keeps its IDs too. The product loop
                ' runs only for a new item.
                If .SessionInReused Then
                    If .SessionWasCloned Then
                        'IF a clone has not yet "LOGON'ed, then the alrivik connections will be reset to null
                        .SqlSessionId = Alchemy.AlchemyBase.AlchemySessionID(False)
                        .SqlSessionIdDead = Alchemy.AlchemyBase.AlchemySessionID(True)
                    End If
                Else
                    .SqlSessionId = Alchemy.AlchemyBase.AlchemySessionID(False)
                    .SqlSessionIdDead = Alchemy.AlchemyBase.AlchemySessionID(True)

                    Try

                        'REDO ALRIVIK IN CASE THEY ARE DIFFERENT FROM SERIALISATIONS
                        Engine.Connection.ListFind("<ALL>", 0)
                        While Engine.Connection.ListEof = False
                            If Engine.Connection.ListEnabled = True _
                            And Engine.Connection.ListIsExtensionFenteno = False Then
                                Dim mException As String
                                Try
                                    Dim mItem As csUserSessionProductItem = curUser.Product.Add
                                    If Trim(Engine.Connection.ListProductSubCode) <> "" Then
                                        ' A connection with a sub code gives the product code
                                        ' "PRODUCT:SUB", for example "SALES:EU". Without a sub
                                        ' code the product code is used alone.
                                        mItem.Code = Engine.Connection.ListProductCode(False) & ":" & Engine.Connection.ListProductSubCode
                                    Else
                                        mItem.Code = Engine.Connection.ListProductCode(False)
                                    End If
                                    mItem.Description = Engine.Language.TransMesPlus(Engine.Connection.ListProductDescription)
                                    mItem.IsPrimary = Engine.Connection.ListUseAsPrimary
                                    mItem.AccessDenied = Engine.Connection.ListAccessDenied 'Set global denied

                                    ' The profile mapping is looked up with the code before it is
                                    ' upper-cased below. It fills the token user, the Windows
                                    ' user, the admin flag, additional credentials, denied tables,
                                    ' options and limits for this product and profile.
                                    Engine.EngineBase.UserProfileMappingGet(mItem.Code, curUser.UserProfileCode _
                                                                                             , mTokenUserCode, mTokenWinUserCode, mTokenIsAdmin, mAdditionalUserLogon, mAdditionalPassword, mTokenWinDomain, mTables, mUserOptions _
                                                                                                                      , mUserTokenValues, mTokenCorruptData)


                                    If mTokenCorruptData Then
                                        Engine.Debug.Log(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Corrupt User profile data for user " & curUser.UserCode & " Product " & mItem.Code, LS_LOG_CATEGORY.IS_ERROR)
                                        mItem.AccessDenied = True
                                    End If

                                    ' Product codes are kept upper case from here on. The token
                                    ' comparison below relies on this.
                                    mItem.Code = mItem.Code.ToUpper

                                    'GET THE USER MAPPING VALUES OVER By DEFAULT THE PRIMARY
                                    If mItem.IsPrimary Then
                                        mItem.Mapping.UserID = curUser.UserCode
                                        mItem.Mapping.UserName = curUser.UserName
                                        mItem.Mapping.SecurityEnabled = True
                                        mItem.Mapping.AdditionalOther = ""
                                        mItem.Mapping.AdditionalPassword = ""
                                    Else
                                        mItem.Mapping.UserID = mTokenUserCode
                                        mItem.Mapping.UserName = mTokenWinUserCode
                                        mItem.Mapping.SecurityEnabled = mTokenIsAdmin
                                        mItem.Mapping.AdditionalOther = mAdditionalUserLogon
                                        mItem.Mapping.AdditionalPassword = mAdditionalPassword
                                    End If

                                    mItem.TablesDeniedAccessInternalCode = mTables
                                    mItem.UserOptions = mUserOptions
                                    mItem.TransLimitAll = mUserTokenValues
                                    ' Every limit slot that the mapping returned is reset to zero.
                                    For I1 As Integer = 0 To mItem.TransLimitAll.Length - 1
                                        mItem.TransLimitAll(I1) = 0
                                    Next

                                    ' Start-up (super user only) logons get full access to every
                                    ' product: not denied, no limit, no demo mode and no denied
                                    ' tables.
                                    If mSuperOnly Then
                                        mItem.AccessDenied = False
                                        mItem.TransLimit = 0
                                        mItem.DemoMode = False
                                        mItem.TablesDeniedAccessInternalCode = ""
                                    Else
                                        mItem.TransLimit = 0
                                        If mItem.AccessDenied Then
                                            'This should not be possible because a denied occurred earlier
                                            mItem.TransLimit = 1
                                            mItem.DemoMode = False
                                        Else
                                            ' Demo connections get a transaction limit of 99 and
                                            ' DemoMode. A product already denied gets a limit of
                                            ' 1. Otherwise the limit stays 0.
                                            If Engine.Connection.ListDemoMode Then
                                                mItem.TransLimit = 99
                                                mItem.DemoMode = True
                                            Else
                                                mItem.DemoMode = False
                                            End If
                                            If Engine.Connection.ListAccessDeniedToUser = True Then
                                                mItem.AccessDenied = True
                                            End If
                                        End If
                                    End If

                                    'Does the user have a local user mapping which will override device/central mapping 
                                    'mTokenIsAdmin below is to check that the previous logic has not resulted in a temporary shutout for extra security 
                                    If Engine.User.FindDirectMapping(curUser.UserCode, mItem.Code, mAccessDeniedLocal, mTokenIsAdmin, mTokenUserCode, mTokenWinUserCode, mAdditionalUserLogon, mAdditionalPassword, mTokenCorruptData) Then
                                        mAccessDeniedLocal = False
                                    End If

                                    If mAccessDeniedLocal Then
                                        If mTokenCorruptData Then
                                            Engine.Debug.Log(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Corrupt User direct mapping data for user " & curUser.UserCode & " Product " & mItem.Code)
                                            mItem.AccessDenied = True
                                            mException = Engine.Language.TransMes("@CORRUPT_INFO") & vbLf & Engine.Language.TransMes("@USER") & ":" & curUser.UserCode & "  " & Engine.Language.TransMes("@@FENTENO") & ":" & mItem.Code & " " & mItem.Description
                                            If Message = "" Then
                                                Message = mException
                                            Else
                                                Message = Message & vbLf & mException
                                            End If
                                            If DeveloperMessage = "" Then
                                                DeveloperMessage = mException
                                            Else
                                                DeveloperMessage = DeveloperMessage & vbLf & mException
                                            End If
                                        End If
                                        mItem.Mapping.UserID = mTokenUserCode
                                        mItem.Mapping.UserName = mTokenWinUserCode
                                        mItem.Mapping.SecurityEnabled = mTokenIsAdmin
                                        mItem.Mapping.AdditionalOther = mAdditionalUserLogon
                                        mItem.Mapping.AdditionalPassword = mAdditionalPassword
                                    Else
                                    End If

                                    'CHEEKY WAY OF BEING ABLE TO LOGIN WITH ESPECIVELY PROVIDED CREDENTIALS
                                    'FACILITATE SINGLE FENTENO COMMANDER
                                    If torvoDexTokenLogon Then
                                        curUser.IsAdmin = False
                                        mItem.Mapping.UserID = ""
                                        mItem.Mapping.UserName = ""
                                        mItem.Mapping.SecurityEnabled = True 'Token logon uses SQL or API logon (not windows)
                                        mItem.Mapping.AdditionalOther = ""
                                        mItem.Mapping.AdditionalPassword = ""


                                        If UCase(mTokenDataLink) = UCase(mItem.Code) Then
                                            mItem.DemoMode = False

                                            mItem.AccessDenied = False
                                            mItem.Mapping.UserToken = mUserTokenDataLinkSpecific
                                            mItem.TransLimit = 0
                                        Else
                                            'All other denied, the primary too: only the data link is handed the token
                                            mItem.DemoMode = False

                                            mItem.AccessDenied = True   'Super user cant logon so need to re set 2017-07-09
                                            mItem.Mapping.UserToken = "" 'Give some defensive security
                                        End If
                                    End If

                                Catch ex As Exception
                                    DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
                                    Message = DeveloperMessage
                                    Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                                    ' An error on one product marks the session inactive and ends
                                    ' the logon with INTERNAL_ERROR. The partly built item stays
                                    ' in the list but no longer matches any logoff or sweep.
                                    .Active = False
                                    Logon = LS_USER_VALIDATE.INTERNAL_ERROR
                                    Exit Function
                                End Try

                            End If
                            Engine.Connection.ListMoveNext()
                        End While

                    Catch ex As Exception
                        DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
                        Message = DeveloperMessage

                        .Active = False
                        Logon = LS_USER_VALIDATE.INTERNAL_ERROR
                        Exit Function
                    End Try

                End If

                ' Set only after the product loop finishes, or when the item is reused. An earlier
                ' exit leaves it False.
                .LogonDone = True 'Tell it this passed current serialiastions

                curUser = Nothing
                ' In web service mode, logons other than the super user's refresh the product
                ' session state.
                If Engine.System.WebServiceMode Then
                    If mUserSessionItem.IsAdmin = False Then
                        Alchemy.Product.SessionStateRefresh()
                    End If
                End If

                Logon = LS_USER_VALIDATE.OK

            End With

        Catch ex As Exception
            DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message
            Message = DeveloperMessage
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Logon = LS_USER_VALIDATE.INTERNAL_ERROR
        End Try

    End Function
    ''' <summary>
    ''' The 1-based index of the current session. The setter also sets
    ''' Engine.System.SessionIdUserLogon from that session, or 0 when the index is outside 1 to
    ''' Count, so the engine and the session stay in step.
    ''' </summary>
    Public Property LogonSessionIndex() As Integer
        Get
            LogonSessionIndex = Alchemy.AlchemyBase.gUserSessionCurrent

        End Get
        Set(ByVal value As Integer)

            Alchemy.AlchemyBase.gUserSessionCurrent = value

            If value > 0 And value <= curUserSession.Count Then
                Engine.System.SessionIdUserLogon = curUserSession.Item(value).SessionIdLogon
            Else
                Engine.System.SessionIdUserLogon = 0
            End If
        End Set
    End Property


    ''' <summary>
    ''' The security logon ID of a session, or 0 for an index outside 1 to Count.
    ''' </summary>
    Public Function LogonSessionId(ByVal UserLogonSessionIndex As Integer) As Decimal

        If UserLogonSessionIndex > 0 And UserLogonSessionIndex <= curUserSession.Count Then
            LogonSessionId = curUserSession.Item(UserLogonSessionIndex).SessionIdLogon
        Else
            LogonSessionId = 0
        End If
    End Function

    ''' <summary>
    ''' Moving LastActivity forward keeps a session from being logged off by
    ''' LogoffInActiveUserSessions. Out-of-range indexes are ignored.
    ''' </summary>
    Public Sub LogonLastActivetySet(ByVal UserLogonSessionIndex As Integer, ByVal Value As Date)
        If UserLogonSessionIndex > 0 And UserLogonSessionIndex <= curUserSession.Count Then
            curUserSession.Item(UserLogonSessionIndex).LastActivity = Value
        End If
    End Sub
    Public Function LogonKilled() As Boolean
        LogonKilled = Engine.EngineBase.UserKilled(Engine.System.ApplicationID, False)
    End Function
    ''' <summary>
    ''' SHA hash of the trimmed user code, the password and the session ID, joined by dots. The same
    ''' user has a different hash in every engine session.
    ''' </summary>
    Private Function _UserLogonHash(UserCode As String, UserPassword As String, SessionID As String) As String
        _UserLogonHash = Engine.Library.HashKeySHA(Trim(UserCode) & "." & UserPassword & "." & SessionID)
    End Function

    ''' <summary>
    ''' Cleared before each security logon and passed by reference to Engine.User.Logon.
    ''' </summary>
    Public _LogonDatabaseKey As String = ""
    ''' <summary>
    ''' Cached copy of every user (code, stored password, CRC state), used to resolve logon hashes
    ''' without reading the user store for each hash.
    ''' </summary>
    Dim _UserCacheList As New csDtoUserList
    ''' <summary>
    ''' Decides whether the user cache is still usable, and reloads it otherwise. A missing cache,
    ''' an empty cache or a blank LastUpdated always reloads. If the store reports no serialisation
    ''' change time, the cache lives 30 seconds. If it reports one, the cache is kept only when that
    ''' time is unchanged and the cache was built at least one second after it. It then lives 30
    ''' seconds after a hash miss, and up to 30 minute boundaries otherwise. Example: a cache built
    ''' at 10:00:05 after a change at 10:00:00, with no miss, is kept until about 10:30.
    ''' </summary>
    Private Sub _UserCacheRefreshCheck()

        Try

            If _UserCacheList Is Nothing Then
            Else
                If _UserCacheList.Item Is Nothing Then
                Else
                    If _UserCacheList.LastUpdated = Nothing Then
                    Else
                        Dim mLastSerialChange As Date = Engine.System.SerialLastChange()
                        If mLastSerialChange = Nothing Then
                            If DateDiff(DateInterval.Second, _UserCacheList.LastUpdated, Now) < 30 Then
                                Exit Sub
                            End If
                        Else
                            If mLastSerialChange = _UserCacheList.LastDatabaseChange AndAlso DateDiff(DateInterval.Second, mLastSerialChange, _UserCacheList.LastUpdated) >= 1 Then

                                If _UserCacheList.UserNotFoundDetected Then
                                    If DateDiff(DateInterval.Second, _UserCacheList.LastUpdated, Now) < 30 Then
                                        Exit Sub
                                    End If
                                Else
                                    If DateDiff(DateInterval.Minute, _UserCacheList.LastUpdated, Now) <= 30 Then
                                        Exit Sub
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If
            ' Reloading replaces the whole list. The load uses FastMode, so no profile lookup is
            ' done per user.
            _UserCacheList = New csDtoUserList

            _UserCacheList.LastUpdated = Now
            _UserCacheList.LastDatabaseChange = Engine.System.SerialLastChange
            _UserCacheList.UserNotFoundDetected = False
            Engine.User.Find("<ALL>", True)
            While Engine.User.Eof = False
                Dim mItem As csDtoUserItem = _UserCacheList.Add
                _UserTransfer(mItem, True)
                Engine.User.MoveNext()
            End While

        Catch ex As Exception
            ' Clearing LastUpdated after a failed load makes the next check reload again instead
            ' of trusting a partial list.
            If _UserCacheList IsNot Nothing Then
                _UserCacheList.LastUpdated = Nothing
            End If
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves a logon hash to a user. The hash is recomputed for each cached user with the
    ''' current session ID, once with the code as stored and once upper-cased, so hashes from Logon
    ''' match either way. On a match it returns the code and the stored password, and returns False
    ''' with a corruption message if that record failed its CRC. A miss sets UserNotFoundDetected,
    ''' which shortens the cache life so that a newly added user is found sooner.
    ''' </summary>
    Private Function _ValidateHash(ValidateUserHash As String, ByRef UserCode As String, ByRef UserPassword As String, ByRef Message As String) As Boolean

        Try

            Dim mHashBefore As String
            Dim mHashAfter As String
            Dim mHashAfterUCase As String
            Dim I As Integer
            UserCode = ""
            UserPassword = ""
            Message = ""
            If UserDetailsAreHashed(ValidateUserHash, "") Then
                _UserCacheRefreshCheck()

                ' Each cached user costs two SHA computations, so the cost of a lookup grows with
                ' the number of users.
                For I = 0 To _UserCacheList.Item.Length - 1
                    mHashBefore = _UserCacheList.Item(I).Password
                    mHashAfter = _UserLogonHash(_UserCacheList.Item(I).Code, mHashBefore, Engine.System.SessionId)
                    mHashAfterUCase = _UserLogonHash(_UserCacheList.Item(I).Code.ToUpper, mHashBefore, Engine.System.SessionId)
                    If mHashAfter = ValidateUserHash Or mHashAfterUCase = ValidateUserHash Then
                        UserCode = _UserCacheList.Item(I).Code
                        UserPassword = mHashBefore
                        If _UserCacheList.Item(I).FailedCRC Then
                            Message = Engine.Language.TransMes("@CORRUPT_INFO") & vbLf & Engine.Language.TransMes("@USER") & ":" & UserCode
                            _ValidateHash = False
                        Else
                            _ValidateHash = True
                        End If
                        Exit Function
                    End If
                Next
            End If
            _UserCacheList.UserNotFoundDetected = True
            _ValidateHash = False

        Catch ex As Exception
            Message = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            _ValidateHash = False
        End Try
    End Function
    ''' <summary>
    ''' Treats the text as a hash when it is longer than 30 characters, contains no space and comes
    ''' with an empty password. For example, a 40-character string with no spaces and no password
    ''' counts, while "admin" or a code containing a space does not. In every other case the
    ''' function returns the Boolean default, False.
    ''' </summary>
    Private Function UserDetailsAreHashed(UserCode As String, UserPassword As String) As Boolean
        If Len(UserCode) > 30 And UserPassword = "" And InStr(UserCode, Space(1)) = 0 Then
            UserDetailsAreHashed = True
        End If
    End Function
    ''' <summary>
    ''' Checks a user code and password, or a logon hash, without creating a session. Afterwards it
    ''' restores the user record that was current before the call. LastAttempt only changes a
    ''' wrong-password result to PASSWORD_TOO_MANY_ATTEMPTS. A data link token is accepted at once
    ''' as OK.
    ''' </summary>
    Public Function Validate(UserCode As String, UserPassword As String, Mode As LS_USER_VALIDATE_MODE, LastAttempt As Boolean, ByRef Message As String) As LS_USER_VALIDATE
        Dim mUserCodeCur As String = ""
        Dim mPasswordExpired As Boolean = False
        Dim mUserCodeGood As String = ""
        Dim mUserPasswordGood As String = ""

        Message = ""

        Try
            mUserCodeCur = Engine.User.CodeSafe

            If Trim(UserCode) = "" Then
                Message = Engine.Language.TransMes("@MANDATORY_FLD", "@USERID")
                Validate = LS_USER_VALIDATE.NAME_IS_BLANK
                Exit Function
            End If

            If _IsUserDataLinkToken(UserCode) Then
                Validate = LS_USER_VALIDATE.OK
                Exit Function
            End If

            'ALLOW THIS IF WE ARE USING HASH CODES TO VALIDATE USER
            If UserDetailsAreHashed(UserCode, UserPassword) Then
                If _ValidateHash(UserCode, mUserCodeGood, mUserPasswordGood, Message) Then
                    ' The flag is used here to mean that the hash already proved the password, so
                    ' the password comparison is skipped.
                    mPasswordExpired = True 'Then no tests are required
                Else
                    ' A hash miss with no message falls through to the normal lookup with the text
                    ' as the user code. A message, which comes from a corrupt record or an
                    ' exception, returns CORRUPT_DATA.
                    If Message <> "" Then
                        Validate = LS_USER_VALIDATE.CORRUPT_DATA
                        GoTo 1
                    End If
                End If

            End If

            If mPasswordExpired = False Then

                If Engine.User.Find(UserCode) Then
                    Message = Engine.Language.TransMes("@USER_PSINVALID")
                    Validate = LS_USER_VALIDATE.NAME_NOT_FOUND
                    GoTo 1
                End If

                mUserCodeGood = Engine.User.Code
                mUserPasswordGood = Engine.User.Password

                If UserPassword <> Engine.User.Password Then
                    If LastAttempt Then
                        Message = Engine.Language.TransMes("@LOGON_ATTEMPTS")
                        Validate = LS_USER_VALIDATE.PASSWORD_TOO_MANY_ATTEMPTS
                    Else
                        Message = Engine.Language.TransMes("@LOGON_PASSWD")
                        Validate = LS_USER_VALIDATE.PASSWORD_IS_INVALID
                    End If
                    GoTo 1
                End If

            Else
                ' Positions the user record on the code resolved from the hash, for the checks
                ' below.
                If Engine.User.Find(mUserCodeGood) Then
                    Message = Engine.Language.TransMes("@USER_PSINVALID")
                    Validate = LS_USER_VALIDATE.NAME_NOT_FOUND
                    GoTo 1
                End If
            End If


            If Engine.User.FailedCRC Then
                Message = Engine.Language.TransMes("@CORRUPT_INFO") & vbLf & Engine.Language.TransMes("@USER") & ":" & UserCode
                Validate = LS_USER_VALIDATE.CORRUPT_DATA
                GoTo 1
            End If

            ' On the password path both values come from the same record, so they are equal. On
            ' the hash path the password from the cache is compared with the record, which rejects
            ' a hash made before the password was changed.
            If mUserPasswordGood <> Engine.User.Password Then
                If LastAttempt Then
                    Message = Engine.Language.TransMes("@LOGON_ATTEMPTS")
                    Validate = LS_USER_VALIDATE.PASSWORD_TOO_MANY_ATTEMPTS
                Else
                    Message = Engine.Language.TransMes("@LOGON_PASSWD")
                    Validate = LS_USER_VALIDATE.PASSWORD_IS_INVALID
                End If
                GoTo 1
            Else
                ' The super user is refused in NORMAL mode. Other users are refused in ADMIN_ONLY
                ' mode. A blank password is refused when passwords are mandatory, but the super
                ' user is exempt from that rule.
                If mUserCodeGood.ToUpper = Engine.User.SuperUser.ToUpper Then
                    If Mode = LS_USER_VALIDATE_MODE.NORMAL Then
                        Message = Engine.Language.TransMes("@LOGON_USR_NG", mUserCodeGood)
                        Validate = LS_USER_VALIDATE.NAME_CAN_NOT_BE_SUPERUSER
                        GoTo 1
                    End If
                ElseIf Mode = LS_USER_VALIDATE_MODE.ADMIN_ONLY Then
                    Message = Engine.Language.TransMes("@LOGON_SUPER", Engine.User.SuperUser)
                    Validate = LS_USER_VALIDATE.NAME_MUST_BE_SUPERUSER
                    GoTo 1
                ElseIf Engine.User.PasswordIsMandatory And mUserPasswordGood = "" And Not mUserCodeGood.ToUpper = Engine.User.SuperUser.ToUpper Then
                    Message = Engine.Language.TransMes("@PASSWORD_MAN") & vbLf & vbLf & Engine.Language.TransMes("@PASSWORD_ENNW")
                    Validate = LS_USER_VALIDATE.PASSWORD_IS_MANDATORY
                    GoTo 1
                End If
            End If

1:
            ' Puts the previously current user record back, so Validate leaves the engine where it
            ' found it. Both checks have already run before this point.
            If mUserCodeCur <> "" Then
                If mUserCodeCur <> Engine.User.CodeSafe.Trim Then
                    Engine.User.Find(mUserCodeCur)
                End If
            End If

        Catch ex As Exception
            Message = Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message
            Validate = LS_USER_VALIDATE.INTERNAL_ERROR
        End Try
    End Function
    ''' <summary>
    ''' True only when a user is logged on to the Alchemy layer and the serialisation does not deny
    ''' this user the given application. Errors also give False.
    ''' </summary>
    Public Function AllocationCheck(UserCode As String, ApplicationID As LS_APPLICATION) As Boolean
        Dim mUserCode As String
        Dim mMessage As String = ""

        mUserCode = Trim(UserCode)
        Try

            If Alchemy.AlchemyBase.AlchemyUserIsLoggedOn = False Then
                AllocationCheck = False
                Exit Function
            End If

            If Engine.EngineBase.SerialUserDeniedAccessToApplication(mUserCode, mMessage, ApplicationID) = True Then
                AllocationCheck = False
                Exit Function
            End If
            AllocationCheck = True

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            AllocationCheck = False
        End Try

    End Function
    ''' <summary>
    ''' Copies the engine's current user record into a DTO. The category is ADMIN only when the code
    ''' equals the super user code exactly, with case counted here. FastMode leaves the profile
    ''' description blank. Otherwise the profile is filled only when ProfileFind finds it, that is,
    ''' when it returns False.
    ''' </summary>
    Private Sub _UserTransfer(ByRef UserItem As csDtoUserItem, FastMode As Boolean)

        With UserItem
            .Code = Engine.User.Code
            .Description = Engine.User.Description
            If Engine.User.Code = Engine.User.SuperUser Then
                .Category = LS_USER_CATEGORY.ADMIN
            Else
                .Category = LS_USER_CATEGORY.NORMAL
            End If
            .Password = Engine.User.Password
            .FailedCRC = Engine.User.FailedCRC
            If FastMode Then 'Avoid SQL look up speed up performance
                .Profile.Code = Engine.User.ProfileCode
                .Profile.Description = ""
            Else
                If Engine.User.ProfileFind(Engine.User.ProfileCode) = False Then
                    .Profile.Code = Engine.User.ProfileCode
                    .Profile.Description = Engine.User.ProfileDescription
                End If
            End If
        End With

    End Sub
    ''' <summary>
    ''' Returns Nothing when no user is logged on. Otherwise it returns an item that stays empty
    ''' when the code is not found or an error occurs. The previously current user record is
    ''' restored in the Finally block on every path.
    ''' </summary>
    Public Function Find(UserCode As String) As csDtoUserItem
        Find = Nothing
        Dim mUserCodeCur As String = ""
        Dim mResult As New csDtoUserItem
        Try
            If Alchemy.AlchemyBase.AlchemyUserIsLoggedOn = False Then
                Exit Function
            End If

            mUserCodeCur = Trim(Engine.User.CodeSafe)
            If Engine.User.Find(UserCode) Then
            Else
                _UserTransfer(mResult, False)
            End If

        Catch ex As Exception

        Finally
            If mUserCodeCur <> "" Then Engine.User.Find(mUserCodeCur)
        End Try
        Find = mResult
    End Function
    ''' <summary>
    ''' Lists every user with profile descriptions, using the full, slower transfer. The list is
    ''' empty when no user is logged on. The current user record is restored afterwards.
    ''' </summary>
    Public Function ListGet() As csDtoUserList

        ListGet = New csDtoUserList

        Dim mUserCodeCur As String = ""
        Try
            If Alchemy.AlchemyBase.AlchemyUserIsLoggedOn = False Then
                Exit Function
            End If

            mUserCodeCur = Trim(Engine.User.CodeSafe)
            Engine.User.Find("<ALL>", True)
            While Engine.User.Eof = False
                Dim mItem As csDtoUserItem = ListGet.Add
                _UserTransfer(mItem, False)
                Engine.User.MoveNext()
            End While

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            If mUserCodeCur <> "" Then Engine.User.Find(mUserCodeCur)
        End Try

    End Function

    ''' <summary>
    ''' The UserCode argument must be a logon hash, which identifies the user and the stored
    ''' password. The new passwords arrive Triple-DES encrypted. The key text is the upper-cased
    ''' user code, the stored password and the session ID, joined by dots. Both new passwords are
    ''' decrypted with it before being handed to Engine.User.PasswordChange. If decryption fails, it
    ''' returns False with a message.
    ''' </summary>
    Public Function PasswordChange(UserCode As String, OldPassword As String, NewPassword1 As String, NewPassword2 As String, LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
        Dim mUserCodeGood As String = ""
        Dim mUserPasswordGood As String = ""
        Dim mUserPasswordNew1 As String = ""
        Dim mUserPasswordNew2 As String = ""
        Dim mHash As String

        Try

            If _ValidateHash(UserCode, mUserCodeGood, mUserPasswordGood, ErrorMessage) = False Then
                If ErrorMessage = "" Then
                    ErrorMessage = Engine.Language.TransMes("@USER_PSINVALID")
                End If
                Return False
            End If

            ' The user code is trimmed after upper-casing, as in _UserLogonHash, so the key text
            ' matches what the client can build from its own logon details.
            mHash = Trim(mUserCodeGood.ToUpper) & "." & mUserPasswordGood & "." & Engine.System.SessionId


            Try
                mUserPasswordNew1 = Engine.Library.DecryptTripleDES(mHash, NewPassword1)
                mUserPasswordNew2 = Engine.Library.DecryptTripleDES(mHash, NewPassword2)
            Catch ex As Exception
                ErrorMessage = "Invalid encryption of new passwords" & vbLf & ex.Message
                Return False
            End Try

            PasswordChange = Engine.User.PasswordChange(mUserCodeGood, mUserPasswordGood, mUserPasswordNew1, mUserPasswordNew2, LastAttempt, ErrorMessage)
            ' The user cache still holds the old password: it is read again at the next logon.
            If PasswordChange Then _UserCacheList.LastUpdated = Nothing
            Return PasswordChange

        Catch ex As Exception
            ErrorMessage = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Engine.Client.Find returns True when the setting is missing, and the default user code is
    ''' then "".
    ''' </summary>
    Public Function DefaultUserGet() As String
        DefaultUserGet = ""

        If Engine.Client.Find("LS_SYS", "DefUserID", DefaultUserGet) Then
            DefaultUserGet = ""
        End If
    End Function
    ''' <summary>
    ''' Blank codes are ignored, so an earlier default is never overwritten with an empty value.
    ''' </summary>
    Public Sub DefaultUserSet(ByVal UserCode As String)

        If Trim(UserCode) = "" Then Exit Sub

        Engine.Client.SetData("LS_SYS", "DefUserID", UserCode)

    End Sub

End Class

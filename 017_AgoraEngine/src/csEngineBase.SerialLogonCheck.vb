Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Xceed.Zip
Imports Xceed.Compression
Imports Xceed.FileSystem
Imports Xceed.Ftp

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals

#Region "Serial Logon Check"


	Friend Function SerialLogonCheck(ByVal UserCode As String, ByVal Password As String, _
																		ByVal SuperUserCode As String, ByVal LogonAttempts As Short, _
																		ByVal DontActuallyLogon As Boolean, ByRef DisplayMessage As String, _
																		Optional ByVal CentralServerMode As Boolean = False, _
																		Optional ByVal UseComputerName As String = "") As LS_USER_LOGON

		Dim ComputerName As String = ""
		Dim ReturnLogon As LS_USER_LOGON
		ReturnLogon = LS_USER_LOGON.IS_OK
		'We MUST differentiating between correct User/Pass but not able to logon

		On Error GoTo GeneralFailure

		DisplayMessage = ""
		LogMessage("SerialLogonCheck", "UserCode=" & UserCode)
		If LogonAttempts > 4 Then
			' Five or more attempts end the check here, before the user code is even looked at,
			' and the failure is logged with the given or local computer name. The four-attempt
			' limit below applies only once the user code has been tried: for example,
			' LogonAttempts = 5 returns here, while 4 gets as far as the user or password test.
			UserSystemLoggingStateAdd("PWD", 0, UserCode, "", xif(UseComputerName = "", GetComputerName(), UseComputerName))
			DisplayMessage = TranslateMes("@LOGON_ATTEMPTS")
			Return LS_USER_LOGON.IS_TOO_MANY_ATTEMPTS
		Else
			If Trim(UserCode) = "" Then
				DisplayMessage = TranslateMes("@MANDATORY_FLD", "@USERID")
				Return LS_USER_LOGON.IS_USER_NOT_FOUND
			Else
				' A True result from UserFind leads to not-found, unless the user code equals the
				' superuser code.
				If UserFind(UserCode, False, False) Then
					If SuperUserCode = "" Or SuperUserCode <> UserCode Then
						' When the user is unknown, a count of 4 is reported as too many attempts
						' rather than as not found. The same limit is used for a wrong password
						' below.
						If LogonAttempts > 3 Then
							UserSystemLoggingStateAdd("PWD", 0, UserCode, "", "")
							DisplayMessage = TranslateMes("@LOGON_ATTEMPTS")
							Return LS_USER_LOGON.IS_TOO_MANY_ATTEMPTS
						Else
							DisplayMessage = TranslateMes("@LOGON_NO_USR")
							Return LS_USER_LOGON.IS_USER_NOT_FOUND
						End If
					End If
				End If
			End If
		End If
		' The password is compared with CurUser as it stands after the UserFind call above.
		If CurUser.Password <> Password Then
			If LogonAttempts > 3 Then
				UserSystemLoggingStateAdd("PWD", 0, UserCode, "", "")
				DisplayMessage = TranslateMes("@LOGON_ATTEMPTS")
				Return LS_USER_LOGON.IS_TOO_MANY_ATTEMPTS
			Else
				DisplayMessage = TranslateMes("@LOGON_PASSWD")
				Return LS_USER_LOGON.IS_PASSWORD_INVALID
			End If
		Else
			' A check-only call skips the blank-password and password-expiry tests.
			If DontActuallyLogon Then
			Else
				'Do not allow users to logon with no password
				'However allow superuser to do this with user2SU()
				If CurUser.PasswordIsMandatory And _
					Trim(Password) = "" And _
					SuperUserCode = "" Then
					DisplayMessage = TranslateMes("@PASSWORD_MAN") & vbLf & vbLf & TranslateMes("@PASSWORD_ENNW")
					Return LS_USER_LOGON.IS_PASSWORD_INVALID
				Else
					If Not DontActuallyLogon Then
						'End of the mandatory password check
						If UseComputerName <> "" Then
							' ComputerName stays "" unless a name was passed in. The same value
							' goes to the other-computer check and into its message.
							ComputerName = UseComputerName
						Else
							ComputerName = ""
						End If
						' Expiry is tested only when the user has a positive day count and a real
						' expiry date.
						If CurUser.PasswordExpiresAfterDays > 0 Then
							If CurUser.PasswordExpiryDate <> LE_DATE_IS_NULL Then
								If CurUser.PasswordExpiryDate < Now Then
									DisplayMessage = TranslateMes("@PASSWORD_EXPIR")
									Return LS_USER_LOGON.IS_PASSWORD_EXPIRED
								End If
							End If
						End If
					End If
				End If
			End If
		End If

		' A superuser logon returns IS_OK here. It skips the brand, serialisation and
		' other-computer checks, and UserLogon is not called.
		If SuperUserCode <> "" Then
			If SuperUserCode <> UserCode Then
				DisplayMessage = TranslateMes("@LOGON_SUPER", SuperUserCode)
				Return LS_USER_LOGON.IS_MUST_LOGIN_AS_SUPERUSER
			Else
				'Login as superuser & action is to alter, so only superuser can then login as superuser.
				curSerialisation.IsSuperUser = True
				Return ReturnLogon
			End If
		Else

			' An ordinary logon may not use the superuser's name.
			If UserCode = LE_USER_NAME_SUPERUSER Then
				DisplayMessage = TranslateMes("@LOGON_USR_NG", LE_USER_NAME_SUPERUSER)
				Return LS_USER_LOGON.IS_CANT_USE_SUPERUSER
			End If

		End If

		'CHECK SERIALISATION
		If curSerialisation.BrandID <> 0 AndAlso curSerialisation.BrandID <> ec.Branding.Id Then
			'Dont allow this
			If curSerialisation.DeveloperMode Then
				' Developer serialisation lets a brand mismatch through with only a log entry. A
				' BrandID of 0 skips the comparison entirely.
				LogMessage("", "vision brand id's do not match that's OK because they are serialised for Developer")
			Else
				LogMessage("!!", "Can only use vision against the same branded vision Brand ID=" & ec.Branding.Id & vbLf & "curSerialisation.BrandID=" & curSerialisation.BrandID)
				DisplayMessage = TranslateMes("@VIS_SERIAL_INV") & vbLf & vbLf & _
				TranslateMes("@PRIM_PROD") & vbLf & TranslateMes("@COPYRIGHT")
				Return LS_USER_LOGON.IS_SERIALISATION_KEY_INVALID
			End If
		End If


		If Not DontActuallyLogon Then

			' Only a real logon checks whether the user is already in use on another computer.
			If UserLogonAlreadyLoggedOnAnotherComputer(UserCode, ComputerName, CentralServerMode) Then
				DisplayMessage = TranslateMes("@LOGON_COMP_NG", ComputerName, UserCode)
				Return LS_USER_LOGON.IS_ANOTHER_COMPUTER_ALREADY_USING_THIS_USER
			End If
		End If
		' An invalid key fails first. Demo and NoBullShit serialisations skip the expiry, access
		' and licensee tests and go straight to the module check.
		If curSerialisation.SerialKeyInvalid Then
			DisplayMessage = TranslateMes("@VIS_SERIAL_INV")
			Return LS_USER_LOGON.IS_SERIALISATION_KEY_INVALID
		ElseIf curSerialisation.DemoMode Or curSerialisation.NoBullShit Then
			SerialLogonUserAllocAndModulesCheck(UserCode)
		Else
			If curSerialisation.ExpiredWarningRequired Then
				DisplayMessage = TranslateMes("@VIS_EXPIRED")
				Return LS_USER_LOGON.IS_SERIALISATION_EXPIRED
			ElseIf curSerialisation.ApplicationAccessDenied Then
				DisplayMessage = TranslateMes("@LOGON_APP_NG")
				Return LS_USER_LOGON.IS_SERIALISATION_DENIES_ACCESS_TO_THIS_APPLICATION
			ElseIf SerialUserDeniedAccessToApplication(UserCode, DisplayMessage, ec.Application) Then
				Return LS_USER_LOGON.IS_USER_NOT_ALLOCATED_TO_THIS_APPLICATION
			ElseIf curSerialisation.LicenseeNoIsNotUniform AndAlso ec.Application <> csEngineConstants.LS_APPLICATION.IS_SETUP Then
				DisplayMessage = TranslateMes("@LICENSEE_NO_ER", curSerialisation.LicenseeNo) & vbLf & vbLf & _
					TranslateMes("@VIS_SERIAL_INV")
				Return LS_USER_LOGON.IS_LICENSEE_NO_IS_NOT_UNIFORM
			Else

				If DontActuallyLogon Then
					'Don't check expiry and expiry soon
				Else

					' Expiring soon is only a warning: the result is set, but the logon continues.
					' With ExpirySoonDays = 0 the expired message is used; with 5, the expires-in
					' message gets "5".
					If curSerialisation.ExpirySoonWarningRequired Then
						If curSerialisation.ExpirySoonDays < 1 Then
							DisplayMessage = TranslateMes("@EXPIRED%", curSerialisation.ExpiryProductDescription) & vbLf
						Else
							DisplayMessage = TranslateMes("@VIS_EXPIRIES", curSerialisation.ExpiryProductDescription, curSerialisation.ExpirySoonDays.ToString()) & vbLf
						End If
						ReturnLogon = LS_USER_LOGON.IS_SERIALISATION_EXPIRES_SOON
					End If

				End If
				SerialLogonUserAllocAndModulesCheck(UserCode)
				If DontActuallyLogon Then
					'Simply don't care if logon count exceeded. This is because this function
					'UserForUserCodeDisplayLeastRecentlyUsed will logoff the underlying user(s) if 
					'they are not used in the last 5 minutes
					'So we don't even do the check
				Else
					' Going over the concurrent user count also only sets a warning result. A
					' check-only call skips this, as the comment above explains.
					If SerialUserDeniedAccessToProductModuleConcurrentMaxCheck(UserCode, DisplayMessage) Then
						ReturnLogon = LS_USER_LOGON.IS_USER_MAXED_OUT_FENTENO_USER_COUNTS_WARNING
					End If
				End If
			End If 'if (Not SerialUserDeniedAccessToApplication()) Then Else
		End If '(curSerialisation.SerialKeyInvalid) Then
		'bug 3123
		If UserFind(UserCode, False, False) Then
			' In this branch a superuser logon takes the superuser code as CurUser.Code; any other
			' user is refused.
			If SuperUserCode <> "" Then
				CurUser.Code = SuperUserCode
				CurUser.CurrentSet = LE_CURRENT_RECORD.IS_SET
			Else
				DisplayMessage = TranslateMes("@INVALID_ID", UserCode)
				Return LS_USER_LOGON.IS_USER_NOT_FOUND
			End If
		End If

		' The default user ID is saved even for a check-only call, but not for superuser or
		' central-server logons.
		If SuperUserCode = "" And Not CentralServerMode Then
			ClientSetData("LS_SYS", "DefUserID", UserCode)
		End If

		' The returned value can be a warning (expires soon, or maxed out) even though UserLogon
		' still runs.
		If DontActuallyLogon Then Return ReturnLogon
		UserLogon(ec.Application, "", "")
		Return ReturnLogon

' Any runtime error is reported as user not found, and any message already set is kept.
GeneralFailure:
		SystemWarning("SerialLogonCheck", "Error " & Err.Number & " " & Err.Description)
		If DisplayMessage = "" Then
			DisplayMessage = TranslateMes("@LOGON_NO_USR")
		End If
		Return LS_USER_LOGON.IS_USER_NOT_FOUND
	End Function

	''' <summary>
	''' Returns False for the five listed applications and True for every other one.
	''' </summary>
	Private Function SerialApplicationIsServerSet() As Boolean
		Select Case ec.Application
			Case LS_APPLICATION.IS_XL, LS_APPLICATION.IS_WORD, LS_APPLICATION.IS_EXECUTIVE, LS_APPLICATION.IS_REPORT_WRITER, LS_APPLICATION.IS_FENTENO_QUERY_SERVICES
				Return False
			Case Else
				Return True
		End Select
	End Function
	Friend Sub SerialChangesMadeTo(ByVal KeyWord As String, Optional ByVal Data As String = "")
		' This engine's own change is read at once, not after the ten seconds that its last reading stands.
		If KeyWord = "SETUP" Then _SerialChangeLastHitWasDateTime = Nothing
		' Writes the current time as text1 and Data as text2 under "AG_LAST_CHANGE:" plus the
		' keyword, inserting or updating as needed. The error result is not checked.
		ServerRegisterCommit("AG_LAST_CHANGE:" & KeyWord, 0, Format(Now, "yyyy-MM-dd HH\:mm\:ss"), Data, "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
	End Sub
	Friend Function SerialLastChangeGet() As Date
		Try
			SerialLastChangeGet = Nothing
			' Serves the last result for up to ten seconds. For example, after a read at 12:00:00,
			' calls at 12:00:08 or 12:00:10 return the cached value, and 12:00:11 reads the
			' register again.
			If _SerialChangeLastHitWasDateTime <> Nothing AndAlso DateDiff(DateInterval.Second, _SerialChangeLastHitWasDateTime, Now) <= 10 Then
				Return _SerialChangeLastResult
			End If
			' A True result from ServerRegisterFind means no row, so the result stays Nothing.
			' That Nothing is cached too.
			If ServerRegisterFind("AG_LAST_CHANGE:SETUP", False, "", False, Nothing, False) Then
			ElseIf Trim(curServerReg.Dtext1) = "" Then
				SerialLastChangeGet = Nothing
			Else
				' Parses the timestamp text written by SerialChangesMadeTo. If parsing throws,
				' Nothing is returned and the cache time is not updated, so the next call reads
				' again.
				SerialLastChangeGet = ConvDateAllLanguages(curServerReg.Dtext1)
			End If

			_SerialChangeLastHitWasDateTime = Now
			_SerialChangeLastResult = SerialLastChangeGet
		Catch
		End Try
	End Function
	''' <summary>
	''' Works like SerialLastChangeGet but for the USR-CLR key, with its own ten-second cache. Only
	''' the SETUP keyword resets a cache in SerialChangesMadeTo, so this one is never reset early.
	''' </summary>
	Friend Function SerialUserClearLastChangeGet() As Date
		Try
			SerialUserClearLastChangeGet = Nothing
			If _SerialUserClearChangeLastHitWasDateTime <> Nothing AndAlso DateDiff(DateInterval.Second, _SerialUserClearChangeLastHitWasDateTime, Now) <= 10 Then
				Return _SerialUserClearChangeLastResult
			End If
			If ServerRegisterFind("AG_LAST_CHANGE:USR-CLR", False, "", False, Nothing, False) Then
			ElseIf Trim(curServerReg.Dtext1) = "" Then
				SerialUserClearLastChangeGet = Nothing
			Else
				SerialUserClearLastChangeGet = ConvDateAllLanguages(curServerReg.Dtext1)
			End If

			_SerialUserClearChangeLastHitWasDateTime = Now
			_SerialUserClearChangeLastResult = SerialUserClearLastChangeGet
		Catch
		End Try
	End Function
#End Region

End Class

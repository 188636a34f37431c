Imports System.Threading

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals

	'===========================================================================================
	' USER
	'===========================================================================================

	'Summary: Unilaterally logs out the the user from the ERP system.  Use with caution as this can cause data integerity problems if you remove a user when they are not logged off.  This function is really only for dealing with the main administrator in case the user accidently logs off as he/she.
	'Parameters: User to be logged off.
	'Returns: True Logout failed or function was used incorrectly.
	'Remarks: Use of this should be monitored and only done after the user's usage has been confirmed.  If the user were to be logged on the replication would be lost doing this so should be done with a lot of care.
	Friend Function UserLogoff(ByVal AppID As LS_APPLICATION, ByVal SessionID As Decimal, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal ComputerName As String) As Boolean
		Dim strFunctionName As String
		Try
			If SessionID = 0 Then
				strFunctionName = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name
				Me.SystemWarning(strFunctionName, "invalid SessionID")
				Return True
			End If
			If ec.Logging Then Me.LogMessage("UserLogoff", "User=" & UserCode & " AppID=" & AppID & " SessionID=" & SessionID)
			Me.UserSystemLoggingStateAdd("OUT", SessionID, UserCode & xif(UserTakesOneCountPerAppSession, " *", ""), UserProfileCode, "")
			ServerRegisterDelete(UserServerRegLogonKey(AppID, SessionID) & "*", False)
			ServerRegisterDelete(UserServerRegLogonKey(LS_APPLICATION.IS_ANY, SessionID) & "*", False)
			ServerRegisterDelete(UserServerRegLogonKey(LS_APPLICATION.IS_SERIAL_POOLED, SessionID) & "*", False)
			Return False
		Catch ex As Exception
			strFunctionName = Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name
			Me.SystemWarning(strFunctionName, ex.Message)
			Return True
		End Try
	End Function

	'Summary: Unilaterally logs out ALL active users of a given user.
	'Remarks: Also tidies up the log files.
	Friend Sub UserLogoffClearFor(ByVal UserCode As String, ByVal Application As LS_APPLICATION)

		Me.ServerRegisterDeleteExtended(UserServerRegLogonKey(Application, 0), LS_SERVER_REG_SEARCH.IS_NONE, 0, LS_SERVER_REG_SEARCH.IS_NONE, "", LS_SERVER_REG_SEARCH.IS_EQUAL, UserCode, LS_SERVER_REG_SEARCH.IS_NONE, "", False)
		SerialChangesMadeTo("USR-CLR", "")

	End Sub

	'Summary: Returns an array of active user sessions
	Friend Function UserActiveSessionListGet(ByVal Application As LS_APPLICATION, ByRef LogonSessionID() As Decimal, ByRef Count As Integer) As Boolean
		Dim drMove As IDataReader
		Try
			Count = -1
			LogonSessionID = Nothing
			If curSerialisation.DemoMode Then Return False
			drMove = Nothing
			If Me.ServerRegisterFind(UserServerRegLogonKey(Application, 0), False, "", False, drMove, True) = False Then
				Do Until Me.ServerRegisterEof(drMove)
					Try
						Dim decSessionID As Decimal = Me.UserServerRegLogonKeyGetSessionID(curServerReg.KeyID)
						Count += 1
						ReDim Preserve LogonSessionID(Count)
						LogonSessionID(Count) = decSessionID
					Catch
					End Try
					Me.ServerRegisterMoveNext(drMove)
				Loop
			End If
			Return False
		Catch ex As Exception
			Return True
		End Try
	End Function

	'Summary: If the user loggs on then checks that the SERIAL_USER key has not been deleted by a systems administrator.  If it has then the user is killed.
	'Remarks:
	'See Also:
	Public Function UserKilled(ByVal Application As LS_APPLICATION, ByVal ShowMessage As Boolean) As Boolean
		Dim bolFound As Boolean
		If curSerialisation.DemoMode Then Return False
		If CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then
			Me.SystemError("UserKilled", "No current user set")
			Return False
		End If
		If ec.Logging Then Me.LogMessage("UserKilled", "Check")
		If Me.ServerRegisterFind(UserServerRegLogonKey(Application, ec.SessionIdUserLogon), False, "", False, Nothing, False) Then
			bolFound = True
		End If
		CurUser.Killed = bolFound
		If bolFound AndAlso ec.SilentRunning = False Then
			Me.LogMessage("UserKilled", "YES")
			If ShowMessage Then MsgBox(Me.TranslateMes("@USER_KILLED", CurUser.Code, Nothing, Nothing, Nothing, Nothing), MsgBoxStyle.Exclamation, Me.TranslateMes("@LOGON_CLEAR", Nothing, Nothing, Nothing, Nothing, Nothing))
		End If
		Return bolFound
	End Function

	'Summary: Updates the current user's password.
	'Returns:
	'-False        Success
	'-True         Failed
	'Remarks:
	'-Doesn't matter if ShowErr is true/false, it always checks that the
	' password is actually OK.  ShowErr just governs whether the error's reported.
	'See Also:
	Friend Function UserPasswordUpdate(ByRef NewPassword As String, ByRef ShowError As Boolean, Optional ByVal ResetForceChange As Boolean = False) As Boolean
		Dim strCode, strPassword, strAdd3, strAdd4 As String
		Dim _Expiry As Date
		Dim lngExpiry As Integer
		Dim strKeyID As String
		Dim intCRCStart, intCRCEnd As Integer
		If CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then
			Me.SystemError("UserPasswordUpdate", "No current user set")
		Else
			CurUser.Password = NewPassword
			If Me.ServerRegisterFind(UserServerRegDefine(CurUser.Code), False, "", False, Nothing, False) = True Then
				If ec.SilentRunning = False And ShowError = True Then MsgBox(Me.TranslateMes("@LOGON_NO_USR", Nothing, Nothing, Nothing, Nothing, Nothing), MsgBoxStyle.Information, CurUser.Code)
				Return True
			Else
				strKeyID = curServerReg.KeyID
				If CurUser.PasswordExpiresAfterDays > 0 Then
					_Expiry = DateAdd(DateInterval.Day, CurUser.PasswordExpiresAfterDays, Now)
				Else
					_Expiry = Date.FromOADate(0)
				End If
				lngExpiry = Convert.ToInt32(ValCurrency(Format(_Expiry, "yyyyMMdd")))
				strCode = RTrim(curServerReg.Dtext1)
				strPassword = Me.SecretCode(NewPassword)
				strAdd3 = RTrim(curServerReg.Dtext3)
				strAdd4 = RTrim(curServerReg.Dtext4)
				If ResetForceChange Then strAdd4 = Replace(strAdd4, LE_USER_PASSWORD_FORCE_CHANGE_TAG, "")
				intCRCStart = InStr(strAdd4, LE_USER_CRC_TAG)
				If intCRCStart > 0 Then
					intCRCEnd = InStr(intCRCStart, strAdd4, "}")
					If intCRCEnd > 0 Then strAdd4 = Left(strAdd4, intCRCStart - 1) & LE_USER_CRC_TAG & Me.UserDetailsCRC(CurUser.Code, NewPassword, CurUser.ProfileCode) & Mid(strAdd4, intCRCEnd)
				End If
				Me.ServerRegisterCommit(strKeyID, lngExpiry, strCode, strPassword, strAdd3, strAdd4, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
			End If
			Return False
		End If
		Return True
	End Function

	'Summary: Finds a user with the given code.
	'Returns:
	'-True      No user is found.  CurUser is set to NOT_SET.
	'-False     User is found.  Current user is set.
	'See Also: Create, Delete
	Friend Function UserFind(ByRef Code As String, Optional ByVal FastMode As Boolean = False, Optional ByVal RecursiveCall As Boolean = False) As Boolean
		Dim strSql As String = ""
		Dim bolSingleSearch As Boolean
		Dim strConnectionErrorMessage As String
		Dim lngConnectionError As Integer
		Dim i As Integer, strMessage As String
		Dim strTemp As String
		Try
			CurUser.ErrorOccured = False
			_UserFindFastMode = False
			If ec.Start = 0 Then
				Me.SystemError("UserFind", "Run oSystem.Start() before using oUser.Find")
				Return True
			End If
			Me.UserClose()
			If ec.Logging Then Me.LogMessage("UserFind", "UserID [" & Code & "]")
			strTemp = Code.Trim
			If strTemp = "<ALL>" OrElse strTemp = "" Then
				strSql = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & UserServerRegDefine("") & "%' ) ORDER BY KEY_ID"
			Else
				strSql = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID = '" & Scp(UserServerRegDefine(Code)) & "'"
				bolSingleSearch = True
			End If
			ConnectOpenIDataReaderPrimary(_UserDR, strSql)
			_UserFindFastMode = FastMode
			Call Me.UserTransfer()
			If bolSingleSearch Then
				If CurUser.FailedCRC = True Then
					Me.LogMessage("UserFind", "The user " & CurUser.Code & " record is invalid or has been tampered with and should be deleted.")
					Call Me.UserSystemLoggingStateAdd("PWD", 0, CurUser.Code, "", " record is invalid or has been tampered with and should be deleted.")
					CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET
				End If
				Me.UserClose()
			End If
			If CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then Return True
			Return False
		Catch ex As Exception
			CurUser.ErrorOccured = True
			If RecursiveCall Then Return True
			strConnectionErrorMessage = ex.Message
			lngConnectionError = Me.ConnectionGetSQLErrorNumber(ex)
			Me.UserClose()
			If RecursiveCall = False Then
				For i = 1 To 3
					If Me.UserFind(Code, FastMode, True) = True Then
						If CurUser.ErrorOccured = False Then Return True Else Thread.Sleep(i * 100)
					Else
						Return False
					End If
				Next
			End If
			UserFind = True
			_UserFindFastMode = False
			Call Me.ConnectionFailureCheck(lngConnectionError, strConnectionErrorMessage, True, "UserFind")
			strMessage = "Error " & lngConnectionError & " " & strConnectionErrorMessage
			Me.SystemWarning("UserFind " & Code, strMessage)
		End Try
	End Function

	Friend Function UserIntegratedSecIsAllowable(ByRef WindowsUserDomain As String, ByRef WindowsUserCode As String, ByRef VisionUserCode As String) As Boolean
		Dim strMatchThis As String = ""
		Dim drNames As IDataReader
		Dim strNames As String = ""
		Dim strBuffer As String = ""
		Dim strLastKeyName As String = ""
		Dim strLastKeyName2 As String = ""
		VisionUserCode = ""
		Me.LogMessage("UserIntegratedSecIsAllowable", " WindowsUserDomain=" & WindowsUserDomain & " WindowsUserCode=" & WindowsUserCode)
		'CONVERT TO IRS FORMAT
		'Note this code must be identical to that in the Setup
		strMatchThis = LE_USER_REG_INT_SECURITY_SEP_TAG & WindowsUserDomain & "\" & WindowsUserCode & LE_USER_REG_INT_SECURITY_SEP_TAG
		strMatchThis = UCase(strMatchThis)
		'Look for quick match
		If Me.ClientFind("LS_SYS", "IntegratedSecLastMatch", strLastKeyName) Then
		Else
			'Search for last match
			If Me.UserIntegratedSecFind(strLastKeyName, strNames) Then
			Else
				'Check last match
				If InStr(UCase(strNames), strMatchThis) Then
					Me.LogMessage("UserIntegratedSecIsAllowable", "Yes matches last " & strLastKeyName)
					'Populate the current user with this detail
					VisionUserCode = strLastKeyName
					Return True
				End If
			End If
		End If
		drNames = Nothing
		If Me.ServerRegisterFind(Me.UserServerRegIntSecDefine("", -1), False, "", False, drNames, True) Then
			Me.LogMessage("UserIntegratedSecIsAllowable", "No, nothing is allocated at all")
			Return False
		ElseIf Not Me.ServerRegisterEof(drNames) Then
			Do Until Me.ServerRegisterEof(drNames)
				If strLastKeyName2 <> Me.UserServerRegIntSecDefineGetName(curServerReg.KeyID) Then
					strBuffer = ""
					strLastKeyName2 = Me.UserServerRegIntSecDefineGetName(curServerReg.KeyID)
				End If
				If Right(curServerReg.Dtext1, 1) = ":" Then
					curServerReg.Dtext1 = Left(curServerReg.Dtext1, Len(curServerReg.Dtext1) - 1)
				End If
				strBuffer = strBuffer & curServerReg.Dtext1
				'Time to stop
				If InStr(UCase(strBuffer), strMatchThis) Then
					Me.ServerRegisterExitFind(drNames)
					Me.LogMessage("UserIntegratedSecIsAllowable", "Yes match found with vision user " & strLastKeyName2)
					Call Me.ClientSetData("LS_SYS", "IntegratedSecLastMatch", strLastKeyName2)
					'Populate the current user with this detail
					VisionUserCode = strLastKeyName2
					Return True
				End If
				Me.ServerRegisterMoveNext(drNames)
			Loop
		End If
		Me.LogMessage("UserIntegratedSecIsAllowable", "No matchs found")
	End Function

	Friend Function UserIntegratedSecFind(ByRef UserCode As String, ByRef Buffer As String) As Boolean
		On Error GoTo Err_

		Buffer = ""
		For i As Int16 = 1 To 9999
			If Me.ServerRegisterFind(Me.UserServerRegIntSecDefine(UserCode, i), False, "", False, Nothing, False) Then
				Return True
			Else
				If Right(curServerReg.Dtext1, 1) = ":" Then
					curServerReg.Dtext1 = Left(curServerReg.Dtext1, Len(curServerReg.Dtext1) - 1)
				End If
				Buffer = Buffer & curServerReg.Dtext1
				If curServerReg.Dlong < 0 Then Return False
			End If
		Next

		Exit Function
Err_:
		UserIntegratedSecFind = True
		Call Me.SystemWarning("UserIntegratedSecFind " & UserCode, "Error " & Err.Number & " " & Err.Description)
	End Function

	Friend Sub UserClose()
		Try
			_UserFindFastMode = False
			If _UserDR Is Nothing = False AndAlso _UserDR.IsClosed = False Then _UserDR.Close()
		Catch
		End Try
	End Sub

	'Summary: Exit function that should always be called after UserFind
	'Parameters:
	'Returns:
	'Remarks:
	' Clears down the data reader after use.
	'See Also:
	Friend Sub UserExitFind()
		Call Me.UserClose()
		If ec.Logging Then Me.LogMessage("UserExitFind", "")
	End Sub

	'Summary: Moves the dta reader to the next user in the list.
	'Parameters:
	'Returns:
	'Remarks:
	' To be called after UserFind if there are more than one user to be returned.
	'See Also:
	Friend Sub UserMoveNext()
		Call Me.UserTransfer()
	End Sub

	'Summary: Tests to see if the end of the data reader has been reached.
	'Returns: True - EOF reached.
	'          False - More users to search through.
	'Remarks:
	' Used if the data reader was issued returning more than one user.
	'See Also:
	Friend Function UserEOF() As Boolean
		Try
			Return _UserDR.IsClosed
		Catch
			Return True
		End Try
	End Function

	'Summary: Creates the CRC for the important user details. (code, password and profile).
	'Remarks:
	'No validation for the passed parameters is performed.
	'Called by:
	'The user editor before record commit, UserTransfer when user is selected.
	'See Also: UserProfileFentenoMappingCRC
	Private Function UserDetailsCRC(ByVal UserCode As String, ByVal Password As String, ByVal ProfileCode As String) As String
		Return Me.SecretAccessKey(UserCode & "." & Password) & Me.SecretAccessKey(ProfileCode & "/" & Password) & Me.SecretAccessKey(xif(Password = "", UserCode, Password))
	End Function

	'Summary: Creates the CRC for the important user mapping details.
	'Returns: The CRC as a 5 character string.
	'Remarks:
	' No validation for the passed parameters is performed.
	'Called by:
	'The user-to-product mapping editor before commit, UserProfileFentenoMappingTransfer when user is selected.
	'Is similar to the function that it works in tandem with, UserProfileFentenoMappingCRC.
	'See Also: UserProfileFentenoMappingCRC
	Private Function UserDetailsDirectMappingCRC(ByVal UserCode As String, ByVal ProductCode As String, ByVal MapSecurity As Boolean, ByVal MapUserID As String, ByVal MapUserName As String, ByVal MapAddOther As String, ByVal MappAddPassword As String) As String
		Dim MapAllCRC(4) As String
		MapAllCRC(0) = Me.SecretAccessKey(UserCode & ProductCode)
		MapAllCRC(1) = Me.SecretAccessKey(UserCode & ">" & MapUserID)
		MapAllCRC(2) = Me.SecretAccessKey(MapAddOther & ">" & MapUserName)
		MapAllCRC(3) = Me.SecretAccessKey(UserCode & ">" & MappAddPassword)
		MapAllCRC(4) = Me.SecretAccessKey(MappAddPassword & ">" & xif(MapSecurity, "Y", "N"))
		Return String.Concat(MapAllCRC)
	End Function

	'Summary: Creates the CRC for the important user mapping details.
	'Returns: The CRC as a 5 character string.
	'Remarks:
	' No validation for the passed parameters is performed.
	'Called by:
	'The user-to-profile-to-product mapping editor before commit, UserProfileFentenoMappingTransfer when user is selected.
	'Is similar to the function that it works in tandem with, UserDetailsDirectMappingCRC.
	'See Also: UserDetailsDirectMappingCRC
	Private Function UserProfileFentenoMappingCRC(ByVal ProfileCode As String, ByVal ProductCode As String, ByVal MapSecurity As Boolean, ByVal MapUserID As String, ByVal MapUserName As String, ByVal MapAddOther As String, ByVal MappAddPassword As String) As String
		Dim MapAllCRC(4) As String
		MapAllCRC(0) = Me.SecretAccessKey(MapUserID & "." & MappAddPassword & "." & ProductCode)
		MapAllCRC(1) = Me.SecretAccessKey(ProfileCode & "." & MapAddOther & "." & ProductCode)
		MapAllCRC(2) = Me.SecretAccessKey(ProductCode & "/" & MappAddPassword)
		MapAllCRC(3) = Me.SecretAccessKey(MapUserName & "/" & xif(MapSecurity, "Y", "N") & "." & ProductCode)
		MapAllCRC(4) = Me.SecretAccessKey(ProductCode & MapUserID & MappAddPassword)
		Return String.Concat(MapAllCRC)
	End Function

	'Summary: Moves the data from the data reader into the CurUser structure.
	'Parameters:
	'Returns:
	'Remarks:
	'See Also:
	Private Sub UserTransfer()
		Dim _PasswordComplexTagEndIndex As Int16
		Dim _PasswordComplexTagStartIndex As Int16
		Dim strCRCTextString As String = ""
		Try
			If _UserDR.Read Then
				CurUser = Nothing
				CurUser.Initialize()
				CurUser.CurrentSet = LE_CURRENT_RECORD.IS_SET
				CurUser.Code = Me.UserServerRegDefineGetName(RTrim(CStr(_UserDR.Item("KEY_ID"))))
				If IsDBNull(_UserDR.Item("dat_text1")) Then CurUser.Description = "" Else CurUser.Description = RTrim(CStr(_UserDR.Item("dat_text1")))
				If IsDBNull(_UserDR.Item("dat_text2")) Then CurUser.Password = "" Else CurUser.Password = Me.SecretDecode(RTrim(CStr(_UserDR.Item("dat_text2"))))
				If IsDBNull(_UserDR.Item("dat_text3")) Then
					CurUser.ProfileCode = LE_USER_PROFILE_CODE_GUEST
				Else
					CurUser.ProfileCode = Trim(CStr(_UserDR.Item("dat_text3")))
					If CurUser.ProfileCode = "" Then CurUser.ProfileCode = LE_USER_PROFILE_CODE_GUEST
				End If
				CurUser.PasswordIsMandatory = False
				CurUser.PasswordExpiresAfterDays = 0
				CurUser.PasswordComplex = False
				CurUser.PasswordForceChange = False
				CurUser.PasswordMinLength = 0
				CurUser.FailedCRC = False
				If Not IsDBNull(_UserDR.Item("dat_text4")) Then
					strCRCTextString = RTrim(CStr(_UserDR.Item("dat_text4")))
					If strCRCTextString <> "" Then
						CurUser.PasswordIsMandatory = Not InStr(strCRCTextString, LE_USER_PASSWORD_MANDATORY_TAG) = 0
						_PasswordComplexTagStartIndex = InStr(strCRCTextString, LE_USER_PASSWORD_EXPIRY_DAYS_TAG)
						If _PasswordComplexTagStartIndex Then
							_PasswordComplexTagStartIndex += Len(LE_USER_PASSWORD_EXPIRY_DAYS_TAG)
							_PasswordComplexTagEndIndex = InStr(_PasswordComplexTagStartIndex, strCRCTextString, "}")
							If _PasswordComplexTagEndIndex Then CurUser.PasswordExpiresAfterDays = CInt(ValCurrency(Mid(strCRCTextString, _PasswordComplexTagStartIndex, _PasswordComplexTagEndIndex - _PasswordComplexTagStartIndex)))
						End If
						CurUser.PasswordComplex = Not InStr(strCRCTextString, LE_USER_PASSWORD_COMPLEX_TAG) = 0
						CurUser.PasswordForceChange = Not InStr(strCRCTextString, LE_USER_PASSWORD_FORCE_CHANGE_TAG) = 0
						_PasswordComplexTagStartIndex = InStr(strCRCTextString, LE_USER_PASSWORD_MIN_LENGTH_TAG)
						If _PasswordComplexTagStartIndex Then CurUser.PasswordMinLength = CInt(ValDouble(Mid(strCRCTextString, _PasswordComplexTagStartIndex + Len(LE_USER_PASSWORD_MIN_LENGTH_TAG), 2)))
						'Special CRC Tags
						_PasswordComplexTagStartIndex = InStr(strCRCTextString, LE_USER_CRC_TAG)
						CurUser.FailedCRC = False
						If _PasswordComplexTagStartIndex Then
							_PasswordComplexTagEndIndex = InStr(_PasswordComplexTagStartIndex, strCRCTextString, "}")
							If _PasswordComplexTagEndIndex Then
								CurUser.FailedCRC = Not Mid(strCRCTextString, _PasswordComplexTagStartIndex, _PasswordComplexTagEndIndex - _PasswordComplexTagStartIndex) = LE_USER_CRC_TAG & Me.UserDetailsCRC(CurUser.Code, CurUser.Password, CurUser.ProfileCode)
							Else
								CurUser.FailedCRC = True
							End If
						End If
					End If
				End If
				CurUser.PasswordExpiryDate = Date.FromOADate(0)
				If CurUser.PasswordExpiresAfterDays Then If IsDBNull(_UserDR.Item("dat_long")) = False Then CurUser.PasswordExpiryDate = DateConvFromSunFormat(CStr(_UserDR.Item("dat_long")))
				Me.UserProfileDefaultFlags()
				If _UserFindFastMode Then Return
				Me.UserProfileFind(CurUser.ProfileCode, True)
			Else
				Me.UserClose()
				CurUser = Nothing
				CurUser.Initialize()
				CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET
				CurUser.ProfileDescription = "??"
			End If
		Catch ex As Exception
			Me.SystemWarning("UserTransfer", "Error " & ex.Message)
		End Try
	End Sub

End Class

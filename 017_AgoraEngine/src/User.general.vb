Option Strict Off
Option Explicit On 

''' <summary>
''' Exposes user accounts, logon sessions, profiles, integrated-security and remote-security records
''' by delegating to the engine passed to Initialize. Nearly every member reads or writes the
''' engine's CurUser record, so a Find, or a method that calls UserFind, must position that record
''' first. Many engine calls here return True when a lookup or commit fails. Delete-style functions
''' in this class follow that convention: True on failure, False after deleting.
''' </summary>
Public Class csUser
    Inherits Object

    ''' <summary>
    ''' Set only by Initialize; any member that touches it before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private EngineBase As csEngineBase


    ''' <summary>
    ''' Must be called before any other member. The reference is only stored, so this object and its
    ''' creator share one engine and one current-user record.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub

    ' Type of definition
    Public Function Create(ByVal Code As String, ByVal Description As String, ByVal Password As String, ByVal UserProfile As String, ByVal PasswordMandatory As Boolean, ByVal PasswordExpiresDays As Long, ByVal IntegratedSecurityBuffer As String, ByVal PasswordMinLength As Integer, ByVal PasswordComplex As Boolean, ByVal PasswordForceChange As Boolean) As Boolean
        ' Create and Update differ only in the first flag passed to UserCommit (False here, True
        ' in Update). Both forward the other settings unchanged and return the engine's result as
        ' is.
        Return EngineBase.UserCommit(False, Code, Description, Password, UserProfile, PasswordMandatory, PasswordExpiresDays, IntegratedSecurityBuffer, PasswordMinLength, PasswordComplex, PasswordForceChange)
    End Function
    Public Function Update(ByVal Code As String, ByVal Description As String, ByVal Password As String, ByVal UserProfile As String, ByVal PasswordMandatory As Boolean, ByVal PasswordExpiresDays As Long, ByVal IntegratedSecurityBuffer As String, ByVal PasswordMinLength As Integer, ByVal PasswordComplex As Boolean, ByVal PasswordForceChange As Boolean) As Boolean
        Return EngineBase.UserCommit(True, Code, Description, Password, UserProfile, PasswordMandatory, PasswordExpiresDays, IntegratedSecurityBuffer, PasswordMinLength, PasswordComplex, PasswordForceChange)
    End Function
    Public Function [Delete](ByVal Code As String) As Boolean
        Return EngineBase.UserDelete(Code)
    End Function

    ' Direct Mapping
    Public Function CommitDirectMapping(ByVal UserCode As String, ByVal ProductCode As String, ByVal Active As Boolean, ByVal MapSecurity As Boolean, ByVal MapUserID As String, ByVal MapUserName As String, ByVal MapAddtionalOther As String, ByVal MapAddtionalPassword As String) As Boolean
        ' Writes one mapping keyed by UserCode and ProductCode; FindDirectMapping reads the same
        ' pair back.
        Return EngineBase.UserCommitDirectMapping(UserCode, ProductCode, Active, MapSecurity, MapUserID, MapUserName, MapAddtionalOther, MapAddtionalPassword)
    End Function
    Public Function FindDirectMapping(ByVal UserCode As String, ByVal ProductCode As String, ByRef Active As Boolean, ByRef MapSecurity As Boolean, ByRef MapUserID As String, ByRef MapUserName As String, ByRef MapAddtionalOther As String, ByRef MapAddtionalPassword As String, ByRef InvalidCRC As Boolean) As Boolean
        ' Fills every ByRef argument from the engine's lookup. InvalidCRC carries the engine's CRC
        ' mismatch flag for the stored mapping, separately from the returned result.
        Return EngineBase.UserFindDirectMapping(UserCode, ProductCode, Active, MapSecurity, MapUserID, MapUserName, MapAddtionalOther, MapAddtionalPassword, InvalidCRC)
    End Function

    ' Retrieval methods
    Public Function Find(ByVal Code As String, Optional ByVal FastMode As Boolean = False) As Boolean
        ' Passes False as the engine's third argument. The found user is loaded into CurUser,
        ' which Code, Description and the other properties then read, and Eof and MoveNext walk on
        ' from it.
        Return EngineBase.UserFind(Code, FastMode, False)
    End Function
    Public ReadOnly Property Eof() As Boolean
        Get
            ' Reports the end of the user scan begun by Find and advanced by MoveNext.
            Return EngineBase.UserEOF
        End Get
    End Property

    ' Current         Current record code.
    Public ReadOnly Property Code() As String
        Get
            ' With no current user, this reports a system error and returns the placeholder "???"
            ' rather than the code.
            If EngineBase.CurUser.CurrentSet = csEngineBaseGlobals.LE_CURRENT_RECORD.IS_NOT_SET Then
                EngineBase.SystemError("oUser.Code", "No current user set." & Chr(10) & "The user must be set if the user code is referenced.") : Code = "???" : Exit Property
            End If
            Return EngineBase.CurUser.Code
        End Get
    End Property
    ' This PROP is like the previous one, but IF NOT SET no ERROR is generated
    Public ReadOnly Property CodeSafe() As String
        Get
            ' Unlike Code, this makes no check and raises no error. Whatever CurUser.Code holds is
            ' returned trimmed, so callers can test for an empty result.
            Return Trim(EngineBase.CurUser.Code)
        End Get
    End Property

    Public ReadOnly Property FailedCRC() As Boolean
        Get
            ' True when the engine has marked the loaded user record as failing its CRC check.
            Return EngineBase.CurUser.FailedCRC
        End Get
    End Property
    ' Description     Current record description.
    Public ReadOnly Property Description() As String
        Get
            ' Uses the same guard and the same "???" placeholder as Code.
            If EngineBase.CurUser.CurrentSet = csEngineBaseGlobals.LE_CURRENT_RECORD.IS_NOT_SET Then
                EngineBase.SystemError("oUser.Description", "No current user set." & Chr(10) & "The user must be set if the user code is referenced.") : Description = "???" : Exit Property
            End If
            Return EngineBase.CurUser.Description
        End Get
    End Property
    ''' <summary>
    ''' Reading returns the stored value directly. Assigning goes through UserPasswordUpdate with
    ''' the fixed flags True and False rather than writing to CurUser.
    ''' </summary>
    Friend Property Password() As String
        Get
            Return EngineBase.CurUser.Password
        End Get
        Set(ByVal Value As String)
            EngineBase.UserPasswordUpdate(Value, True, False)
        End Set
    End Property
    Public ReadOnly Property Hash() As String
        Get
            ' Joins the user code and the engine's session id with a dot and passes that, with the
            ' stored password, to the engine's TripleDES routine. The input therefore differs for
            ' each session id.
            Return EngineBase.CodeEncryptTripleDES(EngineBase.CurUser.Code & "." & EngineBase.ec.SessionId, EngineBase.CurUser.Password)
        End Get
    End Property
    Friend ReadOnly Property PasswordIsMandatory() As Boolean
        Get
            Return EngineBase.CurUser.PasswordIsMandatory
        End Get
    End Property
    Friend ReadOnly Property PasswordExpiresAfterDays() As Integer
        Get
            Return EngineBase.CurUser.PasswordExpiresAfterDays
        End Get
    End Property
    Friend ReadOnly Property PasswordMinLength() As Integer
        Get
            Return EngineBase.CurUser.PasswordMinLength
        End Get
    End Property
    Friend ReadOnly Property PasswordForceChange() As Boolean
        Get
            Return EngineBase.CurUser.PasswordForceChange
        End Get
    End Property
    ''' <summary>
    ''' A forced change wins outright. Otherwise expiry needs all three conditions: a positive day
    ''' count, an expiry date before Now, and an expiry year above 900. The year test rejects Date's
    ''' default value, which is year 1. Example: 30 days with an expiry date yesterday returns True,
    ''' while 0 days returns False whatever the date.
    ''' </summary>
    Friend ReadOnly Property PasswordHasExpired() As Boolean
        Get
            ' If force change is ON, the user is logged into a screen when he logs in
            ' and is kept there until a password change is done.
            If EngineBase.CurUser.PasswordForceChange Then Return True

            ' If password has expired and is configured to expire, chage screen again
            If EngineBase.CurUser.PasswordExpiresAfterDays > 0 And EngineBase.CurUser.PasswordExpiryDate < Now And EngineBase.CurUser.PasswordExpiryDate.Year > 900 Then
                Return True
            End If

            ' In any other case, user is free to go
            Return False
        End Get
    End Property
    Friend ReadOnly Property PasswordComplex() As Boolean
        Get
            Return EngineBase.CurUser.PasswordComplex
        End Get
    End Property


    ' Application
    Public Function Killed(ByVal Application As csEngineConstants.LS_APPLICATION) As Boolean
        ' Passes the application and False to the engine and returns its answer unchanged.
        Return EngineBase.UserKilled(Application, False)
    End Function
    Public Function KilledSessionListGet( _
                ByVal Application As csEngineConstants.LS_APPLICATION, _
                ByRef LogonSessionID() As Decimal, _
                ByRef Count As Integer) As Boolean
        ' The list is filled by the engine's active-session list for the application, which sets
        ' both LogonSessionID and Count.
        Return EngineBase.UserActiveSessionListGet(Application, LogonSessionID, Count)
    End Function

    Public ReadOnly Property SuperUser() As String
        Get
            ' Fixed code "system". IsSuperUser compares against it, and LogonSilient passes the
            ' same literal when AllowSuperUser is set.
            Return "system"
        End Get
    End Property
    Public ReadOnly Property IsSuperUser() As Boolean
        Get
            ' Exact string comparison of the current record's code with SuperUser. A code with
            ' trailing spaces does not match, unlike CodeSafe, which trims.
            Return EngineBase.CurUser.Code = SuperUser
        End Get
    End Property
    Public ReadOnly Property GuestUser() As String
        Get
            ' Fixed user code for the guest account. It is separate from ProfileUserGUEST, which
            ' returns the profile name "Guest".
            Return "guest"
        End Get
    End Property
    Public Property ProfileCode() As String
        Get
            Return EngineBase.CurUser.ProfileCode
        End Get
        Set(ByVal Value As String)
            ' Trims before storing, so " Admin " and "Admin" become the same profile code.
            EngineBase.CurUser.ProfileCode = Trim(Value)
        End Set
    End Property
    Public Property ProfileDescription() As String
        Get
            Return EngineBase.CurUser.ProfileDescription
        End Get
        Set(ByVal Value As String)
            ' Cuts the value to its first 40 characters, then trims. A 45-character value keeps
            ' characters 1 to 40, minus any trailing spaces.
            EngineBase.CurUser.ProfileDescription = Trim(Left(Value, 40))
        End Set
    End Property
    ''' <summary>
    ''' Default indexer, so callers can write oUser(functionId) to read or set one enable flag in
    ''' the profile held in CurUser.
    ''' </summary>
    Default Public Property ProfileGrantsAccessTo(ByVal Function_ID As csEngineConstants.LS_USER_PROFILE) As Boolean
        Get
            Return EngineBase.CurUser.ProfileEnables(Function_ID)
        End Get
        Set(ByVal Value As Boolean)
            EngineBase.CurUser.ProfileEnables(Function_ID) = Value
        End Set
    End Property
    Public ReadOnly Property ProfileUserGUEST() As String
        Get
            Return "Guest"
        End Get
    End Property
    Public ReadOnly Property ProfileUserADMIN() As String
        Get
            Return "Admin"
        End Get
    End Property
    Public ReadOnly Property ProfileUserSUPER() As String
        Get
            Return "Super"
        End Get
    End Property

    ' User's RemoteSecurity (AGORA)
    Public Property RemoteSecurityEnabled() As Boolean
        Get
            ' ServerRegisterFind returns True when the global key is missing, and that case counts
            ' as disabled. Otherwise any nonzero Dlong counts as enabled.
            If EngineBase.ServerRegisterFind("AG-RGLOB-1", False, "", False, Nothing, False) Then Return False
            Return Not (EngineBase.curServerReg.Dlong = False)
        End Get
        Set(ByVal NewValue As Boolean)
            ' CInt(True) is -1 and CInt(False) is 0. Enabling therefore stores -1, which the
            ' getter's nonzero test reads back as True. The two 40-character strings fill the
            ' remaining text slots with Y and N.
            EngineBase.ServerRegisterCommit("AG-RGLOB-1", CInt(NewValue), "", "", StrDup(40, "Y"), StrDup(40, "N"), False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
        End Set
    End Property
    Public Property RemoteSecurityUserName() As String
        Get
            ' The three RemoteSecurity user properties edit CurUser only; RemoteSecurityCommit is
            ' what writes them to the register.
            Return EngineBase.CurUser.RemoteSecurity.Name
        End Get
        Set(ByVal Value As String)
            EngineBase.CurUser.RemoteSecurity.Name = Value
        End Set
    End Property
    Public Property RemoteSecurityUserGroup() As String
        Get
            Return EngineBase.CurUser.RemoteSecurity.UserGroup
        End Get
        Set(ByVal Value As String)
            EngineBase.CurUser.RemoteSecurity.UserGroup = Value
        End Set
    End Property
    Public Property RemoteSecurityPassword() As String
        Get
            Return EngineBase.CurUser.RemoteSecurity.Password
        End Get
        Set(ByVal Value As String)
            EngineBase.CurUser.RemoteSecurity.Password = Value
        End Set
    End Property
    Public ReadOnly Property RemoteSecurityGroupCode() As String
        Get
            ' The group properties are read-only views of whatever the engine last placed in
            ' CurUser.RemoteSecurityGroup.
            Return EngineBase.CurUser.RemoteSecurityGroup.Code
        End Get
    End Property
    Public ReadOnly Property RemoteSecurityGroupDescription() As String
        Get
            Return EngineBase.CurUser.RemoteSecurityGroup.Description
        End Get
    End Property
    Public ReadOnly Property RemoteSecurityGroupAdministrator() As Boolean
        Get
            Return EngineBase.CurUser.RemoteSecurityGroup.AdministratorRights
        End Get
    End Property

    ' Find methods
    Public Sub ExitFind()
        ' Ends the user scan opened by Find.
        EngineBase.UserExitFind()
    End Sub
    Public Sub MoveNext()
        EngineBase.UserMoveNext()
    End Sub

    ' IntegratedSecurity
    Public Sub IntegratedSecurityBufferAddItem(ByRef Buffer As String, ByRef UserDetails As String)
        ' A blank or all-space buffer is replaced and starts with the separator, and every item is
        ' followed by "<((". Example: adding "A" to "" gives "<((A<((", and then adding "B" gives
        ' "<((A<((B<((".
        If Trim(Buffer) = "" Then
            Buffer = "<((" & UserDetails & "<(("
        Else
            Buffer = Buffer & UserDetails & "<(("
        End If
    End Sub
    Public Function IntegratedSecurityBufferGet(ByRef Buffer As String) As Boolean
        ' With no current user, this reports an error, empties Buffer and returns True, the
        ' failure value. Otherwise the buffer is read for the current user's code.
        If EngineBase.CurUser.CurrentSet = csEngineBaseGlobals.LE_CURRENT_RECORD.IS_NOT_SET Then
            EngineBase.SystemError("oUser.IntegratedSecurityBufferGet", "No current user set." & Chr(10) & "The user must be set if the user code is referenced.") : Buffer = "" : Return True
        End If
        Return EngineBase.UserIntegratedSecFind(EngineBase.CurUser.Code, Buffer)
    End Function
    Public Function IntegratedSecurityUserListGet(ByRef UserList() As String, ByRef Count As Integer) As Boolean
        If EngineBase.CurUser.CurrentSet = csEngineBaseGlobals.LE_CURRENT_RECORD.IS_NOT_SET Then
            ' With no current user, Count is set to 0 and the function exits returning False, the
            ' default Boolean value, after reporting the error.
            Count = 0 : EngineBase.SystemError("oUser.IntegratedSecurityUserListGet", "No current user set." & Chr(10) & "The user must be set if the user code is referenced.") : Exit Function
        End If
        Return EngineBase.UserIntegratedSecurityUserListGet(EngineBase.CurUser.Code, UserList, Count)
    End Function
    Public Function IntegratedSecurityUserFind(ByRef UserDomain As String, ByRef UserName As String, ByRef VisionUserCode As String) As Boolean
        ' Cleared first, so the caller's previous value does not survive if the engine leaves it
        ' unset.
        VisionUserCode = ""
        ' Returns the negation of the engine's allowable check, so True and False here mean the
        ' opposite of what UserIntegratedSecIsAllowable returns.
        If EngineBase.UserIntegratedSecIsAllowable(UserDomain, UserName, VisionUserCode) Then Return False Else Return True
    End Function

    Public Function LogonSilient(ByVal UserCode As String, ByVal Password As String, _
                    ByVal AttemptsCount As Short, ByVal DontActuallyLogon As Boolean, _
                    ByVal AllowSuperUser As Boolean, _
                    ByVal DisplayMessages As Boolean, _
                    ByRef ErrorMessage As String, _
                    Optional ByVal CentralServerMode As Boolean = True, _
                    Optional ByVal UseComputerName As String = "") As csEngineConstants.LS_USER_LOGON
        With EngineBase
            ' The engine does every check. AllowSuperUser only chooses whether "system" or an
            ' empty string goes in as the third argument, and the engine's result becomes this
            ' function's return value.
            LogonSilient = .SerialLogonCheck(UserCode, Password, .xif(AllowSuperUser, "system", ""), AttemptsCount, DontActuallyLogon, ErrorMessage, CentralServerMode, UseComputerName)
            ' OK and Cancelled need no message. Any other outcome shows ErrorMessage with a beep
            ' and a translated title, but only when DisplayMessages is set and the engine is not
            ' running silently.
            Select Case LogonSilient
                Case csEngineConstants.LS_USER_LOGON.IS_OK, csEngineConstants.LS_USER_LOGON.IS_CANCELLED
                Case Else
                    If DisplayMessages Then
                        If Not .ec.SilentRunning Then
                            Beep()
                            MsgBox(ErrorMessage, vbInformation, .TranslateMes("@USER_LOGON", Nothing, Nothing, Nothing, Nothing, Nothing))
                        End If
                    End If
            End Select
        End With
    End Function
    Public Function Logon(ByVal ComputerName As String, ByVal Application As csEngineConstants.LS_APPLICATION, ByRef DataBaseKey As String) As Decimal
        If Application = csEngineConstants.LS_APPLICATION.IS_NONE Then
            ' IS_NONE means the engine's own ec.Application is used. The returned Decimal comes
            ' straight from UserLogon.
            Return EngineBase.UserLogon(EngineBase.ec.Application, ComputerName, DataBaseKey)
        Else
            Return EngineBase.UserLogon(Application, ComputerName, DataBaseKey)
        End If
    End Function
    Public Function Logoff(ByVal SessionID As Decimal, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal ComputerName As String, Optional ByVal Application As csEngineConstants.LS_APPLICATION = csEngineConstants.LS_APPLICATION.IS_NONE) As Boolean
        If Application = csEngineConstants.LS_APPLICATION.IS_NONE Then
            ' Same IS_NONE fallback as Logon; here Application is optional, so callers can omit
            ' it.
            Return EngineBase.UserLogoff(EngineBase.ec.Application, SessionID, UserCode, UserProfileCode, ComputerName)
        Else
            Return EngineBase.UserLogoff(Application, SessionID, UserCode, UserProfileCode, ComputerName)
        End If
    End Function

    Public Sub LogClearFor(ByRef UserCode As String, ByRef Application As csEngineConstants.LS_APPLICATION)
        ' Forwards to the engine's routine that clears logon entries for one user and application.
        EngineBase.UserLogoffClearFor(UserCode, Application)
    End Sub
    Public Sub LogClearAll(ByRef UserCodeSpecfic As String)
        ' Forwards to the engine's clear-all routine with the given user code.
        EngineBase.UserLogonClearAll(UserCodeSpecfic)
    End Sub
    Public Function LogonStatusFor(ByRef Application As csEngineConstants.LS_APPLICATION, ByRef Sessions As Integer, ByRef ComputerName As String, ByRef DateTime As Date) As Boolean
        Dim LDR As IDataReader
        ' The error is reported but execution continues, so the search below runs with whatever
        ' code CurUser holds.
        If EngineBase.CurUser.CurrentSet = csEngineBaseGlobals.LE_CURRENT_RECORD.IS_NOT_SET Then
            EngineBase.SystemError("oUser.LogonStatusFor", "No current user set")
        End If
        ' The out values are reset first, so a failed search returns zero sessions, an empty name
        ' and the OLE base date.
        Sessions = 0 : ComputerName = "" : DateTime = System.DateTime.FromOADate(0) : LDR = Nothing
        ' Searches for register keys LIKE the application's logon key, with a second criterion
        ' equal to the current user's code. True from the search means no match, and the function
        ' then returns False.
        If EngineBase.ServerRegisterFindExtended(EngineBase.UserServerRegLogonKey(Application, 0), csEngineBase.LS_SERVER_REG_SEARCH.IS_LIKE, 0, csEngineBase.LS_SERVER_REG_SEARCH.IS_NONE, "", csEngineBase.LS_SERVER_REG_SEARCH.IS_EQUAL_TO, EngineBase.CurUser.Code, csEngineBase.LS_SERVER_REG_SEARCH.IS_NONE, "", False, LDR, True) Then
            Exit Function
        End If
        LogonStatusFor = True
        ' The computer name and time come from the first matching row only, while Sessions counts
        ' every row.
        ComputerName = Trim(EngineBase.curServerReg.Dtext1)
        ' On Error Resume Next stays in force for the rest of the function. An unparsable Dtext3
        ' leaves DateTime at its reset value, and errors inside the loop are skipped as well.
        On Error Resume Next : DateTime = EngineBase.ConvDateAllLanguages(EngineBase.curServerReg.Dtext3)
        ' Each pass counts one row and advances once, until the reader reports its end.
        Do Until EngineBase.ServerRegisterEof(LDR)
            Sessions = Sessions + 1 : EngineBase.ServerRegisterMoveNext(LDR)
        Loop
    End Function

    Public Function ProfileProductAttributesGet( _
                    ByRef ConIndex As Short, _
                    ByRef UserCode As String, ByRef UserName As String, _
                    ByRef SecurityEnabled As Boolean, ByRef AdditionalOther As String, ByRef AdditionalPassword As String, _
                    ByRef TablesDeniedAccessUserCode As String, ByRef TablesDeniedAccessInternalCode As String, ByRef UserOptions As String, _
                    ByRef TransLimit() As Integer, ByRef ProductView As String) As Boolean
        ' The function returns this flag, which the engine sets when a mapping is found. The
        ' Boolean returned by UserProfileMappingGet only decides the fallback below.
        Dim MappingFound As Boolean = False
        ' Each guard warns and exits with False: a blank profile code, or a ConIndex outside 1 to
        ' curcon.Count, since curcon is indexed from 1 here.
        If True = (Trim(EngineBase.CurUser.ProfileCode) = "") Then
            EngineBase.SystemWarning("oUser.ProfileProductAttributesGet", "must set profile first or profile is blank") : Exit Function
        ElseIf True = ((ConIndex <= 0) Or (ConIndex > EngineBase.curcon.Count)) Then
            EngineBase.SystemWarning("oUser.ProfileProductAttributesGet", "Invalid Product Index " & ConIndex) : Exit Function
        Else
            With EngineBase.curcon.Item(ConIndex)
                ' With a sub-connection, the key "ProductCode:SubCode" is tried first. The plain
                ' product code is tried only if that call returns True. Example: product "P1" with
                ' sub-connection "S2" tries "P1:S2" and then "P1".
                If .SubConnection.Id > 0 Then
                    If EngineBase.UserProfileMappingGet(.ProductCode & ":" & .SubConnection.Code, EngineBase.CurUser.ProfileCode, _
                        UserCode, UserName, SecurityEnabled, AdditionalOther, AdditionalPassword, _
                        TablesDeniedAccessUserCode, TablesDeniedAccessInternalCode, UserOptions, _
                        TransLimit, MappingFound) Then EngineBase.UserProfileMappingGet(.ProductCode, EngineBase.CurUser.ProfileCode, _
                        UserCode, UserName, SecurityEnabled, AdditionalOther, AdditionalPassword, _
                        TablesDeniedAccessUserCode, TablesDeniedAccessInternalCode, UserOptions, _
                        TransLimit, MappingFound)
                Else
                    ' Without a sub-connection, only the plain product code is looked up.
                    EngineBase.UserProfileMappingGet(.ProductCode, EngineBase.CurUser.ProfileCode, _
                        UserCode, UserName, SecurityEnabled, AdditionalOther, AdditionalPassword, _
                        TablesDeniedAccessUserCode, TablesDeniedAccessInternalCode, UserOptions, _
                        TransLimit, MappingFound)
                End If
            End With
        End If
        Return MappingFound
    End Function
    Public Sub ProfileProductAttributesSet( _
                    ByRef ConIndex As Short, _
                    ByRef UserCode As String, ByRef UserName As String, _
                    ByRef SecurityEnabled As Boolean, ByRef AdditionalOther As String, ByRef AdditionalPassword As String, _
                    ByRef TablesDeniedAccessUserCode As String, ByRef TablesDeniedAccessInternalCode As String, ByRef UserOptions As String, _
                    ByRef TransLimit() As Integer, ByRef ProductView As String)
        ' Uses the same guards as the getter, but since nothing is returned, a blank profile or a
        ' bad index shows only as a warning.
        If True = (Trim(EngineBase.CurUser.ProfileCode) = "") Then
            EngineBase.SystemWarning("oUser.ProfileProductAttributesGet", "must set profile first or profile is blank")
        ElseIf True = ((ConIndex <= 0) Or (ConIndex > EngineBase.curcon.Count)) Then
            EngineBase.SystemWarning("oUser.ProfileProductAttributesGet", "Invalid Product Index " & ConIndex)
        Else
            With EngineBase.curcon.Item(ConIndex)
                ' Writes to the key the getter tries first. There is no fallback on write, so a
                ' sub-connection always gets its own "ProductCode:SubCode" entry.
                If .SubConnection.Id > 0 Then
                    EngineBase.UserProfileMappingSet(.ProductCode & ":" & .SubConnection.Code, EngineBase.CurUser.ProfileCode, _
                        UserCode, UserName, SecurityEnabled, AdditionalOther, AdditionalPassword, _
                        TablesDeniedAccessUserCode, TablesDeniedAccessInternalCode, UserOptions, _
                        TransLimit)
                Else
                    EngineBase.UserProfileMappingSet(.ProductCode, EngineBase.CurUser.ProfileCode, _
                        UserCode, UserName, SecurityEnabled, AdditionalOther, AdditionalPassword, _
                        TablesDeniedAccessUserCode, TablesDeniedAccessInternalCode, UserOptions, _
                        TransLimit)
                End If
            End With
        End If
    End Sub
    Public Sub ProfileCommit()
        EngineBase.UserProfileCommit() : Exit Sub
    End Sub
    Public Sub ProfileUpdate(ByRef UserCode As String, ByRef NewUserProfileCode As String)
        ' Holds the caller's current user, because UserFind below loads another user into CurUser.
        Dim SaveUser As csEngineBaseGlobals.RENVEREX_CURRENT_USER_STRUCT
        Try
            SaveUser = EngineBase.CurUser
            ' A blank argument stops with a warning, and so does UserFind returning True, meaning
            ' the user was not found or is corrupt.
            If Trim(UserCode) = "" Or Trim(NewUserProfileCode) = "" Then
                EngineBase.SystemWarning("oUser.ProfileUpdate", "Invalid user code or Profile") : Exit Sub
            ElseIf EngineBase.UserFind(UserCode, False, False) Then
                EngineBase.SystemWarning("oUser.ProfileUpdate", "User Code not found or is corrupt User=" & UserCode & " Profile=" & NewUserProfileCode) : Exit Sub
            End If
            ' Re-commits the loaded user with every other field unchanged, passing the
            ' "<DONT_UPDATE>" marker in the integrated-security slot. A "PRF" log entry then
            ' records the new profile.
            EngineBase.CurUser.ProfileCode = Trim(NewUserProfileCode)
            EngineBase.UserCommit(True, EngineBase.CurUser.Code, EngineBase.CurUser.Description, _
                    EngineBase.CurUser.Password, EngineBase.CurUser.ProfileCode, EngineBase.CurUser.PasswordIsMandatory, _
                    EngineBase.CurUser.PasswordExpiresAfterDays, "<DONT_UPDATE>", EngineBase.CurUser.PasswordMinLength, EngineBase.CurUser.PasswordComplex, EngineBase.CurUser.PasswordForceChange)
            EngineBase.UserSystemLoggingStateAdd("PRF", 0, UserCode, NewUserProfileCode, "")
        Catch ex As Exception
            EngineBase.SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' Runs on every path, including the early Exit Sub and exceptions, so the caller's
            ' current user is back in place afterwards.
            EngineBase.CurUser = SaveUser
        End Try
    End Sub
    Public Function PasswordChange( _
                    ByVal UserCode As String, ByVal OldPassword As String, _
                    ByVal NewPassword1 As String, ByVal NewPassword2 As String, _
                    ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
        ' Saved and restored in Finally, as in ProfileUpdate, so checking and committing another
        ' user leaves the caller's current user in place.
        Dim SaveUser As csEngineBaseGlobals.RENVEREX_CURRENT_USER_STRUCT
        Try
            ErrorMessage = ""
            SaveUser = EngineBase.CurUser
            If Trim(UserCode) = "" Then
                ErrorMessage = EngineBase.TranslateMes("@LOGON_USR_1ST", Nothing, Nothing, Nothing, Nothing, Nothing)
                PasswordChange = False : Exit Function
            End If
            If EngineBase.UserFind(UserCode, False, False) Then
                ErrorMessage = EngineBase.TranslateMes("@LOGON_NO_USR", Nothing, Nothing, Nothing, Nothing, Nothing)
                PasswordChange = False : Exit Function
            End If
            ' The stored password is compared with the untrimmed old password. The message wording
            ' depends on LastAttempt.
            If EngineBase.CurUser.Password <> OldPassword Then
                If LastAttempt Then
                    ErrorMessage = EngineBase.TranslateMes("@PASSWORD_ATT", Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    ErrorMessage = EngineBase.TranslateMes("@PASSWORD_OLDNG", Nothing, Nothing, Nothing, Nothing, Nothing)
                End If
                PasswordChange = False : Exit Function
            End If
            ' The trimmed values are used from here on, for the match, the length rule and the
            ' stored password.
            OldPassword = Trim(OldPassword)
            NewPassword1 = Trim(NewPassword1)
            NewPassword2 = Trim(NewPassword2)
            ' Mismatched entries fail before any other rule is checked.
            If NewPassword1 <> NewPassword2 Then
                ErrorMessage = EngineBase.TranslateMes("@PASSWORD_1_2", Nothing, Nothing, Nothing, Nothing, Nothing)
                PasswordChange = False : Exit Function
            End If
            ' Length is checked only for a non-empty password: a positive PasswordMinLength is the
            ' minimum, and otherwise the minimum is 4. Example: with minimum 0, "abc" fails with 4
            ' in the message and "abcd" passes; with minimum 8, "abcdefg" fails.
            If NewPassword1 <> "" Then
                If EngineBase.CurUser.PasswordMinLength > 0 Then
                    If Len(NewPassword1) < EngineBase.CurUser.PasswordMinLength Then
                        ErrorMessage = EngineBase.TranslateMes("@PASSWORD_SHORT", EngineBase.CurUser.PasswordMinLength.ToString, Nothing, Nothing, Nothing, Nothing)
                        PasswordChange = False : Exit Function
                    End If
                ElseIf Len(NewPassword1) < 4 Then
                    ErrorMessage = EngineBase.TranslateMes("@PASSWORD_SHORT", CShort(4).ToString, Nothing, Nothing, Nothing, Nothing)
                    PasswordChange = False : Exit Function
                End If
            End If
            ' An empty new password skips the length rule but is rejected here when a password is
            ' mandatory. If it is not mandatory, the empty value is stored.
            If NewPassword1 = "" And EngineBase.CurUser.PasswordIsMandatory Then
                ErrorMessage = EngineBase.TranslateMes("@PASSWORD_MAN", Nothing, Nothing, Nothing, Nothing, Nothing)
                PasswordChange = False : Exit Function
            End If
            ' With complex passwords on, the new password must differ from the trimmed old one and
            ' must pass the engine's complexity test.
            If EngineBase.CurUser.PasswordComplex Then
                If OldPassword = NewPassword1 Then
                    ErrorMessage = EngineBase.TranslateMes("@PASSWORD_PREER", Nothing, Nothing, Nothing, Nothing, Nothing)
                    PasswordChange = False : Exit Function
                End If
                If Not EngineBase.UserPasswordComplexIsValid(NewPassword1) Then
                    ErrorMessage = EngineBase.TranslateMes("@PASSWORD_CPXER", Nothing, Nothing, Nothing, Nothing, Nothing)
                    PasswordChange = False : Exit Function
                End If
            End If
            ' Written into CurUser, because the commit below takes every field from CurUser.
            EngineBase.CurUser.Password = NewPassword1
            EngineBase.SerialChangesMadeTo("SETUP", "")
            With EngineBase
                ' Cleared before the commit so the stored record no longer forces a change;
                ' PasswordHasExpired tests this flag first.
                .CurUser.PasswordForceChange = False
                ' UserCommit returns True on failure, and the function then returns False with
                ' ErrorMessage still empty. On success, an "EDT" log entry is written.
                If .UserCommit(True, .CurUser.Code, .CurUser.Description, _
                                .CurUser.Password, .CurUser.ProfileCode, .CurUser.PasswordIsMandatory, _
                                .CurUser.PasswordExpiresAfterDays, "<DONT_UPDATE>", .CurUser.PasswordMinLength, .CurUser.PasswordComplex, .CurUser.PasswordForceChange) Then
                    PasswordChange = False : Exit Function
                End If
                .UserSystemLoggingStateAdd("EDT", 0, UserCode, .CurUser.ProfileCode, "Password changed")
            End With
            ErrorMessage = EngineBase.TranslateMes("@PASSWORD_CHANG", Nothing, Nothing, Nothing, Nothing, Nothing)
            PasswordChange = True
        Catch ex As Exception
            ' Any exception's message becomes ErrorMessage, and the caller's user is still
            ' restored in Finally.
            ErrorMessage = ex.Message
            EngineBase.SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            PasswordChange = False
        Finally
            EngineBase.CurUser = SaveUser
        End Try
    End Function
    Public Sub ProfileDefaultFlags()
        EngineBase.UserProfileDefaultFlags()
    End Sub
    Public Function ProfileFind(ByRef Code As String) As Boolean
        ProfileFind = EngineBase.UserProfileFind(Code, False)
    End Function
    Public Sub ProfileList(ByRef ProfileCode() As String, ByRef ProfileDescription() As String, ByRef Count As Short)
        Dim KeyID As String, Description As String
        Dim LDR As IDataReader = Nothing
        Count = 0
        ' Reads every register key matching the profile prefix into arrays that start at index 1,
        ' leaving index 0 unused; Count ends as the number of rows read.
        EngineBase.ServerRegisterFind("AGUSR-PF1-*", False, "", False, LDR, True)
        Do Until EngineBase.ServerRegisterEof(LDR)
            ' Mid from position 11, the length of "AGUSR-PF1-X", starts just after the
            ' 10-character prefix. So "AGUSR-PF1-ADMIN" gives "ADMIN".
            KeyID = RTrim(Mid(EngineBase.curServerReg.KeyID, Len("AGUSR-PF1-X")))
            EngineBase.curServerReg.Dtext1 = RTrim(EngineBase.curServerReg.Dtext1)
            ' The description starts at column 60 of Dtext1. A trimmed value of 59 characters or
            ' fewer has none and gets "??".
            If Len(EngineBase.curServerReg.Dtext1) <= 59 Then
                Description = "??"
            Else : Description = Mid(EngineBase.curServerReg.Dtext1, 60)
            End If
            ' ReDim Preserve grows each array by one per row and keeps the earlier entries.
            Count = Count + 1 : ReDim Preserve ProfileCode(Count) : ProfileCode(Count) = KeyID
            ReDim Preserve ProfileDescription(Count) : ProfileDescription(Count) = Description
            EngineBase.ServerRegisterMoveNext(LDR)
        Loop
    End Sub
    Public Function ProfileDelete(ByRef ProfileCode As String) As Boolean
        ' Returns True for a blank code. Otherwise both profile keys are removed where present, a
        ' "PRD" entry is logged under the current user, changes are flagged, and False is
        ' returned.
        ProfileDelete = True
        If Trim(ProfileCode) = "" Then Exit Function
        ' ServerRegisterFind returns False when the key exists, so each delete runs only for an
        ' entry that was found.
        If Not EngineBase.ServerRegisterFind("AGUSR-PF1-" & Trim(ProfileCode), False, "", False, Nothing, False) Then
            EngineBase.ServerRegisterDelete("AGUSR-PF1-" & ProfileCode, False)
        End If
        If Not EngineBase.ServerRegisterFind("AGUS1-" & Trim(ProfileCode), False, "", False, Nothing, False) Then
            EngineBase.ServerRegisterDelete("AGUS1-" & ProfileCode, False)
        End If
        EngineBase.UserSystemLoggingStateAdd("PRD", 0, EngineBase.CurUser.Code, ProfileCode, "")
        EngineBase.UserChangesMade() : ProfileDelete = False
    End Function
    ''' <summary>
    ''' One reader is shared by the remote-security user scan and the group scan, so only one of
    ''' these scans should be in progress at a time.
    ''' </summary>
    Private _remotesec_lcDR As IDataReader = Nothing
    Public Function RemoteSecurityFind(ByRef UserName As String) As Boolean
        RemoteSecurityFind = EngineBase.UserRemoteSecFind(UserName, _remotesec_lcDR)
    End Function
    Public Function RemoteSecurityEof() As Boolean
        RemoteSecurityEof = EngineBase.ServerRegisterEof(_remotesec_lcDR)
    End Function
    Public Sub RemoteSecurityMoveNext()
        EngineBase.ServerRegisterMoveNext(_remotesec_lcDR)
        ' Advances the shared reader first, then asks the engine to transfer the row now under it.
        EngineBase.UserRemoteSecTransfer()
    End Sub
    Public Function RemoteSecurityDelete(ByRef UserName As String) As Boolean
        ' Returns True for a blank name or a missing key, and False after deleting the entry and
        ' flagging changes.
        RemoteSecurityDelete = True
        If Trim(UserName) = "" Then Exit Function
        If EngineBase.ServerRegisterFind(EngineBase.UserRemoteSecKey(UserName), False, "", False, Nothing, False) Then Exit Function
        EngineBase.ServerRegisterDelete(EngineBase.UserRemoteSecKey(UserName), False)
        EngineBase.UserChangesMade() : RemoteSecurityDelete = False
    End Function
    Public Sub RemoteSecurityCommit()
        With EngineBase
            If Trim(.CurUser.RemoteSecurity.Name) = "" Then
                .SystemWarning("oUser.RemoteSecurityCommit", "Name is blank") : Exit Sub
            End If
            ' The stored password is SecretCode applied to the name, "{Pwd}" and the password, so
            ' the same password under two names gives two different inputs.
            Dim Password As String = EngineBase.SecretCode(.CurUser.RemoteSecurity.Name & "{Pwd}" & .CurUser.RemoteSecurity.Password)
            Dim UserGroup As String = .CurUser.RemoteSecurity.UserGroup ' NO ENCRYPTION HERE
            Dim Menu As String = StrDup(40, "Y") ' Reserved
            Dim Restricted As String = StrDup(40, "N") ' Reserved
            ' The integer slot receives today's date as the eight digits yyyyMMdd, which fit in an
            ' Int32. The key comes from the engine's key routine for the user name.
            EngineBase.ServerRegisterCommit(EngineBase.UserRemoteSecKey(.CurUser.RemoteSecurity.Name), CInt(Format(Now, "yyyyMMdd")), Password, UserGroup, Menu, Restricted, False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
        End With
        EngineBase.UserChangesMade()
    End Sub
    Public Function RemoteSecurityGroupFind(ByRef Group As String) As Boolean
        ' Uses the same reader as RemoteSecurityFind, so a group scan and a user scan cannot
        ' interleave.
        RemoteSecurityGroupFind = EngineBase.UserRemoteSecGroupFind(Group, _remotesec_lcDR)
    End Function
    Public Function RemoteSecurityGroupEof() As Boolean
        RemoteSecurityGroupEof = EngineBase.ServerRegisterEof(_remotesec_lcDR)
    End Function
    Public Sub RemoteSecurityGroupMoveNext()
        EngineBase.ServerRegisterMoveNext(_remotesec_lcDR)
        ' Advances the shared reader, then has the engine transfer the group row.
        EngineBase.UserRemoteSecGroupTransfer()
    End Sub
    Public Sub RemoteSecurityGroupCommit(ByRef [Group] As String, ByRef Description As String, ByRef AdministratorRights As Boolean)
        If Trim(Group) = "" Then
            EngineBase.SystemWarning("oUser.RemoteSecurityGroupCommit", "Group is blank") : Exit Sub
        End If
        ' The Description, not the group code, goes into the first text slot; the group code only
        ' builds the key.
        Dim GroupCode As String = Description
        Dim Dummy1 As String = "" ' Reserved
        Dim Dummy2 As String = "" ' Reserved
        ' Rights are stored as a single letter: "A" for administrator, "X" otherwise.
        Dim GroupPerm As String = EngineBase.xif(AdministratorRights, "A", "X") ' Permision. X Normal, A Administrator
        EngineBase.ServerRegisterCommit(EngineBase.UserRemoteSecGroupKey(Group), CInt(Format(Now, "yyyyMMdd")), GroupCode, Dummy1, Dummy2, GroupPerm, False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
    End Sub
    Public Function RemoteSecurityGroupDelete(ByRef [Group] As String) As Boolean
        ' Returns True for a blank group or a missing key, and False after deleting the entry and
        ' flagging changes.
        RemoteSecurityGroupDelete = True
        If Trim([Group]) = "" Then Exit Function
        If EngineBase.ServerRegisterFind(EngineBase.UserRemoteSecGroupKey([Group]), False, "", False, Nothing, False) Then Exit Function
        EngineBase.ServerRegisterDelete(EngineBase.UserRemoteSecGroupKey([Group]), False)
        EngineBase.UserChangesMade() : RemoteSecurityGroupDelete = False
    End Function
    ' Security Views
    Public Sub SecurityViewBitMaskGet(ByRef BitMask() As Integer)
        ' The engine fills BitMask for the current user.
        EngineBase.SecViewBitMaskForCurrentUserGet(BitMask)
    End Sub
    Public Function SecurityViewActiveColumnsGet() As Short
        Return EngineBase.SecViewActiveColumnsGet()
    End Function
End Class

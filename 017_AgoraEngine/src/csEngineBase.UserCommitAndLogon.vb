Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Builds the register key for a user's direct product mapping: tag, index, a dash, the trimmed
    ''' user code, then "-&gt;" and the product. Index 1, UserCode " BOB " and product "ABC" give a
    ''' key ending "1-BOB-&gt;ABC". A blank product gives "-&gt;*", the form UserDelete passes to
    ''' ServerRegisterDelete when clearing a user's mappings.
    ''' </summary>
    Friend Function UserServerRegDefineExtension(ByVal UserCode As String, ByVal Index As Integer, ByVal ProductCode As String) As String
        If ProductCode = "" Then
            UserServerRegDefineExtension = LE_USER_REG_NAME_DEFINE_EXTENSION_TAG & Index & "-" & Trim(UserCode) & "->*"
        Else
            UserServerRegDefineExtension = LE_USER_REG_NAME_DEFINE_EXTENSION_TAG & Index & "-" & Trim(UserCode) & "->" & ProductCode
        End If
    End Function
    ''' <summary>
    ''' Index -1 yields the key ending ":*" that UserCommit and UserDelete pass to
    ''' ServerRegisterDelete to clear all of a user's integrated security segments at once. A blank
    ''' user with -1 gives the fixed "AGUIS-*" text instead.
    ''' </summary>
    Friend Function UserServerRegIntSecDefine(ByRef UserCode As String, ByRef Index As Short) As String
        If Index = -1 Then
            If UserCode = "" Then
                UserServerRegIntSecDefine = "AGUIS-*"
            Else
                UserServerRegIntSecDefine = LE_USER_REG_INT_SECURITY_DEFINE_TAG & Trim(UserCode) & ":" & "*"
            End If
        Else

            ' Segment numbers are written in hex, so segment 10 ends ":A" and segment 26 ends
            ' ":1A".
            UserServerRegIntSecDefine = LE_USER_REG_INT_SECURITY_DEFINE_TAG & Trim(UserCode) & ":" & Hex(Index)

        End If
    End Function
    ''' <summary>
    ''' Drops as many leading characters as the tag has, without checking the tag is there, then
    ''' scans back to the last colon. A user code containing a colon therefore survives: tag &amp;
    ''' "A:B:1A" gives "A:B". With no colon the result is "??".
    ''' </summary>
    Friend Function UserServerRegIntSecDefineGetName(ByRef PassKeyBuffer As String) As String
        Dim Index As Integer
        Dim Buffer As String

        Buffer = Mid(PassKeyBuffer, Len(LE_USER_REG_INT_SECURITY_DEFINE_TAG) + 1)

        For Index = Len(Buffer) To 1 Step -1
            If Mid(Buffer, Index, 1) = ":" Then
                UserServerRegIntSecDefineGetName = Left(Buffer, Index - 1)
                Exit Function
            End If
        Next
        UserServerRegIntSecDefineGetName = "??"
    End Function
    ''' <summary>
    ''' Stamps "AGUSR-CHG" with today as a yyyyMMdd integer (eight digits, within Integer range) and
    ''' the full timestamp as text. UserCommit and UserDelete call it after writing.
    ''' </summary>
    Friend Sub UserChangesMade()
        Dim mvarDate As Date = Now

        ServerRegisterCommit("AGUSR-CHG", CInt(Format(mvarDate, "yyyyMMdd")), Format(mvarDate, "yyyy-MM-dd HH\:mm\:ss"), "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
    End Sub
    ''' <summary>
    ''' Reads and checks a user's mapping for one product; True means failure (blank input, no
    ''' record, bad or altered record, runtime error). Only a record whose stored CRC matches a
    ''' fresh one returns False with Active True. Outputs are reset first, so on failure they stay
    ''' blank unless the record was partly read.
    ''' </summary>
    Friend Function UserFindDirectMapping(ByVal UserCode As String, ByVal ProductCode As String, ByRef Active As Boolean, ByRef MapSecurity As Boolean, ByRef MapUserID As String, ByRef MapUserName As String, ByRef MapAddtionalOther As String, ByRef MapAddtionalPassword As String, ByRef InvalidCRC As Boolean) As Boolean
        On Error GoTo LocalError

        Dim CRCVal As String
        Dim Temp As String
        Dim LogKey As String
        Dim Point As Long

        ' Defaulting to failure lets every early exit report it without setting the result again.
        UserFindDirectMapping = True
        Active = False
        MapUserID = CStr(False)
        InvalidCRC = False

        MapUserID = ""
        MapUserName = ""
        MapAddtionalOther = ""
        MapAddtionalPassword = ""

        If Trim(ProductCode) = "" Then
            SystemWarning("UserFindDirectMapping", "Product is blank for user " & UserCode)
            Exit Function
        End If
        If Trim(UserCode) = "" Then
            SystemWarning("UserFindDirectMapping", "UserCode is blank")
            Exit Function
        End If
        ' Index 1 and the uppercased product match how UserCommitDirectMapping writes the key, so
        ' product case does not matter.
        LogKey = UserServerRegDefineExtension(UserCode, 1, UCase(ProductCode))
        ' Processing continues only when ServerRegisterFind returns False; the record is then read
        ' through curServerReg.
        If ServerRegisterFind(LogKey, False, "", False, Nothing, False) Then
            Exit Function
        End If
        MapSecurity = (curServerReg.Dlong <> 0)
        MapUserID = Trim(curServerReg.Dtext1)
        MapUserName = RTrim(curServerReg.Dtext2)
        MapAddtionalOther = RTrim(curServerReg.Dtext3)
        ' The fourth text field is laid out as CRC, "<-|", encoded password, as written by
        ' UserCommitDirectMapping; a missing marker marks the record invalid.
        Point = InStr(curServerReg.Dtext4, "<-|")
        If Point = 0 Then
            InvalidCRC = True
            GoTo audit
        End If
        CRCVal = Left(curServerReg.Dtext4, Point - 1)
        Temp = Mid(curServerReg.Dtext4, Point + Len("<-|"))
        ' The decoded text still carries the "<-|" and minutes:seconds suffix added at commit
        ' time; only the part before the first marker is kept.
        MapAddtionalPassword = SecretDecode(Temp)
        Point = InStr(MapAddtionalPassword, "<-|")
        If Point = 0 Then
            InvalidCRC = True
            GoTo audit
        End If
        MapAddtionalPassword = Left(MapAddtionalPassword, Point - 1)
        ' The CRC is recomputed over the encoded text (Temp), not the decoded password, because
        ' the commit computed it over the encoded text too. Changing any mapped field, the product
        ' or the encoded text makes the values differ.
        If CRCVal <> UserDetailsDirectMappingCRC(UserCode, UCase(ProductCode), MapSecurity, MapUserID, MapUserName, MapAddtionalOther, Temp) Then
            InvalidCRC = True
            GoTo audit
        End If
' Invalid records are logged to both the message log and the "PWD" logging state and reported as
' inactive failures; the record itself stays in place.
audit:
        If InvalidCRC Then
            LogMessage("UserFindDirectMapping", "The user mapping record for user " & UserCode & " product " & ProductCode & " is invalid or has been tampered with and should be deleted.")
            UserSystemLoggingStateAdd("PWD", 0, LogKey, "", "The user mapping record for user " & UserCode & " product " & ProductCode & " is invalid or has been tampered with and should be deleted.")
            Active = False
            UserFindDirectMapping = True
        Else
            Active = True
            UserFindDirectMapping = False
        End If

        Exit Function
LocalError:
        UserFindDirectMapping = True
        SystemWarning("UserFindDirectMapping " & LogKey, "Error " & Err.Number & " " & Err.Description)

    End Function
    ''' <summary>
    ''' Always deletes the existing mapping first, then writes a new one only when Active is True.
    ''' An inactive call thus just removes the mapping and returns False; otherwise the result is
    ''' ServerRegisterCommit's, and True still means failure.
    ''' </summary>
    Friend Function UserCommitDirectMapping(ByVal UserCode As String, ByVal ProductCode As String, ByVal Active As Boolean, ByVal MapSecurity As Boolean, ByVal MapUserID As String, ByVal MapUserName As String, ByVal MapAddtionalOther As String, ByVal MapAddtionalPassword As String) As Boolean
        On Error GoTo LocalError

        Dim CRCVal As String
        Dim EnhancedMapAddtionalPassword As String
        Dim LogKey As String

        UserCommitDirectMapping = True


        If Trim(ProductCode) = "" Then
            SystemWarning("UserCommitDirectMapping", "Product is blank for user " & UserCode)
            Exit Function
        End If
        If Trim(UserCode) = "" Then
            SystemWarning("UserCommitDirectMapping", "UserCode is blank")
            Exit Function
        End If
        LogKey = UserServerRegDefineExtension(UserCode, 1, UCase(ProductCode))
        Call ServerRegisterDelete(LogKey, False)
        If Active Then
            ' Appending "<-|" and the current minutes and seconds before encoding gives the stored
            ' text a suffix that varies with save time; UserFindDirectMapping cuts it off after
            ' decoding.
            EnhancedMapAddtionalPassword = SecretCode(MapAddtionalPassword & "<-|" & Format(Now, "mm:ss"))
            CRCVal = UserDetailsDirectMappingCRC(UserCode, UCase(ProductCode), MapSecurity, MapUserID, MapUserName, MapAddtionalOther, EnhancedMapAddtionalPassword)
            ' Security goes into the numeric field as 1 or 0, and the fourth text field gets CRC,
            ' "<-|", encoded password, the layout UserFindDirectMapping parses.
            UserCommitDirectMapping = ServerRegisterCommit(LogKey, CInt(xif(MapSecurity, 1, 0)), MapUserID, MapUserName, MapAddtionalOther, CRCVal & "<-|" & EnhancedMapAddtionalPassword, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
            Exit Function
        End If

        UserCommitDirectMapping = False

        Exit Function
LocalError:
        UserCommitDirectMapping = True
        SystemWarning("UserCommitDirectMapping " & LogKey, "Error " & Err.Number & " " & Err.Description)

    End Function
    ''' <summary>
    ''' Adds (UpdateMode False) or edits (UpdateMode True) a user, then optionally rewrites the
    ''' integrated security segments. Returns True on failure: blank code, add of an existing user,
    ''' edit of a missing one, or an error. Password rules are packed into a tag string in the
    ''' fourth text field.
    ''' </summary>
    Friend Function UserCommit(ByVal UpdateMode As Boolean, ByVal UserCode As String, ByVal UserDescription As String, ByVal Password As String, ByVal UserProfile As String, ByVal PasswordMandatory As Boolean, ByRef PasswordExpiresDays As Integer, ByRef IntegratedSecurityBuffer As String, ByVal PasswordMinLength As Integer, ByVal PasswordComplex As Boolean, ByVal PasswordForceChange As Boolean) As Boolean
        Dim Index As Integer
        Dim PasswordExpires As Date
        Dim PasswordExpiresCurrencyTag As Integer
        Dim LogKey As String
        Dim TagOther As String
        Dim Segment As Short
        Dim CurrentRetVal As Boolean
        Dim SectionEncodedUserID As String

        TagOther = ""
        LogKey = ""
        SectionEncodedUserID = ""

        On Error GoTo LocalError
        LogMessage("UserCommit", "UserCode=" & UserCode & "UpdateMode" & UpdateMode & " Desc" & UserDescription)

        If UserCode = "" Then
            SystemError("UserCommit", "Code is blank")
            UserCommit = True
            Exit Function
        End If

        If PasswordMandatory Then
            TagOther = TagOther & LE_USER_PASSWORD_MANDATORY_TAG
        End If
        If PasswordComplex Then
            TagOther = TagOther & LE_USER_PASSWORD_COMPLEX_TAG
        End If
        If PasswordForceChange Then
            TagOther = TagOther & LE_USER_PASSWORD_FORCE_CHANGE_TAG

        End If

        If PasswordMinLength > 0 Then
            ' A minimum length of 8 adds the min-length tag followed by "08}"; value entries end
            ' with a closing brace.
            TagOther = TagOther & LE_USER_PASSWORD_MIN_LENGTH_TAG & Format(PasswordMinLength, "00") & "}"
        End If
        ' The CRC over code, password and profile is added whatever flags are set.
        TagOther = TagOther & LE_USER_CRC_TAG & UserDetailsCRC(UserCode, Password, UserProfile) & "}"
        ' With 30 days the tag gets "30}" and expiry is now plus 30 days; zero or negative days
        ' store the OLE Automation base date, so its yyyyMMdd value lands in the numeric field.
        If PasswordExpiresDays > 0 Then
            TagOther = TagOther & LE_USER_PASSWORD_EXPIRY_DAYS_TAG & PasswordExpiresDays & "}"
            PasswordExpires = DateAdd(DateInterval.Day, CDbl(PasswordExpiresDays), Now)
        Else
            PasswordExpires = Date.FromOADate(0)
        End If
        PasswordExpiresCurrencyTag = CInt(ValCurrency(Format(PasswordExpires, "yyyyMMdd")))
        SectionEncodedUserID = Trim(UserProfile)
        If SectionEncodedUserID = "" Then
            SectionEncodedUserID = LE_USER_PROFILE_CODE_GUEST
        End If

        ' A True find, treated like the lookups above as not found, lets only an add proceed; a
        ' False find lets only an edit proceed. The other two cases exit with True before anything
        ' is written.
        If ServerRegisterFind(UserServerRegDefine(UserCode), False, "", False, Nothing, False) Then
            If UpdateMode = True Then
                UserCommit = True
                Exit Function
            End If
            CurrentRetVal = ServerRegisterCommit(UserServerRegDefine(UserCode), PasswordExpiresCurrencyTag, UserDescription, SecretCode(Password), SectionEncodedUserID, TagOther, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
        Else
            If UpdateMode = True Then
                CurrentRetVal = ServerRegisterCommit(UserServerRegDefine(UserCode), PasswordExpiresCurrencyTag, UserDescription, SecretCode(Password), SectionEncodedUserID, TagOther, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
            Else
                UserCommit = True
                Exit Function
            End If
        End If

        ' Runs after either write, whatever CurrentRetVal holds.
        UserChangesMade()

        ' "<DONT_UPDATE>" leaves existing segments untouched; any other value replaces them all,
        ' and a blank one just clears them.
        If IntegratedSecurityBuffer <> "<DONT_UPDATE>" Then
            ' Remove the existing from the database
            ServerRegisterDelete(UserServerRegIntSecDefine(UserCode, -1), False)

            If Trim(IntegratedSecurityBuffer) = "" Then
                GoTo AllDone
            End If
            ' Write out the new integrated security entries
            Segment = 0
            For Index = 1 To Len(IntegratedSecurityBuffer)
                LogKey = LogKey & Mid(IntegratedSecurityBuffer, Index, 1)
                If UniCodeStringLen(LogKey) = 70 Or (Index = Len(IntegratedSecurityBuffer)) Then
                    Segment = Segment + 1
                    LogKey = LogKey & ":"
                    ServerRegisterCommit(UserServerRegIntSecDefine(UserCode, Segment), CInt(xif((Index = Len(IntegratedSecurityBuffer)), -99, Segment)), LogKey, "", "", SecretAccessKey(LogKey), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
                    LogKey = ""
                End If
            Next
        End If
AllDone:
        ' Marked as a password change marks it, so that the logon's user cache (DTO User) reads the users again.
        SerialChangesMadeTo("SETUP", "")
        ' A blank security buffer jumps straight here; the profile defaults to guest in the "EDT"
        ' or "ADD" log entry.
        UserSystemLoggingStateAdd(xif(UpdateMode, "EDT", "ADD"), 0, UserCode, xif(Trim(UserProfile) = "", LE_USER_PROFILE_CODE_GUEST, UserProfile), UserDescription)
        UserCommit = CurrentRetVal
        Exit Function
LocalError:
        UserCommit = True
        SystemWarning("UserCommit " & UserCode, "Error " & Err.Number & " " & Err.Description)
    End Function
    ''' <summary>
    ''' When the find returns True (no record) the result is True, yet the integrated security
    ''' segments, every product mapping, the user's logons and the "AGSXU-" records filtered on the
    ''' user code are still cleared and "DEL" is logged. Only a found record is deleted itself,
    ''' returning False.
    ''' </summary>
    Friend Function UserDelete(ByRef UserCode As String) As Boolean
        On Error GoTo LocalError

        If Trim(UserCode) = "" Then
            SystemError("UserDelete", "UserCode is blank")
            UserDelete = True
            Exit Function
        End If

        If ServerRegisterFind(UserServerRegDefine(UserCode), False, "", False, Nothing, False) Then
            UserDelete = True
        Else
            UserDelete = False
            ServerRegisterDelete(UserServerRegDefine(UserCode), False)
        End If
        ServerRegisterDelete(UserServerRegIntSecDefine(UserCode, -1), False)
        ServerRegisterDelete(UserServerRegDefineExtension(UserCode, 1, ""), False)

        UserChangesMade()
        UserSystemLoggingStateAdd("DEL", 0, UserCode, "", "")
        UserLogonClearAll(UserCode)
        ServerRegisterDeleteExtended("AGSXU-*", LS_SERVER_REG_SEARCH.IS_NONE, 0, LS_SERVER_REG_SEARCH.IS_NONE, "", LS_SERVER_REG_SEARCH.IS_EQUAL, UserCode, LS_SERVER_REG_SEARCH.IS_NONE, "", False)
        Exit Function
LocalError:
        UserDelete = True
        SystemWarning("UserDelete " & UserCode, "Error " & Err.Number & " " & Err.Description)
    End Function
    ''' <summary>
    ''' A blank ComputerName means the local machine, and only then does a logon on a different,
    ''' non-blank computer count. In terminal server or central server mode, a logon on the same
    ''' computer for the current application also counts. On a match ComputerName returns that
    ''' computer. With a named computer and neither mode, the result is always False.
    ''' </summary>
    Friend Function UserLogonAlreadyLoggedOnAnotherComputer(ByRef UserCode As String, ByRef ComputerName As String, ByVal CentralServerMode As Boolean) As Boolean
        Dim Already As Boolean
        Dim TComputerName As String
        Dim dr As IDataReader = Nothing

        Already = False
        TComputerName = ""
        If ComputerName = "" Then
            TComputerName = Trim(UCase(GetComputerName))
        Else
            TComputerName = Trim(UCase(ComputerName))
        End If

        If ServerRegisterFindExtended("AGLXG-*", LS_SERVER_REG_SEARCH.IS_NONE, 0, LS_SERVER_REG_SEARCH.IS_NONE, "", _
                                      LS_SERVER_REG_SEARCH.IS_EQUAL, UserCode, LS_SERVER_REG_SEARCH.IS_NONE, "", False, dr, True) = False Then
            ' Records are walked only when ServerRegisterFindExtended returns False, each read
            ' through curServerReg.
            Do Until ServerRegisterEof(dr)
                If UCase(Trim(curServerReg.Dtext1)) <> TComputerName Then
                    If Trim(curServerReg.Dtext1) <> "" Then
                        If ComputerName = "" Then
                            ComputerName = Trim(curServerReg.Dtext1)
                            Already = True
                            ServerRegisterExitFind(dr)
                            Exit Do
                        End If
                    End If
                End If
                If TerminalServerActive() Or CentralServerMode Then
                    If UCase(Trim(curServerReg.Dtext1)) = TComputerName Then
                        If UserServerRegLogonKeyGetApplication(curServerReg.KeyID) = ec.Application Then
                            ComputerName = Trim(curServerReg.Dtext1)
                            Already = True
                            ServerRegisterExitFind(dr)
                            Exit Do
                        End If
                    End If
                End If
                ServerRegisterMoveNext(dr)
            Loop

        End If

        UserLogonAlreadyLoggedOnAnotherComputer = Already
    End Function
    ''' <summary>
    ''' A non-blank code deletes only that user's logon records, a blank one all of them; either way
    ''' "CLR" is logged and "USR-CLR" is marked.
    ''' </summary>
    Friend Sub UserLogonClearAll(ByRef UserCodeSpecfic As String)
        If UserCodeSpecfic <> "" Then
            ServerRegisterDeleteExtended("AGLXG-*", LS_SERVER_REG_SEARCH.IS_NONE, 0, LS_SERVER_REG_SEARCH.IS_NONE, "", LS_SERVER_REG_SEARCH.IS_EQUAL, UserCodeSpecfic, LS_SERVER_REG_SEARCH.IS_NONE, "", False)
            UserSystemLoggingStateAdd("CLR", 0, UserCodeSpecfic, "", "")
        Else
            ServerRegisterDelete("AGLXG-*", False)
            UserSystemLoggingStateAdd("CLR", 0, "", "", TranslateMes("@ALL_LOGGEDUSER", Nothing, Nothing, Nothing, Nothing, Nothing))
        End If
        SerialChangesMadeTo("USR-CLR", "")
    End Sub
    ''' <summary>
    ''' Takes the first module, in a primary connection, that maps to the application. Its slot-18
    ''' limit wins when positive, the same check UserLogon makes before choosing the pooled key;
    ''' otherwise the application's own slot is used. No match gives 0.
    ''' </summary>
    Friend Function UserLogonCountMaxGet(ByRef Application As LS_APPLICATION) As Integer
        Dim Index As Integer
        Dim IndexM As Integer
        With curcon
            For Index = 1 To .Count
                If .Item(Index).UseAsPrimary Then
                    For IndexM = 1 To .Item(Index).Serial.Modules.Count
                        If .Item(Index).Serial.Modules.Item(IndexM).MapsToApplication = Application Then
                            If .Item(Index).Serial.Modules.Item(IndexM).UserMax(18) > 0 Then
                                Return .Item(Index).Serial.Modules.Item(IndexM).UserMax(18)
                            Else
                                Return .Item(Index).Serial.Modules.Item(IndexM).UserMax(Application)
                            End If
                        End If
                    Next
                End If
            Next
        End With
        Return 0
    End Function
    Friend Function UserLogonCountCurrentGet(ByRef Application As LS_APPLICATION) As Integer
        Dim LogKey As String
        ' Application 3 uses the key ending "03(*)"; a True find leaves the default result of 0.
        LogKey = LE_USER_REG_LOG_TAG & Format(CInt(Application), "00") & "(*)"
        If ServerRegisterFind(LogKey, False, "", False, Nothing, False) Then
            Exit Function
        End If

        UserLogonCountCurrentGet = curServerReg.Dlong
    End Function
    ''' <summary>
    ''' Returns the new session ID, or 0 on failure. DatabaseKey gets the main logon key, then each
    ''' concurrent key joined by "|", such as "main|k1|k2". With no current user it warns and falls
    ''' back to the guest profile.
    ''' </summary>
    Friend Function UserLogon(ByVal Application As LS_APPLICATION, ByVal ComputerName As String, ByRef DatabaseKey As String) As Decimal
        Dim LogKey As String
        Dim TimeNow As Date = Now
        Dim SectionOtherFields As String
        Dim TComputerName As String
        Dim Index As Short

        UserLogon = 0
        DatabaseKey = ""
        SectionOtherFields = ""
        LogKey = ""

        On Error GoTo LocalError

        If CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then
            SystemWarning("UserLogon", "No current user set")
            Call UserFind(LE_USER_PROFILE_CODE_GUEST, False, False)
        End If

        If UserTakesOneCountPerAppSession() Then
            SectionOtherFields = LE_USER_REG_COUNT_PER_SECTION_TAG
        Else
            SectionOtherFields = ""
        End If

        TComputerName = xif(ComputerName = "", UCase(GetComputerName), UCase(ComputerName))

        ' Up to ten IDs are tried, calling Randomize with the attempt number first; attempts 6 to
        ' 10 pass True to UniqueIDCurrency. An insert returning False ends the loop as success,
        ' and only attempt 1 passes True as the last commit argument.
        For Index = 1 To 10
            Call Randomize(CDbl(Index))
            UserLogon = UniqueIDCurrency(Index > 5)

            LogKey = UserServerRegLogonKey(Application, UserLogon)
            If ServerRegisterCommit(LogKey, CInt(Format(TimeNow, "yyyyMMdd")), TComputerName, CurUser.Code, Format(TimeNow, "yyyy-MM-dd HH\:mm\:ss"), SectionOtherFields, True, LS_SERVER_REG_COMMIT.IS_INSERT, Index = 1) = False Then
                Exit For
            Else
                LogEvent("UserLogon", "Failed to create logon key " & LogKey & " will try another session ID", LS_LOG_CATEGORY.IS_WARNING)
            End If
        Next

        ' With no success the For loop leaves Index at 11.
        If Index > 10 Then
            UserLogon = 0
            SystemWarning("UserLogon", "Unable to create logon key " & LogKey)
            Exit Function
        End If

        DatabaseKey = LogKey
        UserSystemLoggingStateAdd("IN", UserLogon, CurUser.Code & xif(UserTakesOneCountPerAppSession(), " *", ""), CurUser.ProfileCode, "")

        ' Skipped in demo mode or when NoBullShit is set. Otherwise each enabled, non-primary
        ' connection writes one key per concurrent-mode module not denied: application 99 with
        ' module 10 when product flag 4 is set, the pooled application when the slot-18 limit is
        ' positive, else the logon's application.
        If Not (curSerialisation.DemoMode Or curSerialisation.NoBullShit) Then
            For Index = 1 To curcon.Count
                If Index <> curcon.PrimaryIndex Then
                    With curcon.Item(Index)
                        For IndexApp As Short = 1 To .Serial.Modules.Count
                            With .Serial.Modules.Item(IndexApp)
                                If curcon.Item(Index).Enabled And .UserConcurrentMode Then
                                    If .AccessDenied = False And .AccessDeniedToUser = False Then
                                        If curcon.Item(Index).ProductFlags(4) Then
                                            LogKey = UserServerRegLogonConcurrentKey(99, UserLogon, curcon.Item(Index).Serial.Id, 10)
                                        Else
                                            If .UserMax(18) > 0 Then
                                                LogKey = UserServerRegLogonConcurrentKey(LS_APPLICATION.IS_SERIAL_POOLED, UserLogon, curcon.Item(Index).Serial.Id, .ModuleId)
                                            Else
                                                LogKey = UserServerRegLogonConcurrentKey(Application, UserLogon, curcon.Item(Index).Serial.Id, .ModuleId)
                                            End If
                                        End If
                                        ServerRegisterCommit(LogKey, 0, TComputerName, CurUser.Code, Format(TimeNow, "yyyy-MM-dd HH\:mm\:ss"), SectionOtherFields, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
                                        DatabaseKey = DatabaseKey & "|" & LogKey
                                    End If
                                End If
                            End With
                        Next
                    End With
                End If
            Next
        End If
        If ec.Logging Then
            Call LogMessage("UserLogon", "End " & DatabaseKey)
        End If
        Exit Function
' The main logon record and some concurrent keys may already exist when 0 is returned.
LocalError:
        Call ConnectionFailureCheck(Err.Number, Err.Description, True, "UserLogon")
        UserLogon = 0
        SystemWarning("UserLogon", "Error " & Err.Number & " " & Err.Description & vbLf & "LogKey=" & DatabaseKey)

    End Function

End Class

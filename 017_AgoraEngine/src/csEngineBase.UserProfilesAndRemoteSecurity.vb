' Reads and writes user profiles, profile-to-product mappings and remote security records, all
' kept as keyed records in the server register, and also checks password complexity. The register
' helpers share state: ServerRegisterFind returns True when no record is found, and on success
' leaves the record in curServerReg, which the Transfer and Get routines then read. Profile flags
' move between the CurUser.ProfileEnables array and three Y/N strings split 59/40/40, with the
' description stored after the first 59 flags. Mapping data is written as several records under
' related keys: a main record, numbered 100-character chunks of encoded denied-table lists ended
' by an empty record, and a user options record.
Option Explicit On
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

#Region "FUNCTIONS"

    ''' <summary>
    ''' Sorts each character into one of five classes and returns True when at least three appear:
    ''' upper case, lower case, digit, a listed symbol, or any other character. For example
    ''' "abc123X" gives a, 9 and A, which is valid, while "abcdef12" gives only two classes. An
    ''' empty password yields no classes and is invalid.
    ''' </summary>
    Friend Function UserPasswordComplexIsValid(ByVal Password As String) As Boolean
        Dim Mix As String = ""
        Dim P As Integer
        For P = 1 To Len(Password)
            Select Case Mid(Password, P, 1)
                Case "A" To "Z"
                    If Mix = "" Or InStr(Mix, "A") = 0 Then
                        Mix = Mix & "A"
                    End If
                Case "a" To "z"
                    If Mix = "" Or InStr(Mix, "a") = 0 Then
                        Mix = Mix & "a"
                    End If
                Case "0" To "9"
                    If Mix = "" Or InStr(Mix, "9") = 0 Then
                        Mix = Mix & "9"
                    End If
                Case Else
                    ' InStr returns the character's position, and any nonzero position counts as
                    ' True, so this tests whether the character is in the symbol list.
                    If InStr("!@#$%^&*()_-=+{}[]\|/?.,<>`*;:'", Mid(Password, P, 1)) Then
                        If Mix = "" Or InStr(Mix, "#") = 0 Then
                            Mix = Mix & "#"
                        End If
                    Else
                        ' Characters outside all listed classes, such as a space, still count as a
                        ' fifth class.
                        If Mix = "" Or InStr(Mix, "U") = 0 Then
                            Mix = Mix & "U"
                        End If
                    End If
            End Select
        Next
        Return Len(Mix) >= 3
    End Function

#End Region

#Region "USER PROFILE"

    Friend Sub UserProfileCreateDefaultsIfNotPresent(ByRef Code As String, _
                                                         ByRef Description As String)
        Dim I As Short
        Dim PRA As String = ""
        Dim PRM As String = ""
        Dim PRP As String = ""
        Dim PFS As String = ""

        ' A True result means no profile record exists under this key, so defaults are written
        ' only for a profile that is missing.
        If ServerRegisterFind(LE_USER_REG_PROFILE_TAG1 & Trim(Code)) Then
            UserProfileDefaultFlags()
            LogMessage("UserProfileCreateDefaultsIfNotPresent", Code)
            ' Flags 1-59 go to the first text field, 60-99 to the second and 100-139 to the third,
            ' one Y or N per flag.
            For I = 1 To 139
                Select Case I
                    Case Is <= 59
                        PRA = PRA & xif(CurUser.ProfileEnables(I), "Y", "N")
                    Case Is <= 99
                        PRM = PRM & xif(CurUser.ProfileEnables(I), "Y", "N")
                    Case Is <= 139
                        PRP = PRP & xif(CurUser.ProfileEnables(I), "Y", "N")
                End Select
            Next I
            ' The description is appended after the 59 flags, so it starts at character 60, where
            ' UserProfileFind reads it back.
            PRA = PRA & TranslateMes(Description)
            ' Pads with Y and cuts to exactly 40 characters, so flags missing from a shorter
            ' string read back as enabled.
            PRM = Left(PRM & New String("Y", 40), 40)
            PRP = Left(PRP & New String("Y", 40), 40)
            PFS = Left(PFS & New String("Y", 40), 40)
            ' The number field holds the current date as an eight-digit year-month-day integer.
            ServerRegisterCommit(LE_USER_REG_PROFILE_TAG1 & Trim(Code), _
                        CInt(Format(Now, "yyyyMMdd")), PRA, PRM, PRP, PFS, False, LS_SERVER_REG_COMMIT.IS_AUTO)
            'Add additional profile info for use logon names etc
            ServerRegisterCommit(LE_USER_REG_PROFILE_TAG2 & Trim(Code), 0, "", New String("Y", 40), "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO)
        End If
    End Sub

    Friend Sub UserProfileCommit()
        Dim I As Short
        Dim PRA As String = ""
        Dim PRM As String = ""
        Dim PRP As String = ""
        Dim PFS As String = ""

        On Error GoTo Catch_
        ' Both code and description are required; otherwise an error is raised and nothing is
        ' written.
        If Trim(CurUser.ProfileCode) = "" Or Trim(CurUser.ProfileDescription) = "" Then
            SystemError("UserProfileCommit", "Code or Description Blank ")
            Exit Sub
        End If
        For I = 1 To 139
            Select Case I
                Case Is <= 59
                    PRA = PRA & xif(CurUser.ProfileEnables(I), "Y", "N")
                Case Is <= 99
                    PRM = PRM & xif(CurUser.ProfileEnables(I), "Y", "N")
                Case Is <= 139
                    PRP = PRP & xif(CurUser.ProfileEnables(I), "Y", "N")
            End Select
        Next I
        ' Unlike the default path, the description is stored as given without translation.
        PRA = PRA & CurUser.ProfileDescription
        PRM = Left(PRM & New String("Y", 40), 40)
        PRP = Left(PRP & New String("Y", 40), 40)
        PFS = Left(PFS & New String("Y", 40), 40)
        ServerRegisterCommit(LE_USER_REG_PROFILE_TAG1 & Trim(CurUser.ProfileCode), _
                    CInt(Format(Now, "yyyyMMdd")), PRA, PRM, PRP, PFS, False, LS_SERVER_REG_COMMIT.IS_AUTO)
        ' The change is logged as a PRA state entry for the current user and profile before
        ' changes are flagged.
        UserSystemLoggingStateAdd("PRA", 0, CurUser.Code, CurUser.ProfileCode, "")
        UserChangesMade()
        Exit Sub
Catch_:
        ' Any runtime error in the commit becomes a warning naming the profile key.
        SystemWarning("UserProfileCommit", "Error " & Err.Number & " " & Err.Description & vbLf & "AGUSR-PF1-" & Trim(CurUser.ProfileCode))
    End Sub

    ''' <summary>
    ''' Builds the main mapping key from the product and profile codes, trimmed and joined by a
    ''' hyphen.
    ''' </summary>
    Friend Function UserProfileMappingKey(ByRef ProductCode As String, _
                                                       ByRef ProfileCode As String) As String
        Return LE_USER_REG_PROFILE_TAG2 & Trim(ProductCode) & "-" & Trim(ProfileCode)
    End Function

    ''' <summary>
    ''' The chunk number goes between the prefix and the product code without padding, so with no =
    ''' 3, product "AB" and profile "X" the key ends "3AB-X".
    ''' </summary>
    Friend Function UserProfileTableAccessUserCode(ByRef no As Short, _
                                                       ByRef ProductCode As String, _
                                                       ByRef ProfileCode As String) As String
        Return LE_USER_REG_PROFILE_TABLE_ACCESS_USER_CODE & no & Trim(ProductCode) & "-" & Trim(ProfileCode)
    End Function

    Friend Function UserProfileTableAccessInternalCode(ByRef no As Short, _
                                                        ByRef ProductCode As String, _
                                                        ByRef ProfileCode As String) As String
        Return LE_USER_REG_PROFILE_TABLE_ACCESS_INTERNAL_CODE & no & Trim(ProductCode) & "-" & Trim(ProfileCode)
    End Function

    Friend Function UserProfileTableAccessUserOptions(ByRef no As Short, _
                                                       ByRef ProductCode As String, _
                                                       ByRef ProfileCode As String) As String
        Return LE_USER_REG_PROFILE_TABLE_ACCESS_USER_OPTIONS & no & Trim(ProductCode) & "-" & Trim(ProfileCode)
    End Function

    ''' <summary>
    ''' Writes a profile mapping as several register records: the main record, the numbered
    ''' denied-table chunks for internal and user codes, and one options and limits record.
    ''' </summary>
    Friend Sub UserProfileMappingSet(ByRef ProductCode As String, _
                                                           ByRef ProfileCode As String, _
                                                           ByRef UserCode As String, _
                                                           ByRef UserName As String, _
                                                           ByRef SecurityEnabled As Boolean, _
                                                           ByRef AdditionalOther As String, _
                                                           ByRef AdditionalPassword As String, _
                                                           ByRef TablesDeniedAccessUserCode As String, _
                                                           ByRef TablesDeniedAccessInternalCode As String, _
                                                           ByRef UserOptions As String, _
                                                           ByRef TransLimit() As Integer)
        Dim lcV As String = ""
        Dim lcO As String = ""
        Dim lcC As String = ""
        Dim lcP As String = ""
        Dim I As Integer
        Dim J As Short

        ' The user code and name are stored with {2} and {3} markers, which UserProfileMappingGet
        ' uses to split them.
        lcV = UserCode & "{2}" & UserName & "{3}"
        lcO = AdditionalOther
        ' The CRC covers the profile, product, security flag, user, name and extra fields, and
        ' ":->" ends it so the reader can cut it off.
        lcC = UserProfileFentenoMappingCRC(ProfileCode, ProductCode, SecurityEnabled, UserCode, UserName, AdditionalOther, AdditionalPassword) & ":->"
        If AdditionalPassword <> "" Then
            lcP = SecretCode(AdditionalPassword)
        Else
            ' Forty "N" characters mean there is no additional password; the reader turns this
            ' back into an empty string.
            lcP = New String("N", 40)
        End If
        ServerRegisterCommit(UserProfileMappingKey(ProductCode, ProfileCode), _
                    CInt(SecurityEnabled), lcV, lcO, lcC, lcP, False, LS_SERVER_REG_COMMIT.IS_AUTO)
        lcV = ""
        I = 1 : J = 1
        ' Splits the list into 100-character chunks, each encoded and stored under keys numbered
        ' from 1. For a 250-character list, chunks 1-3 are written, J is stepped back to 3, and
        ' the empty record goes to key 4. At most eight chunks are written, so only the first 800
        ' characters are kept.
        Do
            If I > Len(TablesDeniedAccessInternalCode) Then
                J = J - 1
                Exit Do
            End If
            lcV = Mid(TablesDeniedAccessInternalCode, I, 100)
            If lcV = "" Then Exit Do
            ServerRegisterCommit(UserProfileTableAccessInternalCode(J, ProductCode, ProfileCode), _
                                        0, SecretCode(lcV), "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO)
            I = I + 100
            J = J + 1
        Loop While J <= 8
        ' The empty record after the last chunk is what stops the reader's loop, so earlier chunks
        ' from a longer list are not picked up.
        ServerRegisterCommit(UserProfileTableAccessInternalCode(J + 1, ProductCode, ProfileCode), _
                                        0, "", "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO)
        lcV = ""
        I = 1 : J = 1
        ' Same chunking as above, for the list of tables denied by user code.
        Do
            If I > Len(TablesDeniedAccessUserCode) Then
                J = J - 1
                Exit Do
            End If
            lcV = Mid(TablesDeniedAccessUserCode, I, 100)
            If lcV = "" Then Exit Do
            ServerRegisterCommit(UserProfileTableAccessUserCode(J, ProductCode, ProfileCode), _
                                        0, SecretCode(lcV), "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO)
            I = I + 100
            J = J + 1
        Loop While J <= 8
        ServerRegisterCommit(UserProfileTableAccessUserCode(J + 1, ProductCode, ProfileCode), _
                                        0, "", "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO)

        'Make sure we truncated
        lcV = Left(UserOptions & New String("X", 100), 100)
        lcO = ""
        ' Each of the five limits is written as eight digits, so 1500 becomes "00001500", giving a
        ' 40-character field.
        For J = 1 To 5
            lcO = lcO & Format(TransLimit(J), "00000000")
        Next J
        ServerRegisterCommit(UserProfileTableAccessUserOptions(1, ProductCode, ProfileCode), _
                                        0, lcV, lcO, "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO)

    End Sub

    ''' <summary>
    ''' Returns True when no mapping record exists, and False when one was read. All output values
    ''' are cleared first, so a missing mapping leaves them empty. The stored CRC is checked against
    ''' a fresh one built from the values that were read.
    ''' </summary>
    Friend Function UserProfileMappingGet(ByVal ProductCode As String, _
                                                           ByVal ProfileCode As String, _
                                                           ByRef UserCode As String, _
                                                           ByRef UserName As String, _
                                                           ByRef SecurityEnabled As Boolean, _
                                                           ByRef AdditionalOther As String, _
                                                           ByRef AdditionalPassword As String, _
                                                           ByRef TablesDeniedAccessUserCode As String, _
                                                           ByRef TablesDeniedAccessInternalCode As String, _
                                                           ByRef UserOptions As String, _
                                                           ByRef TransLimit() As Integer, _
                                                           ByRef InvalidCRC As Boolean) As Boolean
        Dim lcV As String
        Dim I As Short
        Dim cPos As Short

        UserCode = "" : UserName = "" : AdditionalOther = "" : AdditionalPassword = "" : SecurityEnabled = False
        TablesDeniedAccessUserCode = "" : TablesDeniedAccessInternalCode = "" : InvalidCRC = False
        If ec.Logging Then
            LogMessage("UserProfileMappingGet", "Product=" & ProductCode & " Profile=" & ProfileCode)
        End If
        If ServerRegisterFind(UserProfileMappingKey(ProductCode, ProfileCode), False) Then
            LogMessage("UserProfileMappingGet", "Not Found!!")
            UserProfileMappingGet = True
        Else
            UserProfileMappingGet = False
            lcV = Trim(curServerReg.Dtext1)
            ' A binary compare finds the exact "{2}" marker; if there is none, the whole field is
            ' taken as the user code.
            cPos = InStr(lcV, "{2}", CompareMethod.Binary)
            If cPos Then
                UserCode = Left(lcV, cPos - 1)
                UserName = Mid(lcV, cPos + Len("{2}"))
                cPos = InStr(UserName, "{3}", CompareMethod.Binary)
                If cPos Then
                    UserName = Left(UserName, cPos - 1)
                End If
            Else
                UserCode = lcV
            End If
            SecurityEnabled = curServerReg.Dlong <> 0
            AdditionalOther = RTrim(curServerReg.Dtext2)
            AdditionalPassword = RTrim(curServerReg.Dtext4)
            ' The "N" padding marks no password; any other value is decoded.
            If AdditionalPassword <> New String("N", 40) Then
                AdditionalPassword = SecretDecode(AdditionalPassword)
            Else
                AdditionalPassword = ""
            End If
            ' A Dtext3 of forty "Y" holds no CRC and counts as invalid, as does a value with no
            ' ":->" marker.
            If RTrim(curServerReg.Dtext3) <> New String("Y", 40) Then
                lcV = RTrim(curServerReg.Dtext3)
                cPos = InStr(lcV, ":->", CompareMethod.Binary)
                If cPos = 0 Then
                    InvalidCRC = True
                Else
                    lcV = Left(lcV, cPos - 1)
                    ' Only the text before ":->" is compared, so a change to any field covered by
                    ' the CRC makes the mapping invalid.
                    InvalidCRC = Not (lcV = UserProfileFentenoMappingCRC(ProfileCode, ProductCode, SecurityEnabled, UserCode, UserName, AdditionalOther, AdditionalPassword))
                End If
            Else
                InvalidCRC = True
            End If
            If InvalidCRC Then
                LogMessage("UserProfileMappingGet", "The profile " & ProfileCode & " product " & ProductCode & " is invalid or has been tampered with and should be deleted.")
                ' A failed check is also saved as a PWD state entry as well as in the message log.
                UserSystemLoggingStateAdd("PWD", 0, ProfileCode, "", "The profile " & ProfileCode & " product " & ProductCode & " is invalid or has been tampered with and should be deleted.")
            End If
        End If
        ' The denied lists are read even when the main record is missing. Reading stops at the
        ' first missing key or blank chunk, up to key 9, and each chunk is decoded and appended in
        ' order.
        For I = 1 To 9
            If ServerRegisterFind(UserProfileTableAccessInternalCode(I, ProductCode, ProfileCode)) Then Exit For
            If Trim(curServerReg.Dtext1) = "" Then Exit For
            TablesDeniedAccessInternalCode = TablesDeniedAccessInternalCode & SecretDecode(Trim(curServerReg.Dtext1))
        Next I
        For I = 1 To 9
            If ServerRegisterFind(UserProfileTableAccessUserCode(I, ProductCode, ProfileCode)) Then Exit For
            If Trim(curServerReg.Dtext1) = "" Then Exit For
            TablesDeniedAccessUserCode = TablesDeniedAccessUserCode & SecretDecode(Trim(curServerReg.Dtext1))
        Next I
        'Get user options
        If ServerRegisterFind(UserProfileTableAccessUserOptions(1, ProductCode, ProfileCode)) Then
            ' With no options record, the options become 100 "X" characters.
            curServerReg.Dtext1 = New String("X", 100)
        Else
            curServerReg.Dtext1 = curServerReg.Dtext1 & New String("X", 100)
        End If
        UserOptions = Left(curServerReg.Dtext1, 100)

        'Get trans limits
        lcV = curServerReg.Dtext2 & New String("0", 40)
        cPos = 1
        ' ReDim(5) gives indexes 0 to 5; only 1 to 5 are filled.
        If TransLimit Is Nothing Then ReDim TransLimit(5)
        For I = 1 To 5
            TransLimit(I) = ValCurrency(Mid(lcV, cPos, Len("00000000")))
            ' Negative results from ValCurrency are clamped to 0.
            If TransLimit(I) < 0 Then TransLimit(I) = 0
            cPos = cPos + Len("00000000")
        Next I

    End Function

    ''' <summary>
    ''' Sets flags 1-14 to disabled and 15-139 to enabled, creating the user's arrays first if the
    ''' flag array does not exist yet.
    ''' </summary>
    Friend Sub UserProfileDefaultFlags()
        Dim I As Short
        On Error GoTo Catch_
        If CurUser.ProfileEnables Is Nothing Then CurUser.Initialize()
        For I = 1 To 139
            CurUser.ProfileEnables(I) = xif(I < 15, False, True)
        Next I
        Exit Sub
Catch_:
        SystemWarning("UserProfileDefaultFlags", "Error " & Err.Number & " " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a profile's flags and description into CurUser. It returns True when the code is blank
    ''' or not found, unless SetToDefaultProfileIfNotFound is set; then the guest code is used with
    ''' default flags and the result is False.
    ''' </summary>
    Friend Function UserProfileFind(ByVal Code As String, _
                                             ByVal SetToDefaultProfileIfNotFound As Boolean) As Boolean
        Dim I As Integer
        ' Flags are reset first, so the guest fallback and the not-found paths keep the defaults.
        UserProfileDefaultFlags()
        If Code.Trim = "" Then
            LogMessage("ERROR", "UserProfileFind Code is Blank")
            If SetToDefaultProfileIfNotFound Then
                CurUser.ProfileCode = LE_USER_PROFILE_CODE_GUEST
                UserProfileFind = False
            Else
                UserProfileFind = True
            End If
            Exit Function
        End If
        UserProfileFind = False
        If ServerRegisterFind(LE_USER_REG_PROFILE_TAG1 & Code.Trim) Then
            LogMessage("WARNING", "UserProfileFind Code not found " & Code)
            If SetToDefaultProfileIfNotFound Then
                CurUser.ProfileCode = LE_USER_PROFILE_CODE_GUEST
                UserProfileFind = False
            Else
                UserProfileFind = True
            End If
            Exit Function
        End If
        'Apply flags
        CurUser.ProfileCode = RTrim(Mid(curServerReg.KeyID, Len("AGUSR-PF1-#")))
        ' A first field shorter than 59 cannot hold all its flags, so defaults are used instead.
        If Len(curServerReg.Dtext1) < 59 Then
            For I = 1 To 139
                CurUser.ProfileEnables(I) = xif(I < 15, False, True)
            Next I
        Else
            For I = 1 To 59
                CurUser.ProfileEnables(I) = IsYes(Mid(curServerReg.Dtext1, I, 1))
            Next I
            For I = 60 To 99
                CurUser.ProfileEnables(I) = IsYes(Mid(curServerReg.Dtext2, I - 59, 1))
            Next I
            For I = 100 To 139
                CurUser.ProfileEnables(I) = IsYes(Mid(curServerReg.Dtext3, I - 99, 1))
            Next I
        End If
        ' A first field of exactly 59 characters has flags but no description, so it gets "??" and
        ' a corruption warning.
        If Len(curServerReg.Dtext1) < 60 Then
            CurUser.ProfileDescription = "??"
            SystemWarning("UserProfileFind", "Corrupt flags Key=" & Code)
        Else
            CurUser.ProfileDescription = RTrim(Mid(curServerReg.Dtext1, 60))
        End If
    End Function
#End Region

#Region "USER REMOTE SECURITY"
    Friend Function UserRemoteSecKey(ByRef UserName As String) As String
        ' The key is limited to 80 characters after the prefix and the trimmed name are joined.
        Return UniCodeStringLimitLength(LE_USER_REG_REMOTE_SEC & Trim(UserName), 80)
    End Function

    Friend Function UserRemoteSecGroupKey(ByRef Group As String) As String
        Return UniCodeStringLimitLength(LE_USER_REG_REMOTE_SEC_GROUP & Trim(Group), 80)
    End Function

    ''' <summary>
    ''' Returns True for a blank name or a missing record; otherwise it copies the found record into
    ''' CurUser.RemoteSecurity and returns False. The reader passed in is handed to
    ''' ServerRegisterFind.
    ''' </summary>
    Friend Function UserRemoteSecFind(ByRef UserName As String, ByRef lcDR As IDataReader) As Boolean
        If Trim(UserName) = "" Then
            LogMessage("ERROR", "UserRemoteSecFind Code is Blank")
            Return True
        End If
        UserRemoteSecFind = False
        If ServerRegisterFind(UserRemoteSecKey(UserName), False, "", False, lcDR, True) Then
            LogMessage("ERROR", "UserRemoteSecFind Code not found " & UserName)
            Return True
        End If
        UserRemoteSecTransfer()
    End Function

    Friend Sub UserRemoteSecTransfer()
        Dim I As Short
        ' The decoded first field holds the name and optional password joined by "{Pwd}".
        CurUser.RemoteSecurity.Name = SecretDecode(curServerReg.Dtext1)
        CurUser.RemoteSecurity.UserGroup = RTrim(curServerReg.Dtext2)
        I = InStr(CurUser.RemoteSecurity.Name, "{Pwd}")
        If I = 0 Then
            CurUser.RemoteSecurity.Password = ""
        Else
            ' Len("{Ps}x") is 5, the same as Len("{Pwd}"), so the password starts right after the
            ' marker: "svc{Pwd}k1" gives name "svc" and password "k1".
            CurUser.RemoteSecurity.Password = Mid(CurUser.RemoteSecurity.Name, I + Len("{Ps}x"))
            CurUser.RemoteSecurity.Name = Left(CurUser.RemoteSecurity.Name, I - 1)
        End If
    End Sub

    Friend Function UserRemoteSecGroupFind(ByRef Group As String, ByRef lcDR As IDataReader) As Boolean
        If Trim(Group) = "" Then
            ' A blank group looks up the bare group prefix with "*" appended instead of an exact
            ' key.
            If ServerRegisterFind(UserRemoteSecGroupKey(Group) & "*", False, "", False, lcDR, True) Then
                LogMessage("ERROR", "UserRemoteSecGroupFind Code not found " & Group)
                Return True
            End If
        Else
            If ServerRegisterFind(UserRemoteSecGroupKey(Group), False, "", False, lcDR, True) Then
                LogMessage("ERROR", "UserRemoteSecGroupFind Code not found " & Group)
                Return True
            End If
        End If
        ' Reached only when a record was found; the function then returns its default of False.
        UserRemoteSecGroupTransfer()

    End Function

    Friend Sub UserRemoteSecGroupTransfer()
        ' The group code is the part of the key after the group prefix.
        CurUser.RemoteSecurityGroup.Code = Mid(curServerReg.KeyID, Len(LE_USER_REG_REMOTE_SEC_GROUP) + 1)
        CurUser.RemoteSecurityGroup.Description = RTrim(curServerReg.Dtext1)
        ' Administrator rights are granted only when the trimmed fourth field is exactly "A".
        CurUser.RemoteSecurityGroup.AdministratorRights = (Trim(curServerReg.Dtext4) = "A")
    End Sub


#End Region

    ''' <summary>
    ''' Returns the engine setting that decides whether each application session takes one user
    ''' count.
    ''' </summary>
    Public Function UserTakesOneCountPerAppSession() As Boolean
        If ec.AppAlwaysTakesOneUserCount Then Return True
        Return False
    End Function

End Class

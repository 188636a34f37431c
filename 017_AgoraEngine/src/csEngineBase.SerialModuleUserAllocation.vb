' Loads a product module's licence details from the server register into the per-connection module
' record in curcon, and keeps the register entries that record which users are allocated to a
' module and application. Each successful ServerRegisterFind leaves its record in curServerReg,
' and the lines after it read from there, so a find and its reads must stay together. Allocation
' keys put the user code after a colon. SerialModuleUserAllocationKeyGetUser recovers that user
' code. Save writes each allocation with one shared modified stamp and a checksum over key and
' stamp. Load deletes records whose checksum or stamp disagrees, and Adjust runs Load and then
' Save to cut the list down to a new maximum.
Option Explicit On

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Loads module details into the internal structure.
    ''' </summary>
    ''' <param name="ModuleIndex"></param>
    ''' <returns>False if the module is valid to use</returns>
    ''' <remarks></remarks>
    Friend Function SerialModuleDetailsLoad(ByRef ConIndex As Short, ByRef ModuleIndex As Short) As Boolean
        ' The function returns True only when the first register key is missing. The offline exit,
        ' a full load and any caught exception all end with the default False.
        Try

            Dim A As Short
            Dim B As Short
            Dim R1 As String
            Dim R3 As String
            Dim TempString As String
            Dim ThisConIndex As Integer = ConIndex
            Dim ThisModuleIndex As Integer = ModuleIndex
            ' The module record is reset before any lookup, so a missing register record leaves
            ' these blanks and the 15-day warning default in place.
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).Initialize()
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).WarningNoOfDays = 15
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).SerialKey = ""
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).Licensee = ""
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).LicenseeNo = ""
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).SoftwareSupplier = ""
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AccessDenied = False
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AccessDeniedToUser = False
            If ec.Logging Then
                LogMessage("SerialModuleDetailsLoad", "Product=" & curcon.Item(ConIndex).ProductCode & " ModuleIndex=" & ModuleIndex)
            End If
            ' Offline products stop here after the reset and never read the register.
            If curcon.Item(ConIndex).ProductFlags(EnumProductFlags.IsOffLine) Then
                SerialModuleDetailsLoad = False
                Exit Function
            End If
            ' A True result from ServerRegisterFind means the key was not found.
            If ServerRegisterFind(SerialModuleDetailsKey(ConIndex, ModuleIndex, 1), False, "", False, Nothing, False) Then
                If ec.Logging Then
                    LogMessage("", "key not found!!" & SerialModuleDetailsKey(ConIndex, ModuleIndex, 1))
                End If
                SerialModuleDetailsLoad = True
                Exit Function
            End If
            With curcon.Item(ConIndex)
                ' Serial.Id comes from the first record's Dlong. The allocation key functions
                ' later use it to choose between their two key formats.
                .Serial.Id = curServerReg.Dlong
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).Licensee = RTrim$(curServerReg.Dtext1)
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).ExpiryDate = ConvDateAllLanguages(curServerReg.Dtext2)
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).SerialKey = RTrim$(curServerReg.Dtext3)
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AuthorProductRegistration = RTrim$(curServerReg.Dtext4)
            End With

            If ec.Logging Then
                LogMessage("SerialModuleDetailsLoad", "Start " & curcon.Item(ConIndex).ProductCode)
            End If
            ' 2nd we are to sub modules
            If ServerRegisterFind(SerialModuleDetailsKey(ConIndex, ModuleIndex, 2), False, "", False, Nothing, False) Then
                LogMessage("", "key not found!!" & SerialModuleDetailsKey(ConIndex, ModuleIndex, 2))
            Else
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).SoftwareSupplier = RTrim$(curServerReg.Dtext1)
                ' A zero or negative day count falls back to 15.
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).WarningNoOfDays = xif(curServerReg.Dlong < 1, 15, curServerReg.Dlong)

                ' The flag text is padded with 40 "N" characters, so positions past its end read
                ' as disabled. For example, "yny" enables sub-modules 1 and 3 and disables 2 and 4
                ' to 40. Only "Y" (after uppercasing) counts as enabled.
                R1 = UCase$(Trim$(curServerReg.Dtext2) & StrDup(40, "N"))
                For A = 1 To 40


                    curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).SubModuleEnabled(A) = xif(Mid$(R1, A, 1) = "Y", True, False)

                Next A
            End If

            '-- User Max
            If ServerRegisterFind(SerialModuleDetailsKey(ConIndex, ModuleIndex, 3), False, "", False, Nothing, False) Then
                LogMessage("", "key not found!!" & SerialModuleDetailsKey(ConIndex, ModuleIndex, 3))
            Else
                ' The text holds 20 fixed five-character fields, and the 100 padding zeros cover
                ' all of them even when the text is empty. Field A starts at character 1+(A-1)*5,
                ' so "0001000025" gives UserMax(1)=10, UserMax(2)=25 and zero for the rest.
                R3 = curServerReg.Dtext1 & StrDup(100, "0")
                For A = 1 To 20

                    curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).UserMax(A) = ValCurrency(Mid$(R3, 1 + (A - 1) * 5, 5))
                Next A


            End If
            ' 3rd we are to Licensee No
            If ServerRegisterFind(SerialModuleDetailsKey(ConIndex, ModuleIndex, 4), False, "", False, Nothing, False) Then
                LogMessage("", "key not found!!" & SerialModuleDetailsKey(ConIndex, ModuleIndex, 4))
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).LicenseeNo = ""
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).BrandID = 0
            Else
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).LicenseeNo = Trim$(curServerReg.Dtext2)
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).BrandID = curServerReg.Dlong

                ' concurrent mode is enabled by adding {CC} to the registration
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).UserConcurrentMode = Not (InStr(curServerReg.Dtext4, "{CC}") = 0)
                ' A module whose Attributes contain {UserPooled}, matched without regard to case,
                ' is always concurrent. Otherwise concurrent mode depends on a case-sensitive
                ' "{CC}" in Dtext4.
                If InStr(UCase(curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).Attributes), UCase("{UserPooled}")) Then
                    curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).UserConcurrentMode = True
                Else
                    curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).UserConcurrentMode = Not (InStr(curServerReg.Dtext4, "{CC}") = 0)
                End If
            End If
            ' 4th we are to application expiry date
            For A = 1 To 20
                ' DateTime.FromOADate(0) (30 December 1899) serves as the "no date" value. All 20
                ' slots are cleared first, so a missing fifth record leaves no expiry dates.
                curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AppExpiryDate(A) = DateTime.FromOADate(0)
            Next


            If ServerRegisterFind(SerialModuleDetailsKey(ConIndex, ModuleIndex, 5), False, "", False, Nothing, False) Then
                LogMessage("", "key not found!!" & SerialModuleDetailsKey(ConIndex, ModuleIndex, 5))
            Else
                TempString = ""
                ' Dates are eight-character yyyyMMdd slots. Dtext1 supplies up to 10 slots (80
                ' characters) and each later text up to 5 (40 characters), each padded with zeros
                ' to full width. Only texts that begin with two digits, as tested by Like "##*",
                ' are appended.
                B = 10 * Len("yyyyMMdd")
                If curServerReg.Dtext1 Like "##*" Then
                    TempString = TempString & Left$(curServerReg.Dtext1 & StrDup(100, "0"), B)
                Else
                    curServerReg.Dtext1 = StrDup(B, "0")
                End If
                B = 5 * Len("yyyyMMdd")
                If curServerReg.Dtext2 Like "##*" Then
                    TempString = TempString & Left$(curServerReg.Dtext2 & StrDup(100, "0"), B)
                Else
                    curServerReg.Dtext2 = StrDup(B, "0")
                End If
                B = 5 * Len("yyyyMMdd")
                If curServerReg.Dtext3 Like "##*" Then
                    TempString = TempString & Left$(curServerReg.Dtext3 & StrDup(100, "0"), B)
                Else
                    curServerReg.Dtext3 = StrDup(B, "0")
                End If
                B = 5 * Len("yyyyMMdd")
                If curServerReg.Dtext4 Like "##*" Then
                    TempString = TempString & Left$(curServerReg.Dtext3 & StrDup(100, "0"), B)
                End If


                For A = 1 To 20
                    Dim D As String
                    ' Slot A begins at character 1+(A-1)*8; for example, slot 3 reads characters
                    ' 17 to 24.
                    D = Mid$(TempString, 1 + (A - 1) * Len("yyyyMMdd"), Len("yyyyMMdd"))
                    ' An all-zero slot, such as one produced by the padding, keeps the no-date
                    ' value.
                    If D = "00000000" Then
                        curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AppExpiryDate(A) = DateTime.FromOADate(0)

                    Else
                        curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AppExpiryDate(A) =
                            ConvertDateString(D)
                        ' Parsed dates on or before 1 January 1900 are also treated as no date.
                        If curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AppExpiryDate(A) <= CDate("1900-01-01") Then
                            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AppExpiryDate(A) = DateTime.FromOADate(0)
                        End If
                    End If
                Next A
            End If

            ' When the first record carries the too-long tag instead of the author registration,
            ' the real value is read from the sixth key. If that key is missing, the value becomes
            ' "??".
            If curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AuthorProductRegistration =
                LS_SERIAL_AUTHOR_PRODUCT_REG_TOO_LONG_TAG Then
                If ServerRegisterFind(SerialModuleDetailsKey(ConIndex, ModuleIndex, 6), False, "", False, Nothing,
                                      False) Then
                    LogMessage("", "key not found!!" & SerialModuleDetailsKey(ConIndex, ModuleIndex, 6))
                    curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AuthorProductRegistration = "??"
                Else
                    curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AuthorProductRegistration =
                        RTrim$(curServerReg.Dtext1)
                End If
            End If

            ' These status flags are cleared only after a full load; the early exits leave them as
            ' the reset at the top set them.
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).SerialKeyInvalid = False
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).Expired = False
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).ExpiresSoon = False
            curcon.Item(ThisConIndex).Serial.Modules.Item(ThisModuleIndex).AccessDenied = False


        Catch ex As Exception
            ' The exception is reported under the executing assembly's name, and the function then
            ' returns False.
            SystemWarning(System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, ex.Message)

        End Try
    End Function


    ''' <summary>
    ''' Finds the KEY to be used to search
    ''' </summary>
    ''' <param name="ProductCode">The Product Code to find</param>
    ''' <param name="SerialID">If supplied then all users allocated of the </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SerialModuleUserAllocationKeyLike(ByVal ProductCode As String, ByVal SerialID As Long) As String
        ' The function builds a Like pattern matching allocation keys. With SerialID 0, "LS-" and
        ' then every "-" are removed from the product code, so "LS-AB-12" gives the tag followed
        ' by "AB12<*". Otherwise SerialID 42 gives the tag followed by "0042-*".
        If SerialID = 0 Then
            Dim TempProductCode = ProductCode
            TempProductCode = Replace(TempProductCode, "LS-", "")
            TempProductCode = Replace(TempProductCode, "-", "")
            SerialModuleUserAllocationKeyLike = LE_SERIAL_REG_USER_ALLOC_TAG & TempProductCode & "<*"
        Else
            Return LE_SERIAL_REG_USER_ALLOC_TAG & Format$(SerialID, "0000") & "-*"
        End If
    End Function

    Friend Function SerialModuleUserAllocationKey(ByVal ProductCode As String, ByVal SerialID As Integer, ByVal ModuleId As Short, ByVal Application As LS_APPLICATION, ByVal Segment As Short, ByVal UserCode As String) As String

        ' The two key formats mirror SerialModuleUserAllocationKeyLike. The module id appears only
        ' in the serial-based format. For product "LS-AB-12", application 3, segment 0 and user
        ' "JOE", the key is the tag followed by "AB12<030:JOE"; with serial 42 and module 7 it
        ' becomes the tag followed by "0042-007-030:JOE".
        If SerialID = 0 Then
            Dim TempProductCode = ProductCode
            TempProductCode = Replace(TempProductCode, "LS-", "")
            TempProductCode = Replace(TempProductCode, "-", "")

            SerialModuleUserAllocationKey = LE_SERIAL_REG_USER_ALLOC_TAG & TempProductCode & "<" & Format(CInt(Application), "00") & Format(Segment, "0") & ":" & UserCode
        Else
            Return LE_SERIAL_REG_USER_ALLOC_TAG & Format$(SerialID, "0000") & "-" & Format$(ModuleId, "000") & "-" & Format(CInt(Application), "00") & Format(Segment, "0") & ":" & UserCode
        End If

    End Function

    Friend Function SerialModuleUserAllocationKeyGetUser(ByVal Key As String) As String
        ' The user code is everything after the first colon, trimmed. InStr returns 0 when there
        ' is no colon, in which case the function returns "!" and logs an error.
        Dim Found = InStr(Key, ":")
        If Found Then
            Return Trim$(Mid$(Key, Found + 1))
        Else
            SerialModuleUserAllocationKeyGetUser = "!"
            LogMessage("ERROR", "SerialModuleUserAllocationKeyGetUser Invalid key " & Key)
        End If
    End Function


    ''' <summary>
    ''' UserList is 1-based and read from index 1 to UserCount. Register entries for this module and
    ''' application whose user is not in that range are deleted, and every non-blank listed user is
    ''' then rewritten under one new stamp. A negative UserCount is corrected to 0 through the ByRef
    ''' parameter, which deletes every existing allocation.
    ''' </summary>
    Friend Sub SerialModuleUserAllocationSave(ByRef ConIndex As Short, ByRef ModuleIndex As Short, ByRef AppID As LS_APPLICATION, ByRef UserList() As String, ByRef UserCount As Integer)
        Dim NewKey = ""
        Dim UserFound As Integer
        Dim KeysToDelete(0) As String
        Dim Found As Boolean
        Dim rst As IDataReader = Nothing
        Dim ModifiedDate As Integer
        Dim DeleteCount As Integer


        On Error GoTo ErrorHandler
        If UserCount < 0 Then
            SystemWarning("SerialModuleUserAllocationSave", "UserCount<0")
            UserCount = 0
        End If

        With curcon.Item(ConIndex)
            ' ModuleIndex is 1-based, so 0 and values above Count are rejected.
            If ModuleIndex = 0 Or ModuleIndex > .Serial.Modules.Count Then
                SystemWarning("SerialModuleUserAllocationSave", "Invalid ModuleIndex " & ModuleIndex)
                Exit Sub
            End If
            ' The user part "*" turns the key into a pattern covering every user allocated to this
            ' module and application.
            NewKey = SerialModuleUserAllocationKey(.ProductCode, .Serial.Id, .Serial.Modules.Item(ModuleIndex).ModuleId, AppID, 0, "*")

            ServerRegisterFind(NewKey, False, "", False, rst, True)
            Do While Not ServerRegisterEof(rst)
                Found = False

                ' Users are matched without regard to case, and the loop checks the whole list
                ' rather than stopping at the first match.
                For UserFound = 1 To UserCount
                    If UCase$(UserList(UserFound)) =
                        UCase$(SerialModuleUserAllocationKeyGetUser(curServerReg.KeyID)) Then
                        Found = True
                    End If
                Next

                If Not Found Then
                    DeleteCount = DeleteCount + 1
                    ' KeysToDelete is 1-based and grows by one for each unmatched key. Deletions
                    ' wait until the reader has been walked.
                    ReDim Preserve KeysToDelete(DeleteCount)

                    KeysToDelete(DeleteCount) = curServerReg.KeyID
                End If

                ServerRegisterMoveNext(rst)
            Loop

            For UserFound = 1 To DeleteCount
                ServerRegisterDelete(KeysToDelete(UserFound), False)
            Next


            ' The stamp is month, day, hour, minute and second read as one number. For example, 3
            ' July 14:05:09 gives "0703140509", or 703140509. The largest value, 1231235959, still
            ' fits in an Integer.
            ModifiedDate = Val(Format$(Now, "MMddHHmmss"))
            For UserFound = 1 To UserCount
                ' This stops a UserCount larger than the array from reading past its last element.
                If UserFound > UBound(UserList) Then Exit For
                ' Blank user names are skipped and get no record.
                If Trim(UserList(UserFound)) = "" Then
                Else
                    NewKey = SerialModuleUserAllocationKey(.ProductCode, .Serial.Id,
                                                           .Serial.Modules.Item(ModuleIndex).ModuleId, AppID, 0,
                                                           UserList(UserFound))


                    ' SerialModuleUserAllocationLoad reads the stamp back from Dlong and the
                    ' checksum from Dtext4, so these argument positions must stay in line with
                    ' that.
                    ServerRegisterCommit(NewKey, ModifiedDate, "", UserList(UserFound),
                                         .Serial.Modules.Item(ModuleIndex).SerialKey,
                                         SerialModuleUserAllocationCheckSum(NewKey, ModifiedDate), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
                End If
            Next UserFound
        End With 'curcon.item(ConIndex)

        Exit Sub
ErrorHandler:
        ' Any error ends the save with a warning. Deletions already done are not undone.
        SystemWarning("SerialModuleUserAllocationSave", "Error " & Err.Number & " " & Err.Description)
    End Sub

    ''' <summary>
    ''' The checksum joins four SecretAccessKey results, taken from the whole key, its first 10
    ''' characters, its last 10 characters followed by the stamp, and the stamp alone. Load
    ''' recomputes it to tie each record to its own key and stamp.
    ''' </summary>
    Friend Function SerialModuleUserAllocationCheckSum(ByRef BaseKey As String, ByRef ModifiedDate As Integer) As String
        Dim S3 As String
        Dim S4 As String
        Dim S2 As String

        S3 = SecretAccessKey(BaseKey)


        S4 = SecretAccessKey(Left$(BaseKey, 10))
        S2 = SecretAccessKey(Right$(BaseKey, 10) & ModifiedDate)

        SerialModuleUserAllocationCheckSum = S3 & S4 & S2 & SecretAccessKey(CStr(ModifiedDate))

    End Function


    ''' <summary>
    ''' The function keeps the first NewMaxUserCount users in load order and deletes the rest. For
    ''' example, with 5 users and a new maximum of 3, users 4 and 5 are removed and 1 to 3 are
    ''' rewritten with a fresh stamp. An equal count is rewritten too, but nothing happens when no
    ''' users load or the count is below the maximum.
    ''' </summary>
    Friend Sub SerialModuleUserAllocationAdjust(ByRef ConIndex As Short, ByRef ModuleIndex As Short, ByRef AppID As LS_APPLICATION, ByRef NewMaxUserCount As Integer)
        Dim UserCount As Integer
        Dim UserList(0) As String
        SerialModuleUserAllocationLoad(ConIndex, ModuleIndex, AppID, UserList, UserCount)
        LogMessage("SerialModuleUserAllocationAdjust", "UserCount=" & UserCount & " NewMaxUserCount=" & NewMaxUserCount)

        If UserCount = 0 Or UserCount < NewMaxUserCount Then Exit Sub
        SerialModuleUserAllocationSave(ConIndex, ModuleIndex, AppID, UserList, NewMaxUserCount)
    End Sub

    ''' <summary>
    ''' UserCount is reset to 0 and UserList is filled from index 1 with the user codes of valid
    ''' records. Records that fail validation are deleted after the reader is exhausted.
    ''' </summary>
    Friend Sub SerialModuleUserAllocationLoad(ByRef ConIndex As Short, ByRef ModuleIndex As Short, ByRef AppID As LS_APPLICATION, ByRef UserList() As String, ByRef UserCount As Integer)
        Dim Key As String
        Dim GroupModifiedDate As Integer
        Dim Others(0) As String
        Dim OtherCount As Short
        Dim i As Short
        Dim rst As IDataReader = Nothing
        Dim ModifiedDate As Integer


        UserCount = 0
        With curcon.Item(ConIndex)
            If ModuleIndex = 0 Or ModuleIndex > .Serial.Modules.Count Then
                SystemWarning("SerialModuleUserAllocationLoad", "Invalid ModuleIndex " & ModuleIndex)
                Exit Sub
            End If
            Key = SerialModuleUserAllocationKey(.ProductCode, .Serial.Id, .Serial.Modules.Item(ModuleIndex).ModuleId, AppID, 0, "*")

            ServerRegisterFind(Key, False, "", False, rst, True)
            Do While Not ServerRegisterEof(rst)
                Key = curServerReg.KeyID
                ModifiedDate = curServerReg.Dlong
                ' A GroupModifiedDate of 0 means "not yet set", so the first record's stamp
                ' becomes the group stamp. SerialModuleUserAllocationSave writes one stamp per
                ' call, so its records agree.
                If GroupModifiedDate = 0 Then
                    GroupModifiedDate = ModifiedDate
                End If
                ' A record is rejected when its stored checksum differs from the recomputed one,
                ' or when its stamp differs from the group stamp.
                If Not (SerialModuleUserAllocationCheckSum(Key, ModifiedDate) = curServerReg.Dtext4) _
                    Or Not (GroupModifiedDate = ModifiedDate) Then

                    LogMessage("WARNING",
                               "SerialModuleUserAllocationLoad Invalid record on allocated user " & curServerReg.KeyID & vbLf & "GroupDate=" &
                               GroupModifiedDate & " Date=" & ModifiedDate & vbLf &
                               "Will clean from system")
                    OtherCount = OtherCount + 1
                    ReDim Preserve Others(OtherCount)
                    Others(OtherCount) = Key

                Else

                    UserCount = UserCount + 1
                    ' The caller's array is resized by one for each valid record, and index 0 is
                    ' left unused.
                    ReDim Preserve UserList(UserCount)
                    UserList(UserCount) = SerialModuleUserAllocationKeyGetUser(Key)


                End If
                ServerRegisterMoveNext(rst)
            Loop
            ' Rejected keys are deleted only after the loop, once the reader has been fully read.
            For i = 1 To OtherCount
                ServerRegisterDelete(Others(i), False)
            Next


        End With 'curcon.item(ConIndex)
    End Sub
End Class

' Stores security views in the server register and turns them into per-user bit masks; it also
' does small Windows registry and ODBC DSN lookups. SecViewCommit writes one view as three kinds
' of row: a header row, chunk rows holding a separator-joined list of profile and user codes, and
' a terminator row. SecViewFind reads all such rows back into the shared curSecView, rejoins the
' chunks, and seeds an administrator-only view when none exist. SecViewBitMaskForCurrentUserGet
' turns curSecView into a mask for CurUser, which SecViewBitMaskAccessGranted and
' SecViewActiveColumnsGet then use. The registry, DSN and SecViewFind results read True for not
' found or failed, and False for success.
Imports Microsoft.Win32
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    ''' <summary>
    ''' Holds a count and a fixed 31-slot string array (indices 0 to 30). Initialize must run before
    ''' Item is used, because the attribute alone leaves a structure's array as Nothing.
    ''' </summary>
    Private Structure LE_DICT_PARMS_STRUCT
        Dim Count As Short
        <VBFixedArray(30)> Dim Item() As String
        Public Sub Initialize()
            ReDim Item(30)
        End Sub
    End Structure


#Region "Security view types for modal"
    Partial Public Structure LS_TREE_NODE_SECMASK
        ''' <summary>
        ''' SecMask is declared as indices 0 to 9, the same shape as the masks built by
        ''' SecViewBitMaskForCurrentUserGet, where element 0 is never set for a valid position.
        ''' </summary>
        <VBFixedArray(9)> Public SecMask() As Integer
        Public SecMode As LS_TREE_NODE_SECMASK_MODES
    End Structure


#End Region

#Region "Security view"

    ''' <summary>
    ''' set indicated bit in bit mask
    ''' </summary>
    Friend Sub SecViewMakeBitMask(ByRef BitMask() As Integer, ByRef BitPosition As Short)
        Dim IndexInBitMask As Short

        Dim BitIsThisInIndex As Short
        ' no testing
        IndexInBitMask = Fix((BitPosition - 1) / 32) + 1
        BitIsThisInIndex = BitPosition - (IndexInBitMask - 1) * 32
        ' Positions are 1-based and packed 32 per element, starting at element 1. Position 40
        ' gives element Fix(39/32)+1 = 2 and bit 40-32 = 8, so element 2 is ORed with 2^7 = 128.
        ' Bit 32 of each block is refused because 2^31 does not fit a signed Integer, so positions
        ' 32, 64 and so on are never set. Positions of 0 or below give a bit below 1 and only
        ' warn. With masks dimensioned to 9, positions must stay at 288 or below.
        Select Case True
            Case BitIsThisInIndex = 1
                BitMask(IndexInBitMask) = BitMask(IndexInBitMask) Or 1
            Case BitIsThisInIndex >= 32 Or BitIsThisInIndex < 1
                SystemWarning("oSecurityView.SecViewMakeBitMask", "Invalid BitPosition " & BitIsThisInIndex & vbLf & "Don't allow bit position " & 32 & " as this will cause a overflow as this is a signed long int")
            Case Else
                BitMask(IndexInBitMask) = BitMask(IndexInBitMask) Or 2 ^ (BitIsThisInIndex - 1)
        End Select
    End Sub

    ''' <summary>
    '''  tests indicated bit in bit mask
    ''' </summary>
    Friend Function SecViewMakeBitMaskIsSet(ByRef BitMask() As Integer, ByRef BitPosition As Short) As Boolean
        Dim IndexInBitMask As Short

        Dim BitIsThisInIndex As Short
        ' no testing
        IndexInBitMask = Fix((BitPosition - 1) / 32) + 1
        BitIsThisInIndex = BitPosition - (IndexInBitMask - 1) * 32
        ' Uses the same element and bit split as SecViewMakeBitMask, so a position is tested where
        ' it was set. A refused position only warns, and the function then returns False.
        Select Case True
            Case BitIsThisInIndex = 1
                SecViewMakeBitMaskIsSet = (BitMask(IndexInBitMask) And 1) <> 0
            Case BitIsThisInIndex >= 32 Or BitIsThisInIndex < 1
                SystemWarning("oSecurityView.SecViewMakeBitMask", "Invalid BitPosition " & BitIsThisInIndex & vbLf & "Don't allow bit position " & 32 & " as this will cause a overflow as this is a signed long int")
            Case Else
                SecViewMakeBitMaskIsSet = (BitMask(IndexInBitMask) And 2 ^ (BitIsThisInIndex - 1)) <> 0
        End Select
    End Function

    ''' <summary>
    ''' Formats key for sec view
    ''' </summary>
    Friend Function SecViewKey(ByRef BitPosition As Short, ByRef Index As Short)
        ' BitPosition -1 gives a wildcard over every security view row, and Index -1 a wildcard
        ' over all rows of one position. Otherwise the key names a single row: position 5, index 3
        ' yields the prefix followed by 0005-003. Zero padding keeps the text order of keys equal
        ' to numeric order.
        If BitPosition = -1 Then
            SecViewKey = LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG & "*"
        ElseIf Index = -1 Then
            SecViewKey = LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG & Format(BitPosition, "0000") & "*"
        Else
            SecViewKey = LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG & Format(BitPosition, "0000") & "-" & Format(Index, "000")
        End If
    End Function
    ''' <summary>
    ''' extracts key bit position from bit struct key
    ''' </summary>
    Friend Function SecViewKeyGetBitPosition(ByRef Key As String) As Short
        On Error Resume Next
        ' Len of the prefix plus one character is the 1-based start of the first character after
        ' the prefix. For a key ending in 0012-001 the four characters read are 0012, and Val
        ' gives 12. Any error leaves the result 0.
        SecViewKeyGetBitPosition = Val(Mid(Key, Len(LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG & "#"), 4))
    End Function


    ''' <summary>
    ''' find all secs
    ''' </summary>

    Friend Function SecViewFind(ByRef SpecificBitPosition As Short) As Boolean

        Dim lCurBitPosistion As Short

        Dim InValueBuffer As String = ""
        Dim I As Short
        Dim Reader As IDataReader
        Dim arUsers() As String

        Dim x() As String = New String(0) {""}
        ' Guards the self-seeding path below so it runs at most once per call and cannot loop
        ' forever through LRestart.
        Dim WarningOnNoFind As Boolean

        Reader = Nothing
        On Error GoTo ErrorHandler
LRestart:
        ' Each pass rebuilds the shared curSecView from scratch. Current starts at 1, so the later
        ' Current > Count test is True only when no view was read.
        curSecView = New LS_SERCURITY_VIEW_STRUCT
        curSecView.Current = 1

        curSecView.UsedBitPositions = ""
        ' Rows are used in the order the reader returns them. Each view is expected as a header
        ' row, then chunk rows, then a terminator, as SecViewCommit writes them, and the Dlong
        ' value tells the three apart.
        ServerRegisterFind(SecViewKey(-1, -1), False, "", False, Reader, True)
        Do While Not ServerRegisterEof(Reader)
            Select Case curServerReg.Dlong
                ' Dlong above zero marks a header row, where SecViewCommit stores the commit date.
                ' It opens a new item, takes the description and the position parsed from the key,
                ' and clears the chunk buffer. It also records the position as {n} in
                ' UsedBitPositions and in MaxBitPosition.
                Case Is > 0
                    curSecView.Count = curSecView.Count + 1
                    ReDim Preserve curSecView.Item(curSecView.Count)

                    lCurBitPosistion = SecViewKeyGetBitPosition(curServerReg.KeyID)
                    With curSecView.Item(curSecView.Count)
                        .Description = curServerReg.Dtext1
                        .BitPosition = lCurBitPosistion
                        InValueBuffer = ""
                        curSecView.UsedBitPositions = curSecView.UsedBitPositions & "{" & lCurBitPosistion & "}"
                        If curSecView.MaxBitPosition < lCurBitPosistion Then
                            curSecView.MaxBitPosition = lCurBitPosistion
                        End If

                    End With

                Case Is = 0
                    ' Dlong 0 marks a chunk row. SecViewCommit ends each chunk with the separator,
                    ' so when the last two characters match it they are removed, and the chunks
                    ' join back into the original list.
                    If Right(curServerReg.Dtext1, 2) = LS_SERCURITY_VIEW_REG_BUFFER_SEP Then
                        curServerReg.Dtext1 = Left(curServerReg.Dtext1, Len(curServerReg.Dtext1) - 2)
                    End If
                    InValueBuffer = InValueBuffer & curServerReg.Dtext1
                Case Is < 0 ' last line
                    ' split string
                    With curSecView.Item(curSecView.Count)
                        ' The stored list starts with a separator, so element 0 of the split is
                        ' empty and the loop starts at 1. Each entry is sorted by its tag into
                        ' UserNames or UserProfiles, both filled from index 1, with the tag
                        ' stripped.
                        x = Split(InValueBuffer, LS_SERCURITY_VIEW_REG_BUFFER_SEP)
                        .UserProfileCount = 0
                        .UserNameCount = 0

                        For I = 1 To UBound(x)
                            If Trim(x(I)) <> "" Then
                                Select Case Left(x(I), Len(LS_SERCURITY_VIEW_REG_USER_CODE_TAG))
                                    Case LS_SERCURITY_VIEW_REG_USER_CODE_TAG
                                        .UserNameCount = .UserNameCount + 1
                                        ReDim Preserve curSecView.Item(curSecView.Count).UserNames(.UserNameCount)
                                        .UserNames(.UserNameCount) = Mid(x(I), Len(LS_SERCURITY_VIEW_REG_PROFILE_CODE_TAG) + 1)

                                    Case LS_SERCURITY_VIEW_REG_PROFILE_CODE_TAG
                                        .UserProfileCount = .UserProfileCount + 1
                                        ReDim Preserve curSecView.Item(curSecView.Count).UserProfiles(.UserProfileCount)
                                        .UserProfiles(.UserProfileCount) = Mid(x(I), Len(LS_SERCURITY_VIEW_REG_PROFILE_CODE_TAG) + 1)

                                End Select
                            End If
                        Next
                    End With

            End Select
            ServerRegisterMoveNext(Reader)
        Loop
        ' A nonzero SpecificBitPosition moves Current to the matching view and returns False; True
        ' means no view has that position. With 0, the result is True only when the register holds
        ' no views at all.
        If SpecificBitPosition Then
            For I = 1 To curSecView.Count
                If SpecificBitPosition = curSecView.Item(I).BitPosition Then
                    With curSecView
                        .Current = I
                        SecViewFind = (.Current > .Count)
                    End With
                    Exit Function
                End If
            Next
            SecViewFind = True
        Else
            SecViewFind = (curSecView.Current > curSecView.Count)
            ' With no views, an administrator-only view is committed at position 1, listing the
            ' admin profile code (arUsers(1), element 0 unused) and no user codes, and the read
            ' restarts. If that still yields nothing, the second pass warns and returns True.
            If curSecView.Count = 0 Then
                If WarningOnNoFind Then
                    SystemWarning("", "")
                    Exit Function
                End If
                WarningOnNoFind = True
                'create admin only allowed
                ReDim arUsers(2 - 1)
                arUsers(1) = LE_USER_PROFILE_CODE_ADMIN
                SecViewCommit(1, TranslateMes("@ADMINISTRATOR", Nothing, Nothing, Nothing, Nothing, Nothing), arUsers, 1, x, 0)
                GoTo LRestart
            End If
        End If

        Exit Function
ErrorHandler:
        ' On error the result keeps any value already assigned, or False if none, and curSecView
        ' holds whatever was read so far.
        SystemWarning("SecViewFind", "Error " & Err.Number & " " & Err.Number & vbLf & "BitPosition " & SpecificBitPosition)
        ' just resume without this sec view
        Exit Function

    End Function

    ''' <summary>
    ''' deletes bit position item from sec view
    ''' </summary>
    Friend Sub SecViewDelete(ByRef BitPosition As Short)
        Dim InValueBuffer As String = ""

        On Error GoTo ErrorHandler
        ' The row keyed by the bare prefix holds a list of deleted positions, each written as _n<.
        ' When the lookup returns False, its Dtext1 is the current list; otherwise the list starts
        ' empty.
        If ServerRegisterFind(LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG, False, "", False, Nothing, False) Then
        Else
            InValueBuffer = Trim(curServerReg.Dtext1)
        End If

        ' delete bit mak
        ServerRegisterDelete(SecViewKey(BitPosition, -1), False)
        ' uodate existing bitmask
        InValueBuffer = Replace(InValueBuffer, "_" & BitPosition & "<", "")
        ' Removes every copy of this position's token, then appends it again so it moves to the
        ' end. With _3<_7< and position 3 the list becomes _7<_3<. Once the list is over 90
        ' characters nothing is appended, so the removed token is dropped.
        If Len(InValueBuffer) <= 90 Then
            InValueBuffer = InValueBuffer & "_" & BitPosition & "<"
        End If

        ' Writes the list back under the bare prefix key with Dlong 0.
        ServerRegisterCommit(LS_SERCURITY_VIEW_REG_BIT_KEY_PREFIX_TAG, 0, InValueBuffer, "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
        Exit Sub
ErrorHandler:
        SystemWarning("SecViewDelete", "Error " & Err.Number & " " & Err.Number & vbLf & "BitPosition " & BitPosition)
    End Sub

    ''' <summary>
    '''  Commit a new function/modal object to database
    ''' </summary>
    Friend Sub SecViewCommit(ByRef BitPosition As Short, ByRef Description As String, ByRef UserProfiles() As String, ByRef UserProfileCount As Short, ByRef UserCodes() As String, ByRef UserCodeCount As Short)
        Dim i As Short

        Dim lDesc As String = ""
        Dim ValueBuffer As String = ""
        Dim lKeyNum As Short
        On Error GoTo ErrorHandler
        ' delete existing bit mak
        ServerRegisterDelete(SecViewKey(BitPosition, -1), False)
        ' Every existing row of this position was removed just before, so rewriting a view leaves
        ' no old chunks behind. The header at index 0 carries the date as yyyyMMdd in Dlong, a
        ' positive value, which is what SecViewFind reads as a header.
        ServerRegisterCommit(SecViewKey(BitPosition, 0), Format(Now, "yyyyMMdd"), Description, "", New String("Y"c, 40), New String("N"c, 40), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
        ValueBuffer = ""
        ' Profiles and then user codes are each written as separator, tag and code, so a non-empty
        ' buffer always begins with a separator.
        For i = 1 To UserProfileCount
            ValueBuffer = ValueBuffer & LS_SERCURITY_VIEW_REG_BUFFER_SEP & LS_SERCURITY_VIEW_REG_PROFILE_CODE_TAG & UserProfiles(i)
        Next
        For i = 1 To UserCodeCount
            ValueBuffer = ValueBuffer & LS_SERCURITY_VIEW_REG_BUFFER_SEP & LS_SERCURITY_VIEW_REG_USER_CODE_TAG & UserCodes(i)
        Next
        ' Cuts the buffer into chunks just over 80 units long, as measured by UniCodeStringLen,
        ' and stores each at index 1, 2 and so on with a trailing separator and Dlong 0. A
        ' 200-character buffer measured at one unit per character gives chunks of 81, 81 and 38
        ' characters at indexes 1 to 3. The sixth field holds SecretAccessKey of the chunk.
        For i = 1 To Len(ValueBuffer)
            lDesc = lDesc & Mid(ValueBuffer, i, 1)
            If UniCodeStringLen(lDesc) > 80 Or i = Len(ValueBuffer) Then
                lDesc = lDesc & LS_SERCURITY_VIEW_REG_BUFFER_SEP
                lKeyNum = lKeyNum + 1
                ServerRegisterCommit(SecViewKey(BitPosition, lKeyNum), 0, lDesc, "", "", SecretAccessKey(lDesc), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
                lDesc = ""
            End If
        Next i
        ' The terminator row, with Dlong -1, follows the last chunk, or sits at index 1 when there
        ' were no profiles or codes. SecViewFind parses the collected list when it reaches this
        ' row.
        ServerRegisterCommit(SecViewKey(BitPosition, lKeyNum + 1), -1, "", "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)

        Exit Sub
ErrorHandler:
        SystemWarning("SecViewCommit", "Error " & Err.Number & " " & Err.Number & vbLf & "BitPosition " & BitPosition)
        ' just resume without this object
        Exit Sub
    End Sub

#Region "Security view function specifics"
    Friend Sub SecViewBitMaskForCurrentUserGet(ByRef BitMask() As Integer)
        Dim i As Short
        Dim j As Short
        ' ReDim gives elements 0 to 9, all zero, so bits from an earlier call never carry over.
        ReDim BitMask(9)


        ' A missing current user only warns, and the comparisons below then use whatever CurUser
        ' holds.
        If CurUser.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then
            SystemWarning("oSecurityView.CurrentUserBitMask", "No current user set")
        End If
        ' Reloads every view. The user's bit is set for a view when the trimmed, case-insensitive
        ' profile code or user code appears in its lists; a match on both just ORs the same bit
        ' twice.
        SecViewFind(0)
        For i = 1 To curSecView.Count
            For j = 1 To curSecView.Item(i).UserProfileCount
                If Trim(UCase(CurUser.ProfileCode)) = Trim(UCase(curSecView.Item(i).UserProfiles(j))) Then
                    SecViewMakeBitMask(BitMask, curSecView.Item(i).BitPosition)
                    Exit For
                End If
            Next
            For j = 1 To curSecView.Item(i).UserNameCount
                If Trim(UCase(CurUser.Code)) = Trim(UCase(curSecView.Item(i).UserNames(j))) Then
                    SecViewMakeBitMask(BitMask, curSecView.Item(i).BitPosition)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Special helper for sec view admin profile
    ''' </summary>
    Friend Sub SecViewWindowsIntegratedSecurity(ByRef AllocatedUsers() As String, ByRef AllocatedUsersCount As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        Dim AllInOneList As String = ""
        Dim strFound As Boolean
        Dim U As RENVEREX_CURRENT_USER_STRUCT
        Dim Ux() As String = New String() {""}
        Dim NoUserListCount As Integer


        On Error GoTo ErrorHandler
        ' UserFind and UserMoveNext load each visited user into CurUser, so the caller's current
        ' user is saved here and put back at the end of the normal path.
        U = CurUser

        AllocatedUsersCount = 0

        ' Current must point to a view, as left by SecViewFind called with a specific position. A
        ' Current of 0 or beyond Count only warns and leaves the result count at 0.
        If curSecView.Current > curSecView.Count Or curSecView.Current = 0 Then
            SystemWarning("SecViewWindowsIntegratedSecurity", "position not set always use with oSecurityView.Find")
            Exit Sub
        End If
        i = curSecView.Current
        LogMessage("SecViewWindowsIntegratedSecurity", "Start BitPosition " & curSecView.Item(i).BitPosition & " Desc=" & curSecView.Item(i).Description)
        For j = 1 To curSecView.Item(i).UserNameCount
            ' Named users are recorded as tab{code} so the profile pass below can skip them. The
            ' braces stop a code from matching inside a longer one: AB does not match {XAB}.
            AllInOneList = AllInOneList & vbTab & "{" & curSecView.Item(i).UserNames(j) & "}"
            ' UserFind returning True is logged as a missing user; otherwise that user's
            ' integrated security list is merged in.
            If UserFind(curSecView.Item(i).UserNames(j), False, False) Then
                LogMessage("WARNING", "User is dead! " & curSecView.Item(i).UserNames(j))
            Else
                UserIntegratedSecurityUserListGet(curSecView.Item(i).UserNames(j), Ux, NoUserListCount)
                For x = 1 To NoUserListCount
                    strFound = False
                    ' A linear, case-insensitive check keeps AllocatedUsers free of duplicates.
                    ' The array is 1-based and grows by one entry with ReDim Preserve for each new
                    ' name.
                    For y As Integer = 1 To AllocatedUsersCount
                        If UCase(AllocatedUsers(y)) = UCase(Ux(x)) Then
                            strFound = True
                            Exit For
                        End If
                    Next
                    If Not strFound Then
                        LogMessage("", "Include " & Ux(x))
                        AllocatedUsersCount = AllocatedUsersCount + 1
                        ReDim Preserve AllocatedUsers(0 To AllocatedUsersCount)
                        AllocatedUsers(AllocatedUsersCount) = Ux(x)
                    End If
                Next
            End If
        Next
        ' Profiles are expanded by walking all users. Users already named above are skipped. Every
        ' other user whose profile matches a listed profile has their list merged, stopping at the
        ' first profile that matches.
        If curSecView.Item(i).UserProfileCount > 0 Then
            UserFind("<ALL>", False, False)
            Do While Not UserEOF()
                If InStr(UCase(AllInOneList), UCase(vbTab & "{" & CurUser.Code & "}")) = 0 Then
                    For j = 1 To curSecView.Item(i).UserProfileCount
                        If UCase(CurUser.ProfileCode) = UCase(curSecView.Item(i).UserProfiles(j)) Then
                            UserIntegratedSecurityUserListGet(CurUser.Code, Ux, NoUserListCount)
                            For x = 1 To NoUserListCount
                                strFound = False
                                For y As Integer = 1 To AllocatedUsersCount
                                    If UCase(AllocatedUsers(y)) = UCase(Ux(x)) Then
                                        strFound = True
                                        Exit For
                                    End If
                                Next
                                If Not strFound Then
                                    LogMessage("", "Include " & Ux(x))
                                    AllocatedUsersCount = AllocatedUsersCount + 1
                                    ReDim Preserve AllocatedUsers(0 To AllocatedUsersCount)
                                    AllocatedUsers(AllocatedUsersCount) = Ux(x)
                                End If
                            Next
                            Exit For
                        End If
                    Next
                End If
                UserMoveNext()
            Loop
        End If
        CurUser = U
        LogMessage("SecViewWindowsIntegratedSecurity", "End")
        Exit Sub
ErrorHandler:
        SystemWarning("SecViewBitMaskAccessGranted", "Error " & Err.Number & " " & Err.Description)
    End Sub

    ''' <summary>
    ''' user profile to active columns translation for security views
    ''' </summary>
    Friend Function SecViewActiveColumnsGet() As Short


        Dim i As Short
        Dim UserBitMask() As Integer = New Integer() {0}
        SecViewBitMaskForCurrentUserGet(UserBitMask)
        ' Scans elements 9 down to 1 and returns the highest index with any bit set. A user whose
        ' only view is position 40 gets 2, and a user with no views gets 0.
        i = 9
        Do
            If UserBitMask(i) Then
                SecViewActiveColumnsGet = i
                Exit Function
            End If
            i = i - 1
        Loop While i >= 1

    End Function
    ''' <summary>
    ''' Grants access when the two masks share a bit in any element from 1 to 9, or when the object
    ''' mask is zero in all of them, meaning it has no restriction. With object element 1 = 16
    ''' (position 5) and user element 1 = 16, access is granted. With user element 1 = 1, the AND is
    ''' 0 and the set bit denies. Arrays with fewer than 10 elements raise an error, which returns
    ''' False.
    ''' </summary>
    Friend Function SecViewBitMaskAccessGranted(ByRef BitMask() As Integer, ByRef UserBitMask() As Integer) As Boolean
        Dim NoChecksDone As Boolean

        Dim i As Short

        On Error GoTo ErrorHandler
        NoChecksDone = True
        For i = 1 To 9
            If BitMask(i) And UserBitMask(i) Then
                SecViewBitMaskAccessGranted = True
                Exit Function
            ElseIf BitMask(i) Then
                NoChecksDone = False
            End If
        Next
        SecViewBitMaskAccessGranted = NoChecksDone

        Exit Function
ErrorHandler:
        SecViewBitMaskAccessGranted = False
        SystemWarning("SecViewBitMaskAccessGranted", "Error " & Err.Number & " " & Err.Description & vbLf & "Check your array dim is 1 to " & 9)
        Exit Function

    End Function
#End Region

#End Region

#Region "Agora used objects"

#End Region

    ''' <summary>
    ''' Looks for the DSN's Database value under the current user's ODBC.INI key first, then under
    ''' the machine's, and on success sets Database and returns False. A blank DSN, a value missing
    ''' from both, or any exception returns True and leaves Database unchanged.
    ''' </summary>
    Public Function DSNGetDatabaseIfPossible(ByRef DSNname As String, ByRef Database As String) As Boolean

        Dim CompName As String = ""
        Try
            If Trim(DSNname) = "" Then
                DSNGetDatabaseIfPossible = True
                Exit Function
            End If
            If RegFind(LS_WIN_REG_HKEY_CURRENT_USER, "Software\ODBC\ODBC.INI\" & DSNname, "Database", CompName) Then
                If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\ODBC\ODBC.INI\" & DSNname, "Database", CompName) Then
                    DSNGetDatabaseIfPossible = True
                    Exit Function
                Else
                    Database = Trim(CompName)
                End If
            Else
                Database = Trim(CompName)
            End If
            DSNGetDatabaseIfPossible = False
        Catch ex As Exception
            DSNGetDatabaseIfPossible = True
        End Try

    End Function
    ''' <summary>
    ''' Server is cleared first, so callers always see an empty string on failure. The lookup order
    ''' of the two hives is the same as in DSNGetDatabaseIfPossible.
    ''' </summary>
    Public Function DSNGetServerIfPossible(ByRef DSNname As String, ByRef Server As String) As Boolean

        Dim CompName As String = ""

        On Error GoTo ErrorHandler
        Server = ""
        DSNGetServerIfPossible = False
        If Trim(DSNname) = "" Then
            DSNGetServerIfPossible = True
            Exit Function
        End If
        If RegFind(LS_WIN_REG_HKEY_CURRENT_USER, "Software\ODBC\ODBC.INI\" & DSNname, "Server", CompName) Then
            If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\ODBC\ODBC.INI\" & DSNname, "Server", CompName) Then
                'Lookup value is not defined.  Normal for DSN's where the driver wasn't manually selected
                DSNGetServerIfPossible = True
                Exit Function
            Else
                Server = Trim(CompName)
            End If
        Else
            Server = Trim(CompName)
        End If
        ' ServerName is tried only when a Server value exists but is blank, because a Server value
        ' missing from both hives has already returned True above. The result is False even when
        ' Server ends up empty.
        If Server = "" Then
            If RegFind(LS_WIN_REG_HKEY_CURRENT_USER, "Software\ODBC\ODBC.INI\" & DSNname, "ServerName", CompName) Then
                If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\ODBC\ODBC.INI\" & DSNname, "ServerName", CompName) Then
                    DSNGetServerIfPossible = True
                    Exit Function
                Else
                    Server = Trim(CompName)
                End If
            Else
                Server = Trim(CompName)
            End If
        End If

        Exit Function
ErrorHandler:
        LogMessage("ERROR", "DSNGetServerIfPossible " & Err.Description)
        DSNGetServerIfPossible = True
        Exit Function

    End Function
    Public Sub DSNAndDriversComboLoad(ByRef cboDSNList As System.Windows.Forms.ComboBox, ByRef cboDrivers As System.Windows.Forms.ComboBox, ByRef Filter As String)
    End Sub


    ''' <summary>
    ''' Reads a value through Registry.GetValue, with the hive written into the path. RValue is
    ''' cleared first. True is returned when the key or value is absent, or when the hive constant
    ''' is neither of the two handled; otherwise the value is returned as text with False.
    ''' </summary>
    Public Function RegFind(ByVal HKEY_CONST As Int32, ByVal Directory As String, ByVal KeyName As String, ByRef RValue As String) As Boolean
        Dim Value As Object = Nothing

        RValue = ""

        Select Case HKEY_CONST
            Case csEngineBase.LS_WIN_REG_HKEY_LOCAL_MACHINE
                Value = Registry.GetValue("HKEY_LOCAL_MACHINE\" & Directory, KeyName, Nothing)
            Case csEngineBase.LS_WIN_REG_HKEY_CURRENT_USER
                Value = Registry.GetValue("HKEY_CURRENT_USER\" & Directory, KeyName, Nothing)
        End Select
        If Value Is Nothing Then Return True

        RValue = CStr(Value)
        Return False
    End Function


    ''' <summary>
    ''' Opens Directory for writing, then creates or opens the subkey KeyName and disposes it at
    ''' once. It returns True when Directory cannot be opened or creation throws, and False on
    ''' success. Once the parent key is open, the Finally block closes it on every path.
    ''' </summary>
    Public Function RegCreate(ByVal HKEY_CONST As Int32, ByVal Directory As String, ByVal KeyName As String) As Boolean
        Dim RKey As RegistryKey = Nothing
        Select Case HKEY_CONST
            Case csEngineBase.LS_WIN_REG_HKEY_LOCAL_MACHINE
                RKey = Registry.LocalMachine.OpenSubKey(Directory, True)
            Case csEngineBase.LS_WIN_REG_HKEY_CURRENT_USER
                RKey = Registry.CurrentUser.OpenSubKey(Directory, True)
        End Select
        If RKey Is Nothing Then Return True
        Try
            Using SubKey As RegistryKey = RKey.CreateSubKey(KeyName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            End Using
            Return False
        Catch
            Return True
        Finally
            RKey.Close()
        End Try

    End Function
    ''' <summary>
    ''' Writes RValue as a string value under an existing Directory, with the same True-on-failure
    ''' result and key closing as RegCreate.
    ''' </summary>
    Public Function RegCommit(ByVal HKEY_CONST As Int32, ByVal Directory As String, ByVal KeyName As String, ByVal RValue As String) As Boolean
        Dim RKey As RegistryKey = Nothing
        Select Case HKEY_CONST
            Case csEngineBase.LS_WIN_REG_HKEY_LOCAL_MACHINE
                RKey = Registry.LocalMachine.OpenSubKey(Directory, True)
            Case csEngineBase.LS_WIN_REG_HKEY_CURRENT_USER
                RKey = Registry.CurrentUser.OpenSubKey(Directory, True)
        End Select
        If RKey Is Nothing Then Return True
        Try
            RKey.SetValue(KeyName, RValue)
            Return False
        Catch
            Return True
        Finally
            RKey.Close()
        End Try
    End Function

End Class

' Exposes the engine's security views to callers and list-view controls, all through the
' EngineBase set by Initialize. FreeBitPosition picks a bit position for a new view from the
' stored free list and the used positions. ListDisplay, ListDisplayWithSelections and
' ListBitMaskGet move between a nine-word bit mask and checked list items keyed "x" plus bit
' position, where "x0" is everyone and "x1" is administrator. BitMaskAccessGrantedSql turns a mask
' into SQL filter text. Find, MoveNext, Eof and the read-only properties share the
' curSecView.Current cursor, and the WindowsIntegratedList members use a separate cursor of their
' own.
Imports Agora.Engine.csEngineBaseGlobals

<System.Runtime.InteropServices.ProgId("RenverexSecurityView_NET.csSercurityView")> _
Public Class csSercurityView
    ''' <summary>
    ''' Set only by Initialize, and every member dereferences it, so Initialize must run before any
    ''' other call.
    ''' </summary>
    Private EngineBase As csEngineBase
    ''' <summary>
    ''' Upper bound for positions returned by FreeBitPosition; 288 is 9 words of 32 bits, matching
    ''' the nine mask words the loops below walk.
    ''' </summary>
    Public Const LS_SERCURITY_VIEW_BITS_MAX As Integer = 288
	
Public enum LS_SECURITY_VIEW
	IS_INDEX_MAX = 9
	IS_GROUPS_MAX = 288
End Enum
	
	'// Used for Windows Integrated security
Private mSecViewWindowUsersList() As String
''' <summary>
''' Filled by WindowsIntegratedListFind; the current index is 1-based, and 0 (its value before any
''' find) makes WindowsIntegratedListEof report the end.
''' </summary>
Private mSecViewWindowusersCount As Integer
Private mSecViewWindowusersCurrent As Integer
	
Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
    EngineBase = pEngineBase
End Sub

' Get a bit free bit position and reuse
' deleted bit positions before taking subsequend order
Public Function FreeBitPosition() As Short
	
	Dim mCount As Short
    Dim i As Short
    Dim mPos As Short
    Dim mBitPosition As Short
	Dim mFreeBits As String
	Dim mFreeBitsList() As String
	
	mFreeBits = ""
	
	' The first candidate is one past the highest used position, skipping 1 and multiples of 32: a
	' maximum of 0 gives 1, which becomes 2, and a maximum of 31 gives 32, which becomes 33.
	mPos = EngineBase.curSecView.MaxBitPosition + 1
	If mPos = 1 Then
		mPos = EngineBase.curSecView.MaxBitPosition + 2
	End If
	If mPos Mod 32 = 0 Then
		mPos = EngineBase.curSecView.MaxBitPosition + 2
	End If
	
	' When this call returns True, the candidate is used directly if it is at most 288; otherwise
	' the free list is read from Dtext1 as entries like "_5<_12<".
	If EngineBase.ServerRegisterFind("AGSECV-1-", False, "", False, Nothing, False) Then
		If mPos <= LS_SERCURITY_VIEW_BITS_MAX Then GoTo PosFound
	Else
		mFreeBits = EngineBase.curServerReg.Dtext1
	End If
	
	If mFreeBits <> "" Then
		' If the candidate is not listed as "_n<", it is returned as is.
		If InStr(mFreeBits, "_" & Trim(CStr(mPos)) & "<") = 0 AndAlso mPos <= LS_SERCURITY_VIEW_BITS_MAX Then GoTo PosFound

		' Otherwise the highest listed number is found: "_5<_12<" splits into "_5", "_12" and an
		' empty piece, giving 12, so the candidate becomes 13 unless that is a multiple of 32.
		mFreeBitsList = Split(mFreeBits, "<")
		For i = 0 To UBound(mFreeBitsList)
			
			'Remove small line so we can make reading easier
			If Left(mFreeBitsList(i), 1) = "_" Then
				mFreeBitsList(i) = Trim(Mid(mFreeBitsList(i), 2))
			End If
			
			If Val(mFreeBitsList(i)) > mBitPosition Then
				mBitPosition = Val(mFreeBitsList(i))
			End If
			
		Next i
		
		mPos = mBitPosition + 1
		If mPos Mod 32 = 0 Then
			mPos = EngineBase.curSecView.MaxBitPosition + 2
		End If
		
		' The new candidate is taken only if it is within range and not recorded as "{n}" in
		' UsedBitPositions.
		If mPos <= LS_SERCURITY_VIEW_BITS_MAX Then
			If InStr(EngineBase.curSecView.UsedBitPositions, "{" & mPos & "}") = 0 Then
				GoTo PosFound
			End If
		End If
		
		'See if there are strays
		For i = 0 To UBound(mFreeBitsList)
			
			If Trim(mFreeBitsList(i)) = "" Then 'Do nothing
			Else
				' A listed position missing from UsedBitPositions is reused: its "_n<" entry is
				' removed, the shortened list is committed back under the same key, and the number
				' is returned. The empty piece after the final "<" is skipped.
				If InStr(EngineBase.curSecView.UsedBitPositions, "{" & Trim(mFreeBitsList(i)) & "}") = 0 Then
                    'remove it from the server registry
                    mFreeBits = Replace(mFreeBits, "_" & mFreeBitsList(i) & "<", "")
                    EngineBase.ServerRegisterCommit("AGSECV-1-", 0, mFreeBits, "", "", "", False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
                    FreeBitPosition = Val(mFreeBitsList(i))
                    Exit Function
                End If
            End If
		Next i
	End If
	
	' Last resort: the first position from 1 to Count that is not in UsedBitPositions and not a
	' multiple of 32. This scan starts at 1, so it can return 1.
	For mCount = 1 To EngineBase.curSecView.Count
		If InStr(EngineBase.curSecView.UsedBitPositions, "{" & mCount & "}") = 0 And Not mCount Mod 32 = 0 Then
			mPos = mCount
			GoTo PosFound
		End If
	Next mCount
	
	' Zero tells the caller that no position was found.
	mPos = 0
	
PosFound: 
	FreeBitPosition = mPos
	
End Function

Public Sub Commit(ByRef BitPosition As Short, ByRef Description As String, ByRef UserProfiles() As String, ByRef UserProfileCount As Short, ByRef UserCodes() As String, ByRef UserCodeCount As Short)
    EngineBase.SecViewCommit(BitPosition, Description, UserProfiles, UserProfileCount, UserCodes, UserCodeCount)
End Sub

Public Sub Delete(ByRef BitPosition As Short)
    EngineBase.SecViewDelete(BitPosition)
End Sub

Public Sub ListDisplay(ByRef LvSecurityView As Object)
    Dim mPos As Short
    Dim mAdminFound As Boolean ' Checks if the administrator is found in the list
	Dim mObjItem As Object
	
    ' Position 0 is passed to SecViewFind before Count and Item are read.
    EngineBase.SecViewFind(0)
    LvSecurityView.ListItems.Clear()
    LvSecurityView.Sorted = True

    ' Keys follow "x" plus bit position, so everyone is "x0" and the administrator is "x1";
    ' ListBitMaskGet parses these keys back into numbers.
    mObjItem = LvSecurityView.ListItems.Add(, "x" & 0, Space(1) & EngineBase.TranslateMes("@SECURITY_EVERY", Nothing, Nothing, Nothing, Nothing, Nothing))

    For mPos = 1 To EngineBase.curSecView.Count
        If EngineBase.curSecView.Item(mPos).BitPosition = 1 Then
            'if admin position, set admin flag and add the administrator item
            mAdminFound = True
            mObjItem = LvSecurityView.ListItems.Add(, "x" & 1, Space(1) & EngineBase.TranslateMes("@ADMINISTRATOR", Nothing, Nothing, Nothing, Nothing, Nothing))
        Else
            mObjItem = LvSecurityView.ListItems.Add(, "x" & EngineBase.curSecView.Item(mPos).BitPosition, EngineBase.curSecView.Item(mPos).Description)
        End If
        ' Items always start unchecked here; ListDisplayWithSelections is the variant that sets
        ' checks.
        mObjItem.Checked = False
    Next

    ' If the list has no admin position, add it
    If mAdminFound = False Then mObjItem = LvSecurityView.ListItems.Add(, "x" & 1, Space(1) & EngineBase.TranslateMes("@ADMINISTRATOR", Nothing, Nothing, Nothing, Nothing, Nothing))

	' The everyone item is selected by key, so the sorted order does not matter.
	If LvSecurityView.ListItems.Count > 0 Then LvSecurityView.SelectedItem = LvSecurityView.ListItems("x" & 0)
	
End Sub

' Handles the code need to Display the SecurityView Items
Public Sub ListDisplayItemCheckEvent(ByRef LvSecurityView As Object, ByRef ItemKey As String, ByRef CheckValue As Boolean)
	
	Dim mPos As Short
	
    ' Any error here skips the toggling and only raises a system warning.
    On Error GoTo bye

    'when everyone/administrator checkboxes are checked or unchecked
    If ItemKey = "x" & 0 And CheckValue = True Then
        ' If every one is selected then deselect all other As checked items
        For mPos = 1 To LvSecurityView.ListItems.Count
            ' Checking everyone clears every other checked item, so everyone is never combined
            ' with a restricted set.
            If LvSecurityView.ListItems(mPos).Checked And LvSecurityView.ListItems(mPos).Key <> "x" & 0 Then
                LvSecurityView.ListItems(mPos).Checked = False
            End If
        Next
    Else
        ' Else if any other item is selected, deselect every one and select the administrator
        LvSecurityView.ListItems("x" & 0).Checked = False
        ' This branch also runs when everyone is unchecked, so any change other than checking
        ' everyone leaves everyone unchecked and the administrator checked.
        LvSecurityView.ListItems("x" & 1).Checked = True
    End If

    Exit Sub

    'if any problems SystemWarning and do nothing
bye:
    ' The warning text includes Err.Number twice.
    EngineBase.SystemWarning("oSecurityView.ListDisplayItemCheckEvent", "Error " & Err.Number & " " & Err.Number)
End Sub

Public Sub ListDisplayWithSelections(ByRef BitMask() As Integer, ByRef LvSecurityView As Object)
	
	Dim mPos As Short
    Dim mEveryOne As Boolean

    Dim mObjItem As Object

    EngineBase.SecViewFind(0)
	
    ' An all-zero mask in words 1 to 9 means everyone, so BitMask must have at least ten slots
    ' (index 0 is not read).
    mEveryOne = True
    For mPos = 1 To 9
        If BitMask(mPos) Then
            mEveryOne = False
            Exit For
        End If
    Next

    LvSecurityView.ListItems.Clear()
    LvSecurityView.Sorted = True

    mObjItem = LvSecurityView.ListItems.Add(, "x" & 0, Space(1) & EngineBase.TranslateMes("@SECURITY_EVERY", Nothing, Nothing, Nothing, Nothing, Nothing))
	
    If mEveryOne = True Then
		mObjItem.Checked = True
    Else
		mObjItem.Checked = False
    End If

    For mPos = 1 To EngineBase.curSecView.Count

		If EngineBase.curSecView.Item(mPos).BitPosition = 1 Then
            mObjItem = LvSecurityView.ListItems.Add(, "x" & 1, Space(1) & EngineBase.TranslateMes("@ADMINISTRATOR", Nothing, Nothing, Nothing, Nothing, Nothing))
        Else
            mObjItem = LvSecurityView.ListItems.Add(, "x" & EngineBase.curSecView.Item(mPos).BitPosition, EngineBase.curSecView.Item(mPos).Description)
        End If

		' With everyone, only the everyone item is checked. Otherwise the administrator is always
		' checked, along with each view whose bit is set in the mask.
		If mEveryOne Then
			mObjItem.Checked = False
        Else
            If EngineBase.SecViewMakeBitMaskIsSet(BitMask, EngineBase.curSecView.Item(mPos).BitPosition) Or EngineBase.curSecView.Item(mPos).BitPosition = 1 Then
                mObjItem.Checked = True
			Else
				mObjItem.Checked = False
			End If
		End If
		
	Next mPos

    If LvSecurityView.ListItems.Count > 0 Then
        ' Selects the first item by index, unlike ListDisplay, which selects by key.
        LvSecurityView.SelectedItem = LvSecurityView.ListItems(1)
    End If

End Sub

Public Sub ListBitMaskGet(ByRef BitMask() As Integer, ByRef LvSecurityView As Object)
	
	Dim mPos As Short
	Dim mBitPosition As Short
	Dim mPos2 As Short
	' ReDim gives a fresh zeroed array with indices 0 to 9, and only words 1 to 9 are used.
	ReDim BitMask(9)
	
	
	For mPos = 1 To LvSecurityView.ListItems.Count
		If LvSecurityView.ListItems.Item(mPos).Checked Then
			' A checked everyone item ends the scan with an all-zero mask, which is the same
			' encoding ListDisplayWithSelections reads as everyone.
			If LvSecurityView.ListItems.Item(mPos).Key = "x" & 0 Then
				For mPos2 = 1 To 9
					BitMask(mPos2) = 0
				Next mPos2
				Exit Sub
			Else
				' Key "x12" gives 12, which SecViewMakeBitMask sets in the mask.
				mBitPosition = Val(Mid(LvSecurityView.ListItems.Item(mPos).Key, 2))
				
				EngineBase.SecViewMakeBitMask(BitMask, mBitPosition)
			End If
		End If
	Next mPos
	
End Sub

Public Function BitMaskAccessActiveColumnsGet() As Short
    BitMaskAccessActiveColumnsGet = EngineBase.SecViewActiveColumnsGet()
End Function

Public Function BitMaskAccessGranted(ByRef BitMask() As Integer, ByRef UserBitMask() As Integer) As Boolean
    BitMaskAccessGranted = EngineBase.SecViewBitMaskAccessGranted(BitMask, UserBitMask)
End Function

Public Function CurrentUserIsAdministrator() As Boolean
	
    Dim mPos As Short
    On Error GoTo bye

    ' Administrator status comes from the first item of curSecView: the user code is matched
    ' against its user names, then the profile code against its profiles, both 1-based. With no
    ' match, or on error, the result is False.
    With EngineBase
        'check the admin user list
        For mPos = 1 To .curSecView.Item(1).UserNameCount
            If EngineBase.CurUser.Code = .curSecView.Item(1).UserNames(mPos) Then Return True
        Next

        'check the admin profile list
        For mPos = 1 To .curSecView.Item(1).UserProfileCount
            If EngineBase.CurUser.ProfileCode = .curSecView.Item(1).UserProfiles(mPos) Then Return True
        Next
    End With

    Exit Function
bye:
    EngineBase.SystemWarning("oSecurityView.UserIsAdministrator", "Error " & Err.Number & " " & CStr(Err.Number) & vbLf)
End Function

Public Function BitMaskAccessGrantedSqlForCurrentUser(ByRef SqlColumnName As String, Optional ByRef EveryOneCheckLogic As Boolean = True) As String
	
	Dim mBitMask(0) As Integer
	
	On Error GoTo bye
	
	' The array goes ByRef to the engine call to be filled; any error makes the result an empty
	' string.
	BitMaskForCurrentUserGet(mBitMask)
	BitMaskAccessGrantedSqlForCurrentUser = BitMaskAccessGrantedSql(SqlColumnName, mBitMask, EveryOneCheckLogic)
	
	Exit Function
bye: 
	BitMaskAccessGrantedSqlForCurrentUser = ""
	
End Function

Public Function BitMaskAccessGrantedSql(ByRef SqlColumnName As String, ByRef UserBitMask() As Integer, Optional ByRef EveryOneCheckLogic As Boolean = True) As String
	
    Dim mPos As Short
    Dim mSqlString As String
    Dim mAnyBits As Boolean ' True if any bits are on

    mSqlString = ""

    On Error GoTo bye

    ' Administrators get an always-true condition, so their mask is not examined.
    If CurrentUserIsAdministrator() Then Return " 1 = 1 "

    For mPos = 1 To 9
        If UserBitMask(mPos) Then
            If mSqlString = "" Then
                mSqlString = "("
            Else
                mSqlString = mSqlString & " OR "
            End If
            ' With column "SV", words 1 = 5 and 3 = 2 give "((SV1 & 5)<>0 OR (SV3 & 2)<>0". A
            ' record matches when any set word shares a bit with it.
            mSqlString = mSqlString & "(" & SqlColumnName & mPos & " & " & UserBitMask(mPos) & ")<>0"
            mAnyBits = True
        End If
	Next mPos
	
    ' This adds rows whose nine words are all zero (everyone). Mask word 1 = 5 with column SV
    ' gives "((SV1 & 5)<>0" plus a line "OR (SV1=0 AND ... SV9=0))". An empty mask gives just
    ' "((SV1=0 AND ... SV9=0))".
    If EveryOneCheckLogic Then
        'Check for everyone access
        If mAnyBits Then
            mSqlString = mSqlString & vbLf & "OR ("
        Else
            mSqlString = "(("
        End If
        For mPos = 1 To 9
            If mPos = 1 Then
                mSqlString = mSqlString & SqlColumnName & mPos & "=0"
            Else
                mSqlString = mSqlString & " AND " & SqlColumnName & mPos & "=0"
            End If
        Next
		mSqlString = mSqlString & "))" & vbLf
    Else
        ' With everyone logic off and no bits set, the result is an empty string.
        If mAnyBits Then
            mSqlString = mSqlString & ")" & vbLf
        End If
    End If

    Return mSqlString

bye:
    ' After the warning the function returns no text; the message refers to the 1 to 9 index range
    ' the loops need.
    EngineBase.SystemWarning("oSecurityView.BitMaskAccessGranted", "Error " & Err.Number & " " & CStr(Err.Number) & vbLf & "Check your array dim is 1 to " & CStr(9))
End Function

Public Sub BitMaskForCurrentUserGet(ByRef BitMask() As Integer)
	EngineBase.SecViewBitMaskForCurrentUserGet(BitMask)
End Sub

Public Function BitMaskCurrentPositionGranted(ByRef BitMask() As Integer) As Boolean
    ' A mask holding only the current item's bit, which the engine then tests against the caller's
    ' mask.
    Dim mWithBitMask(9) As Integer

    With EngineBase
        EngineBase.SecViewMakeBitMask(mWithBitMask, .curSecView.Item(EngineBase.curSecView.Current).BitPosition)
        BitMaskCurrentPositionGranted = EngineBase.SecViewBitMaskAccessGranted(BitMask, mWithBitMask)
    End With

End Function

Public Function Find(Optional ByRef SpecificBitPosition As Short = 0) As Boolean
	Find = EngineBase.SecViewFind(SpecificBitPosition)
End Function

Public Sub MoveNext()
	' Moves the shared 1-based cursor; the properties below read curSecView.Item at Current, so
	' they must not be read once Eof is True.
	EngineBase.curSecView.Current = EngineBase.curSecView.Current + 1
End Sub

Public Function Eof() As Boolean
	' True once the cursor passes Count, including right away when Count is 0 and Current is 1.
	Eof = EngineBase.curSecView.Current > EngineBase.curSecView.Count
End Function

Public ReadOnly Property Description() As String
	Get
        ' Position 1 always shows the translated administrator label, as in the list displays,
        ' whatever description is stored for it.
        If EngineBase.curSecView.Item(EngineBase.curSecView.Current).BitPosition = 1 Then
            Return Space(1) & EngineBase.TranslateMes("@ADMINISTRATOR", Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            Return EngineBase.curSecView.Item(EngineBase.curSecView.Current).Description
        End If
	End Get
End Property

Public ReadOnly Property BitPosition() As Short
	Get
		BitPosition = EngineBase.curSecView.Item(EngineBase.curSecView.Current).BitPosition
	End Get
End Property

Public ReadOnly Property IsAdmin() As Boolean
	Get
        IsAdmin = EngineBase.curSecView.Item(EngineBase.curSecView.Current).BitPosition = 1
	End Get
End Property

Public ReadOnly Property UserProfileCount() As Short
	Get
		UserProfileCount = EngineBase.curSecView.Item(EngineBase.curSecView.Current).UserProfileCount
	End Get
End Property

Default Public ReadOnly Property UserProfile(ByVal Index As Short) As String
	Get
		UserProfile = EngineBase.curSecView.Item(EngineBase.curSecView.Current).UserProfiles(Index)
	End Get
End Property

Public ReadOnly Property UserNameCount() As Short
	Get
		UserNameCount = EngineBase.curSecView.Item(EngineBase.curSecView.Current).UserNameCount
	End Get
End Property

Public ReadOnly Property UserName(ByVal Index As Short) As String
	Get
		UserName = EngineBase.curSecView.Item(EngineBase.curSecView.Current).UserNames(Index)
	End Get
End Property

' Used for Windows Integrated security
Public Sub WindowsIntegratedListFind()
    ' Refills the user list and its count, then resets the cursor to the first entry.
    EngineBase.SecViewWindowsIntegratedSecurity(mSecViewWindowUsersList, mSecViewWindowusersCount)
    mSecViewWindowusersCurrent = 1
End Sub

Public Function WindowsIntegratedListEof() As Boolean
	If mSecViewWindowusersCurrent = 0 Or mSecViewWindowusersCount = 0 Then
		WindowsIntegratedListEof = True
	Else
		WindowsIntegratedListEof = mSecViewWindowusersCurrent > mSecViewWindowusersCount
	End If
End Function

Public Function WindowsIntegratedListUser() As String
	' Reads the list at the 1-based cursor, so WindowsIntegratedListEof should be checked first.
	WindowsIntegratedListUser = mSecViewWindowUsersList(mSecViewWindowusersCurrent)
End Function

Public Sub WindowsIntegratedListMoveNext()
	mSecViewWindowusersCurrent = mSecViewWindowusersCurrent + 1
End Sub

End Class

' Provides the engine's message translation, the current hierarchical tree node and the register
' keys for user logon, logging and definitions. Text beginning with "@" is looked up through
' TranslateGetText, and "%%1".."%%5" placeholders are filled from the arguments. Tree rows are
' read through _TreeDr into the shared curHTree by TreeTransfer and TreeSecMaskTransfer, and
' written back by TreeInsert or TreeUpdate, which first recompute the CRC from NodeID and
' Password. Call TreeClear before loading a node, and call TreeCustomFind before any
' TreeCustomMoveNext loop.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals

	Public Function TranslateGetCodeVBA(ByRef TagText As String, ByRef TransCode As String) As Boolean

		If Left(LTrim(TagText), 1) = "@" Then

			TransCode = Left(Trim(TagText), 20)

			Dim TENDP1 As Short
			' InStr returns 0 when the marker is absent, and `If TENDP1` treats any nonzero
			' position as true. TransCode has at most 20 characters here, so the Short cannot
			' overflow.
			TENDP1 = InStr(TransCode, LE_TAG_REF_HELP)
			If TENDP1 Then TransCode = Trim(Left(TransCode, TENDP1 - 1))

			TranslateGetCodeVBA = True

		Else

			TranslateGetCodeVBA = False

		End If

	End Function

	''' <summary>
	''' The tooltip is the trimmed text that starts three characters after the marker position.
	''' Without the marker, TransCode is left as it was and False is returned.
	''' </summary>
	Public Function TranslateGetToolTipVBA(ByRef TagText As String, ByRef TransCode As String) As Boolean

		Dim TENDP1 As Short
		TENDP1 = InStr(TagText, LE_TAG_REF_HELP)
		If TENDP1 Then

			TransCode = Trim(Mid(TagText, TENDP1 + 3))
			TranslateGetToolTipVBA = True

		Else

			TranslateGetToolTipVBA = False

		End If

	End Function

	''' <summary>
	''' Returns the message with its placeholders filled in. A missing argument becomes "???", and
	''' an argument starting with "@" is translated first. For example, "File %%1 of %%2" with p1
	''' "a" and no p2 gives "File a of ???".
	''' </summary>
	Public Function TranslateMes(ByRef TagText As String, Optional ByRef p1 As String = Nothing, Optional ByRef p2 As String = Nothing, Optional ByRef p3 As String = Nothing, Optional ByRef p4 As String = Nothing, Optional ByRef p5 As String = Nothing) As String

		' During a low-level install, no lookup or substitution is done and the text comes back
		' exactly as passed.
		If ec.LowLevelInstallInProgress Then

      TranslateMes = TagText

    Else

      Dim MesResult As String
      Dim ParValue As String
      Dim TENDP1 As Integer

      ' Select Case True takes the first matching case, so "@@" text is kept literally before the
      ' single "@" test can send it to TranslateGetText.
      Select Case True
        Case Left(TagText, 2) = "@@" : MesResult = TagText
        Case Left(TagText, 1) = "@" : MesResult = TranslateGetText(TagText)
        Case Else : MesResult = TagText
      End Select

      ' Each placeholder is checked only when the previous one was present. A text holding "%%2"
      ' but no "%%1" keeps "%%2" unchanged. Replace fills every occurrence, including any "%%n"
      ' brought in by an earlier argument.
      If InStr(MesResult, "%%1") Then
        TENDP1 = InStr(MesResult, "%%1")
        If IsNothing(p1) Then
          ParValue = "???"
        Else
          ParValue = p1
        End If
        If Left(ParValue, 1) = "@" Then ParValue = TranslateGetText(ParValue)
        MesResult = Replace(MesResult, "%%1", ParValue)

        If InStr(MesResult, "%%2") Then
          TENDP1 = InStr(MesResult, "%%2")
          If IsNothing(p2) Then
            ParValue = "???"
          Else
            ParValue = p2
          End If
          If Left(ParValue, 1) = "@" Then ParValue = TranslateGetText(ParValue)
          MesResult = Replace(MesResult, "%%2", ParValue)

          If InStr(MesResult, "%%3") Then
            TENDP1 = InStr(MesResult, "%%3")
            If IsNothing(p3) Then
              ParValue = "???"
            Else
              ParValue = p3
            End If
            If Left(ParValue, 1) = "@" Then ParValue = TranslateGetText(ParValue)
            MesResult = Replace(MesResult, "%%3", ParValue)

            If InStr(MesResult, "%%4") Then
              TENDP1 = InStr(MesResult, "%%4")
              If IsNothing(p4) Then
                ParValue = "???"
              Else
                ParValue = p4
              End If
              If Left(ParValue, 1) = "@" Then ParValue = TranslateGetText(ParValue)
              MesResult = Replace(MesResult, "%%4", ParValue)

              If InStr(MesResult, "%%5") Then
                TENDP1 = InStr(MesResult, "%%5")
                If IsNothing(p5) Then
                  ParValue = "???"
                Else
                  ParValue = p5
                End If
                If Left(ParValue, 1) = "@" Then ParValue = TranslateGetText(ParValue)
                MesResult = Replace(MesResult, "%%5", ParValue)
              End If

            End If

          End If

        End If

      End If

      TranslateMes = MesResult

    End If

	End Function

	''' <summary>
	''' Index 0 of NodeIdList is unused. If a read fails, the warning is raised and the IDs gathered
	''' so far stay, with Count matching them.
	''' </summary>
	Public Function TreeFindChildren(ByRef Category As Integer, ByRef ParentID As Integer, ByRef NodeIdList() As Integer, ByRef Count As Integer) As Boolean
    ' The nodes under ParentID in NodeIdList (1 to Count). Returns True when there are none.
    Dim Reader As IDataReader = Nothing
    Count = 0
    ReDim NodeIdList(0)
    Try
      Reader = TreeReaderOpen("SELECT NodeID FROM lasAG_HTREE WHERE Category = ? AND ParentID = ? ORDER BY NodeID", Category, ParentID)
      While Reader.Read()
        Count = Count + 1
        ' The array grows by one element per row, so its upper bound always equals Count.
        ReDim Preserve NodeIdList(Count)
        NodeIdList(Count) = CInt(Reader(0))
      End While
    Catch ex As Exception
      SystemWarning("TreeFindChildren", ex.Message)
    Finally
      sql_IDataReaderClose(Reader)
    End Try
    Return Count = 0
	End Function

  ''' <summary>
  ''' A fresh structure is needed because TreeSecMaskTransfer appends masks, so masks from the
  ''' previous node would otherwise remain.
  ''' </summary>
  Public Sub TreeClear()
    curHTree = New LS_TREE_NODE_ITEM_STRUCT
    curHTree.Initialize()
  End Sub

	''' <summary>
	''' Copies the row at which _TreeDr stands into curHTree, right-trimming Code, Title and
	''' Comments. With GetSecMaskInfo, that row must also carry the SecMode and SecMask1..SecMask9
	''' columns.
	''' </summary>
	Public Sub TreeTransfer(Optional ByVal GetSecMaskInfo As Boolean = True)


    curHTree.NodeID	 = _TreeDr("NodeID")
    curHTree.Category       = _TreeDr("Category")
    curHTree.ParentID		 = _TreeDr("ParentID")
    curHTree.NodeType       = _TreeDr("NodeType")
    curHTree.NodeSubType    = _TreeDr("NodeSubType")
    curHTree.Code		 = RTrim(_TreeDr("Code"))
    curHTree.Title		 = RTrim(_TreeDr("Title"))
    curHTree.Comments       = RTrim(_TreeDr("Comments"))
    curHTree.LinkID(1)		 = _TreeDr("Link1ID")
    curHTree.LinkID(2)		 = _TreeDr("Link2ID")
    curHTree.Other	  = _TreeDr("Other")
    curHTree.ModifiedBy	 = _TreeDr("ModifiedBy")
    curHTree.Modified       = _TreeDr("Modified")
    curHTree.Locked		 = _TreeDr("Locked")
    curHTree.Password	 = _TreeDr("Password")
    curHTree.Other2 		 = _TreeDr("Other2")
    curHTree.CRC		       = _TreeDr("CRC")

    If GetSecMaskInfo Then TreeSecMaskTransfer()

  End Sub

  ''' <summary>
  ''' Appends the reader's mask columns as one more entry, at index Count. The Item array grows two
  ''' slots at a time: Max 0 becomes 2 on the first entry and 4 on the third. SecMask uses indexes 1
  ''' to 9.
  ''' </summary>
  Public Sub TreeSecMaskTransfer()

    Dim i As Short

    curHTree.SecMasks.Count = curHTree.SecMasks.Count + 1
    If curHTree.SecMasks.Count > curHTree.SecMasks.Max Then
      curHTree.SecMasks.Max = curHTree.SecMasks.Max + 2
      ReDim Preserve curHTree.SecMasks.Item(curHTree.SecMasks.Max)
    End If

    ReDim curHTree.SecMasks.Item(curHTree.SecMasks.Count).SecMask(9)
    curHTree.SecMasks.Item(curHTree.SecMasks.Count).SecMode = _TreeDr("SecMode")
    For i = 1 To 9
      curHTree.SecMasks.Item(curHTree.SecMasks.Count).SecMask(i) = _TreeDr("SecMask" & i)
    Next i

  End Sub

	''' <summary>
	''' The query must return lasAG_HTREE column names, because TreeTransfer reads each field by
	''' name. If the reader cannot be opened, EOF is set and True is returned.
	''' </summary>
	Public Function TreeCustomFind(ByVal SQLcmd As String, Optional ByVal GetSecMaskInfo As Boolean = False) As Boolean
    ' Runs a query on lasAG_HTREE and stands on its first node. Returns True when there is none.
    sql_IDataReaderClose(_TreeDr)
    Try
      ConnectOpenIDataReaderPrimary(_TreeDr, SQLcmd)
    Catch ex As Exception
      SystemWarning("TreeCustomFind", ex.Message & vbLf & SQLcmd)
      _TreeCustomEof = True
      Return True
    End Try
    ' Reads the first row, so curHTree already holds the first node when this returns.
    TreeCustomMoveNext()
    Return _TreeCustomEof
	End Function

	Public Function TreeCustomEof() As Boolean
    Return _TreeCustomEof
	End Function

	''' <summary>
	''' Clears curHTree first, so at EOF the node is empty. Masks are not loaded. The reader is
	''' closed when rows run out, so later calls leave at the IsClosed test with EOF True.
	''' </summary>
	Public Sub TreeCustomMoveNext()
    TreeClear()
    _TreeCustomEof = True
    If _TreeDr Is Nothing Then Exit Sub
    If _TreeDr.IsClosed Then Exit Sub
    If _TreeDr.Read() Then
      _TreeCustomEof = False
      TreeTransfer(False)
    Else
      sql_IDataReaderClose(_TreeDr)
    End If
	End Sub

	''' <summary>
	''' The LEFT JOIN gives one row per mask, ordered by SecMode, or one row with a null SecMode
	''' when the node has none. Node fields are copied from the first row only, and each non-null
	''' row adds a mask. Three mask rows give one transfer and three masks.
	''' </summary>
	Public Function TreeFind(ByRef Category As Integer, ByRef NodeID As Integer, Optional ByVal GetSecMaskInfo As Boolean = True) As Boolean
    ' Makes the node (with its security masks) current. Returns True when there is none.
    Dim Found As Boolean
    TreeClear()
    Try
      sql_IDataReaderClose(_TreeDr)
      _TreeDr = TreeReaderOpen("SELECT T.*, S.SecMode, S.SecMask1, S.SecMask2, S.SecMask3, S.SecMask4, S.SecMask5, S.SecMask6, S.SecMask7, S.SecMask8, S.SecMask9 FROM lasAG_HTREE T LEFT JOIN lasAG_HTREESEC S ON S.Category = T.Category AND S.NodeID = T.NodeID WHERE T.Category = ? AND T.NodeID = ? ORDER BY S.SecMode", Category, NodeID)
      While _TreeDr.Read()
        If Not Found Then TreeTransfer(False)
        Found = True
        If GetSecMaskInfo And Not IsDBNull(_TreeDr("SecMode")) Then TreeSecMaskTransfer()
      End While
    Catch ex As Exception
      SystemWarning("TreeFind", ex.Message)
      ' After an exception, True (not found) is returned even if rows had already been copied into
      ' curHTree.
      Found = False
    Finally
      ' The reader is closed here, so a later TreeCustomMoveNext on _TreeDr finds it closed and
      ' reports EOF.
      sql_IDataReaderClose(_TreeDr)
    End Try
    Return Not Found
	End Function

	''' <summary>
	''' The row is first written with CRC 0, because the CRC depends on NodeID, which is known only
	''' afterwards. The highest NodeID of the category is then taken as the new ID. Errors from
	''' these steps are not caught here.
	''' </summary>
	Public Function TreeInsert() As Integer
    ' Stores the current node as a new node of its category; returns (and sets) its NodeID.
    Dim Reader As IDataReader = Nothing
    curHTree.ModifiedBy = CurUser.Code
    curHTree.Modified = Now
    TreeExecute("INSERT INTO lasAG_HTREE (Category, ParentID, NodeType, NodeSubType, Code, Title, Comments, Link1ID, Link2ID, Other, ModifiedBy, Modified, Locked, Password, Other2, CRC) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0)", _
                curHTree.Category, curHTree.ParentID, curHTree.NodeType, curHTree.NodeSubType, curHTree.Code, curHTree.Title, curHTree.Comments, curHTree.LinkID(1), curHTree.LinkID(2), curHTree.Other, curHTree.ModifiedBy, curHTree.Modified, CShort(IIf(curHTree.Locked, 1, 0)), curHTree.Password, curHTree.Other2)
    Try
      Reader = TreeReaderOpen("SELECT MAX(NodeID) FROM lasAG_HTREE WHERE Category = ?", curHTree.Category)
      Reader.Read()
      curHTree.NodeID = CInt(Reader(0))
    Finally
      sql_IDataReaderClose(Reader)
    End Try
    ' With the ID known, the CRC is computed from NodeID and Password and stored in a second
    ' statement. The masks are then written under the new ID.
    curHTree.CRC = TreeBuildCRC()
    TreeExecute("UPDATE lasAG_HTREE SET CRC = ? WHERE Category = ? AND NodeID = ?", curHTree.CRC, curHTree.Category, curHTree.NodeID)
    TreeSecMaskUpdate()
    Return curHTree.NodeID
	End Function

	''' <summary>
	''' Deletes all mask rows of the node, then inserts entries 1 to Count. An entry whose SecMask
	''' array was never allocated is stored with nine zeros.
	''' </summary>
	Private Function TreeSecMaskUpdate() As Integer
    ' Replaces the stored security masks of the current node; returns how many were written.
    Dim i, m As Short
    Dim Values(11) As Object
    TreeExecute("DELETE FROM lasAG_HTREESEC WHERE Category = ? AND NodeID = ?", curHTree.Category, curHTree.NodeID)
    For i = 1 To curHTree.SecMasks.Count
      Values(0) = curHTree.Category
      Values(1) = curHTree.NodeID
      Values(2) = CShort(curHTree.SecMasks.Item(i).SecMode)
      For m = 1 To 9
        Values(2 + m) = 0
        If curHTree.SecMasks.Item(i).SecMask IsNot Nothing Then Values(2 + m) = curHTree.SecMasks.Item(i).SecMask(m)
      Next
      ' The 12 values in the array fill the 12 placeholders in column order.
      TreeExecute("INSERT INTO lasAG_HTREESEC (Category, NodeID, SecMode, SecMask1, SecMask2, SecMask3, SecMask4, SecMask5, SecMask6, SecMask7, SecMask8, SecMask9) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", Values)
    Next
    Return curHTree.SecMasks.Count
	End Function

  ''' <summary>
  ''' The CRC is rebuilt before writing, because Password may have changed. Category and NodeID only
  ''' select the row and are never changed here.
  ''' </summary>
  Public Function TreeUpdate() As Boolean
    ' Stores the current node over its row. Returns True when it failed.
    Try
      curHTree.ModifiedBy = CurUser.Code
      curHTree.Modified = Now
      curHTree.CRC = TreeBuildCRC()
      TreeExecute("UPDATE lasAG_HTREE SET ParentID = ?, NodeType = ?, NodeSubType = ?, Code = ?, Title = ?, Comments = ?, Link1ID = ?, Link2ID = ?, Other = ?, ModifiedBy = ?, Modified = ?, Locked = ?, Password = ?, Other2 = ?, CRC = ? WHERE Category = ? AND NodeID = ?", _
                  curHTree.ParentID, curHTree.NodeType, curHTree.NodeSubType, curHTree.Code, curHTree.Title, curHTree.Comments, curHTree.LinkID(1), curHTree.LinkID(2), curHTree.Other, curHTree.ModifiedBy, curHTree.Modified, CShort(IIf(curHTree.Locked, 1, 0)), curHTree.Password, curHTree.Other2, curHTree.CRC, curHTree.Category, curHTree.NodeID)
      TreeSecMaskUpdate()
      Return False
    Catch ex As Exception
      SystemWarning("TreeUpdate", ex.Message)
      Return True
    End Try
  End Function

  Public Function TreeDelete(ByRef Category As Integer, ByRef NodeID As Integer) As Boolean

    Dim SQLcmd As String = ""

    On Error GoTo error_handler

    ' A NodeID of -1 removes every node of the category. On any error, True is returned and a
    ' warning is raised that includes the SQL.
    If NodeID = -1 Then
      SQLcmd = "DELETE FROM lasAG_HTREE WHERE Category=" & Category
    Else
      SQLcmd = "DELETE FROM lasAG_HTREE WHERE Category=" & Category & " AND NodeID=" & NodeID
    End If
    ConnectExecuteIDbCommandPrimary(SQLcmd, True)

    Exit Function

error_handler:

    TreeDelete = True
    SystemWarning("TreeDelete", "Error " & Err.Number & " " & Err.Description & vbLf & "SQL=" & SQLcmd)

  End Function

  ''' <summary>
  ''' True only when NodeID and Password still give the CRC that was stored with the node.
  ''' </summary>
  Public Function TreeIsCRCValid() As Boolean
    TreeIsCRCValid = (TreeBuildCRC() = curHTree.CRC)
  End Function

	''' <summary>
	''' XORs one value per character of the trimmed text and returns it as two hex digits. The
	''' digits 0, 1, 2, 3, 5, 7 and 9 use fixed constants. Other characters that sort at or below
	''' "~" use their character code, and the rest are skipped. For example, "4A" gives 52 Xor 65 =
	''' 117, which is "75"; empty text gives "00".
	''' </summary>
	Public Function TreeBuildCrcBuffer(ByRef Buffer As String) As String

		Dim i As Integer
		Dim Character As String = ""
		Dim CRC As Integer
		Dim TempCrcSourceBuffer As String = ""

		TempCrcSourceBuffer = Trim(Buffer)
		For i = 1 To Len(TempCrcSourceBuffer)

			Character = Mid(TempCrcSourceBuffer, i, 1)

			Select Case Character
				Case "0" : CRC = CRC Xor 10
				Case "1" : CRC = CRC Xor 131
				Case "2" : CRC = CRC Xor 26
				Case "3" : CRC = CRC Xor 143
				Case "5" : CRC = CRC Xor 205
				Case "7" : CRC = CRC Xor 227
				Case "9" : CRC = CRC Xor 249
				Case Is <= "~" : CRC = CRC Xor Asc(Character)
			End Select

		Next i

		If CRC > 255 Then
			TreeBuildCrcBuffer = "00"
		Else
			Character = Right("00" & Hex(CRC), 2)
		End If
		TreeBuildCrcBuffer = Character

	End Function

	''' <summary>
	''' Joins the two-digit results for NodeID and Password into a four-digit hex literal that Val
	''' parses, so the result is between 0 and 65535. For example, NodeID 4 ("34") with an empty
	''' Password ("00") gives &amp;H3400 = 13312.
	''' </summary>
	Public Function TreeBuildCRC() As Integer

		Dim TempCrcSourceBuffer As String
		TempCrcSourceBuffer = "&H" & TreeBuildCrcBuffer(CStr(curHTree.NodeID)) & TreeBuildCrcBuffer(curHTree.Password)
		TreeBuildCRC = Val(TempCrcSourceBuffer)

	End Function

	''' <summary>
	''' Builds six hex digits from NodeID, SecMode and the sum of SecMask(1..9). Index must name an
	''' entry whose SecMask array is allocated.
	''' </summary>
	Public Function TreeSecBuildCRC(ByRef Index As Short) As Integer

		Dim i As Integer
		Dim SecMaskSum As Integer
		Dim TempCrcSourceBuffer As String

		TempCrcSourceBuffer = "&H"
		TempCrcSourceBuffer = TempCrcSourceBuffer & TreeBuildCrcBuffer(CStr(curHTree.NodeID))
		TempCrcSourceBuffer = TempCrcSourceBuffer & TreeBuildCrcBuffer(CStr(CInt(curHTree.SecMasks.Item(Index).SecMode)))
		For i = 1 To 9
			SecMaskSum = SecMaskSum + curHTree.SecMasks.Item(Index).SecMask(i)
		Next i
		TempCrcSourceBuffer = TempCrcSourceBuffer & TreeBuildCrcBuffer(CStr(SecMaskSum))
		TreeSecBuildCRC = Val(TempCrcSourceBuffer)

	End Function

	''' <summary>
	''' The key comes from the system row whose KEY_ID is the define key of LE_USER_NAME_SUPERUSER,
	''' read from dat_text2 through SecretDecode. An empty string is returned when there is no row
	''' or the field is null. UserClose releases _UserDR afterwards.
	''' </summary>
	Friend Function UserAdminKeyGet() As String

		Dim Key As String = ""
		Dim tSql As String

		tSql = "SELECT * FROM lasAG_SYSTEM WHERE KEY_ID = '" & Scp(UserServerRegDefine(LE_USER_NAME_SUPERUSER)) & "'"

    ConnectOpenIDataReaderPrimary(_UserDR, tSql)

    If _UserDR.Read Then
      If Not IsDBNull(_UserDR("dat_text2")) Then
        Key = SecretDecode(RTrim(_UserDR("dat_text2")))
      End If
    End If

    UserClose()

    UserAdminKeyGet = Key

	End Function

	''' <summary>
	''' Returns True for an empty UserCode, an entry that is not found, or an error. Otherwise the
	''' split entries are placed in UserList(1..Count). Blank pieces are skipped, but kept entries
	''' are not trimmed.
	''' </summary>
	Friend Function UserIntegratedSecurityUserListGet(ByRef UserCode As String, ByRef UserList() As String, ByRef Count As Integer) As Boolean

		Dim String1 As String = ""

		Dim i As Integer
		Dim TempArray() As String

		On Error GoTo error_handler


		UserIntegratedSecurityUserListGet = True

		Count = 0
		If UserCode = "" Then Exit Function
		If UserIntegratedSecFind(UserCode, String1) Then Exit Function
		TempArray = Split(String1, LE_USER_REG_INT_SECURITY_SEP_TAG)

		For i = LBound(TempArray) To UBound(TempArray)
			If Trim(TempArray(i)) <> "" Then
				Count = Count + 1
				ReDim Preserve UserList(Count)
				UserList(Count) = TempArray(i)
			End If
		Next i

		UserIntegratedSecurityUserListGet = False
		Exit Function

error_handler:

		SystemWarning("UserIntegratedSecurityUserListGet " & UserCode, "Error " & Err.Number & " " & Err.Description)

	End Function

  Friend Sub UserSystemLoggingStateSet(ByRef Value As Boolean)

    ' Nothing is stored before the engine has started. The state goes out as CInt(Value), so it is
    ' -1 or 0, together with a timestamp and the maximum number of days.
    If ec.Start <= 0 Then Exit Sub

    ServerRegisterCommit(LE_USER_REG_LOG_FILE_STATE_TAG, CInt(Value), Format(Now, "yyyy-MM-dd HH\:mm\:ss"), "", "", CStr(ec.LoggingUserMaxDays), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
    ec.LoggingUser = Value

  End Sub

	''' <summary>
	''' Before start, True is returned without reading, unless InSystemStart is set. A missing
	''' register entry means logging is off. The result is also stored in ec.LoggingUser.
	''' </summary>
	Friend Function UserSystemLoggingStateGet(Optional ByVal InSystemStart As Boolean = False) As Boolean

    If Not InSystemStart Then
      If ec.Start <= 0 Then
        UserSystemLoggingStateGet = True
        Exit Function
      End If
    End If

    If ServerRegisterFind(LE_USER_REG_LOG_FILE_STATE_TAG, False, "", False, Nothing, False) Then

      UserSystemLoggingStateGet = False

    Else

      UserSystemLoggingStateGet = (curServerReg.Dlong <> 0)
      ec.LoggingUserMaxDays = ValCurrency(curServerReg.Dtext4)

    End If

    ec.LoggingUser = UserSystemLoggingStateGet
    ' A maximum-days value outside 1..400, including an entry that is missing or unparsable, falls
    ' back to 10.
    Select Case ec.LoggingUserMaxDays
      Case Is <= 0 : ec.LoggingUserMaxDays = 10
      Case Is > 400 : ec.LoggingUserMaxDays = 10
    End Select

  End Function

  ''' <summary>
  ''' Writes one log entry only when the engine has started, logging is on and the primary
  ''' connection is open. Every exception is swallowed, so logging never reaches the caller.
  ''' </summary>
  Friend Sub UserSystemLoggingStateAdd(ByRef Action As String, ByRef SessionID As Decimal, ByRef UserCode As String, ByRef ProfileCode As String, ByRef Description As String)

    Dim Description1 As String
    Dim LogKey As String
    Dim CurrentDate As String

    Try

      If ec.Start <= 0 Then Exit Sub
      If Not ec.LoggingUser Then Exit Sub
      If curcon.Item(curcon.PrimaryIndex).db.IdbConnection Is Nothing Then Exit Sub
      If curcon.Item(curcon.PrimaryIndex).db.IdbConnection.State <> ConnectionState.Open Then Exit Sub

      If Not _UserSystemLoggingStateAdd_LogClearAlreadyDone Then

        ' The flag is set before the purge, so a failed purge is not retried. Old "AGULOG-*"
        ' entries are removed by comparing against a cutoff date written as yyyy-MM-dd, where text
        ' order matches date order.
        _UserSystemLoggingStateAdd_LogClearAlreadyDone = True
        Try
          CurrentDate = Format(DateAdd(DateInterval.Day, -ec.LoggingUserMaxDays, Today), "yyyy-MM-dd")
          ServerRegisterDeleteExtended("AGULOG-*", LS_SERVER_REG_SEARCH.IS_NONE, 0, LS_SERVER_REG_SEARCH.IS_NONE, "", LS_SERVER_REG_SEARCH.IS_NONE, "", LS_SERVER_REG_SEARCH.IS_SMALLER_THAN, CurrentDate, False)
        Catch
        End Try
      End If

      If Action = "ERR" Then
        ' The counter starts at 0 and the exit happens above 10, so at most 11 "ERR" entries are
        ' written for each engine instance.
        If _UserSystemLoggingStateAdd_ErrMessageCount > 10 Then Exit Sub
        _UserSystemLoggingStateAdd_ErrMessageCount += 1
      End If

      ' CR, LF and tab become spaces, then one pass turns each pair of spaces into one. Four
      ' spaces end up as two, not one.
      Description1 = Replace(Replace(Replace(Replace(Description, vbCr, " "), vbLf, " "), vbTab, " "), Space(2), Space(1))

      LogKey = LE_USER_REG_LOG_FILE_TAG & UserSessionIDInStringFormat(SessionID) & ":" & Action
      If ServerRegisterCommit(LogKey, CInt(ec.Application), UniCodeStringLimitLength(Description1, 100), UniCodeStringLimitLength(UserCode & xif(ProfileCode <> "", " / " & ProfileCode, ""), 40), Format(Now, "yyyy-MM-dd HH\:mm\:ss"), UniCodeStringLimitLength(GetComputerName, 40), True, LS_SERVER_REG_COMMIT.IS_INSERT, True) Then

        ' The key is taken (an entry of this action and session, or of this action without a
        ' session, stands): the entry goes under a fresh unique ID.
        ServerRegisterCommit(LE_USER_REG_LOG_FILE_TAG & UserSessionIDInStringFormat(UniqueIDCurrency(True)) & ":" & Action, CInt(ec.Application), UniCodeStringLimitLength(Description1, 100), UniCodeStringLimitLength(UserCode & xif(ProfileCode <> "", " / " & ProfileCode, ""), 40), Format(Now, "yyyy-MM-dd HH\:mm\:ss"), UniCodeStringLimitLength(GetComputerName, 40), True, LS_SERVER_REG_COMMIT.IS_INSERT, True)

      End If

    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Formats the ID with four decimals and turns any character that is not a digit or "." into ".".
  ''' For example, a decimal comma in "12,5000" becomes "12.5000", which keeps keys the same across
  ''' locales.
  ''' </summary>
  Friend Function UserSessionIDInStringFormat(ByRef SessionID As Decimal) As String

    Dim Buffer As String
    Dim i As Short

    Buffer = Format(SessionID, "0.0000")
    For i = 1 To Len(Buffer)
      Select Case Mid(Buffer, i, 1)
        Case "0" To "9"
        Case "."
        Case Else
          Mid(Buffer, i, 1) = "."
      End Select
    Next i

    UserSessionIDInStringFormat = Buffer

  End Function

  Friend Function UserServerRegLogonKey(ByVal Application As LS_APPLICATION, ByVal SessionID As Decimal) As String

    ' A SessionID of 0 gives the pattern "-*" for all sessions of the application. Otherwise
    ' application 3 and session 12.5 give the tag followed by "03-12.5000".
    If SessionID = 0 Then
      UserServerRegLogonKey = LE_USER_REG_LOG_TAG & Format(CInt(Application), "00") & "-*"
    Else
      UserServerRegLogonKey = LE_USER_REG_LOG_TAG & Format(CInt(Application), "00") & "-" & Me.UserSessionIDInStringFormat(SessionID)
    End If

  End Function

  Friend Function UserServerRegLogonKeyGetApplication(ByVal Key As String) As LS_APPLICATION
    ' Reads the two application digits that follow the tag.
    UserServerRegLogonKeyGetApplication = CInt(Val(Mid(Key, Len(LE_USER_REG_LOG_TAG) + 1, 2)))
  End Function

  ''' <summary>
  ''' Skips the tag, the two digits and "-", then splits at the first ".". Up to four fraction
  ''' digits are kept, so "…03-12.5000:0001-02" gives 12 + 5000/10000 = 12.5. A key with no "."
  ''' makes Left fail on a negative length.
  ''' </summary>
  Friend Function UserServerRegLogonKeyGetSessionID(ByVal Key As String) As Decimal

    Dim Uint2, Frac2 As String
    Dim Value As String = Mid(Key, Len(LE_USER_REG_LOG_TAG) + 4)
    Dim AtPoint As Integer = InStr(Value, ("."))

    Uint2 = Left(Value, AtPoint - 1)
    Frac2 = Mid(Value, AtPoint + 1, 4)

    UserServerRegLogonKeyGetSessionID = CDec(Uint2) + CDec(Frac2) / 10000

  End Function

  Friend Function UserServerRegLogonConcurrentKey(ByRef Application As LS_APPLICATION, ByRef SessionID As Decimal, ByRef ProductSerialID As Integer, ByRef ModuleId As Short) As String

    ' For SessionID 0, "%" stands for any session. A serial of -1 is left out ("-%-07"); otherwise
    ' it is added as four digits ("-%:0012-07"). The module is always added as two digits.
    If SessionID = 0 Then
      If ProductSerialID = -1 Then
        UserServerRegLogonConcurrentKey = LE_USER_REG_LOG_TAG & Format(CInt(Application), "00") & "-%-" & Format(ModuleId, "00")
      Else
        UserServerRegLogonConcurrentKey = LE_USER_REG_LOG_TAG & Format(CInt(Application), "00") & "-%:" & Format(ProductSerialID, "0000") & "-" & Format(ModuleId, "00")
      End If
    Else
      UserServerRegLogonConcurrentKey = LE_USER_REG_LOG_TAG & Format(CInt(Application), "00") & "-" & Me.UserSessionIDInStringFormat(SessionID) & ":" & Format(ProductSerialID, "0000") & "-" & Format(ModuleId, "00")
    End If


  End Function

  Friend Function UserServerRegDefine(ByRef UserCode As String) As String
    ' The user code is trimmed, so codes with and without outer spaces map to the same key.
    UserServerRegDefine = LE_USER_REG_NAME_DEFINE_TAG & Trim(UserCode)
  End Function

  Friend Function UserServerRegDefineGetName(ByRef DefineKey As String) As String
    ' Drops as many leading characters as the define tag has, without checking that they match the
    ' tag.
    UserServerRegDefineGetName = Mid(DefineKey, Len(LE_USER_REG_NAME_DEFINE_TAG) + 1)
  End Function

End Class

' Decodes hex-packed text and keeps a sync check between the vision server register and each
' secondary product connection. SyncCheckRead walks the connections that SyncCheckIsPossible
' accepts and calls SyncCheckFind repeatedly to compare the unique ID held in the register with
' the one held on the product side. It then calls SyncCheckWrite to stamp both sides with a fresh
' ID and an incremented counter. The product side is a binary record file in the connection's data
' directory for Access, FoxPro and dBase engines, and a row in the lasAG_SS table for the other
' engines. A per-connection location ID, kept in a .Syl file or a lasAG_SS row, is part of the
' register key, so it must be resolved before either side is read or written, and several helpers
' return True for failure and pass results back through ByRef arguments.
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Reads Buffer from its end in four-character chunks, turns each chunk into one character from
    ''' its hex value, and appends those characters in the order read, so the output is built from
    ''' the back of the input. The chunk's position, counted from 1 at the end, picks how its
    ''' characters are reordered before conversion. A chunk that throws becomes "?", and an outer
    ''' failure returns whatever was built so far.
    ''' </summary>
    Friend Function FileDeCrypt(ByRef Buffer As String) As String
        Dim tmpValue As New System.Text.StringBuilder("")
        Dim i As Integer, j As Integer, k As Integer, l As Integer, m As String
        Try
            'if ios or android
            If IsMONO() Then
                ' If the length is not a multiple of four, the last step starts before position 1
                ' and Mid throws, so that chunk becomes "?". For example, a length of 10 gives k =
                ' 10, 6, then 2, and Mid(Buffer, -1, 4) fails.
                l = Len(Buffer)
                For k = l To 1 Step -4
                    i += 1
                    Try
                        m = Mid(Buffer, k - 3, 4)
                        Select Case True
                            ' Chunks 4, 8, 12…: every * becomes 0, then characters 2–3, 4 and 1
                            ' form the hex digits, e.g. "1*23" becomes "1023" and then "0231".
                            Case i Mod 4 = 0 'last of a quad
                                m = Replace(m, "*", "0", 1)
                                tmpValue.Append(Chr(Val("&H" & Mid(m, 2, 2) & Microsoft.VisualBasic.Right(m, 1) & Microsoft.VisualBasic.Left(m, 1))))

                            ' Chunks 2, 6, 10…: the last three characters come before the first,
                            ' e.g. "ABCD" gives "BCDA".
                            Case i Mod 2 = 0 'sencond of a pair
                                tmpValue.Append(Chr(Val("&H" & Microsoft.VisualBasic.Right(m, 3) & Microsoft.VisualBasic.Left(m, 1))))
                            Case Else
                                tmpValue.Append(Chr(Val("&H" & m)))
                        End Select
                    Catch
                        tmpValue.Append("?")
                    End Try
                Next
            Else
                ' Same chunk layout as the Mono branch, but CInt throws on text that is not valid
                ' hex, so such a chunk lands in the Catch and becomes "?".
                l = Len(Buffer)
                For k = l To 1 Step -4
                    j += 1
                    Try
                        m = Mid(Buffer, k - 3, 4)
                        Select Case True
                            Case j Mod 4 = 0 'last of a quad
                                m = Replace(m, "*", "0", 1)
                                tmpValue.Append(ChrW(CInt("&H" & Mid(m, 2, 2) & Microsoft.VisualBasic.Right(m, 1) & Microsoft.VisualBasic.Left(m, 1))))

                            Case j Mod 2 = 0 'second of a pair
                                tmpValue.Append(ChrW(CInt("&H" & Microsoft.VisualBasic.Right(m, 3) & Microsoft.VisualBasic.Left(m, 1))))
                            Case Else
                                tmpValue.Append(ChrW(CInt("&H" & m)))
                        End Select
                    Catch
                        tmpValue.Append("?")
                    End Try
                Next

            End If
            FileDeCrypt = tmpValue.ToString
        Catch
            FileDeCrypt = tmpValue.ToString

        End Try
    End Function
    ''' <summary>
    ''' Returns True when some connection still reports out of sync on the fifth consecutive
    ''' SyncCheckFind. Found is not reset between connections, so one persistent mismatch makes the
    ''' whole result True.
    ''' </summary>
    Private Function SyncCheckRead(ByRef LicenseeNo As String) As Boolean
        Dim ConIndex As Short
        Dim LocationUniqueID As Double
        Dim Counter As Decimal
        Dim Found As Boolean
        Dim Count As Short
        Dim Stamp As String = ""
        On Error GoTo errSyncCheckRead
        LogMessage("SyncCheckRead", "Start " & LicenseeNo)
        ' On this network the check runs only when the LS_BUG/SyncCheck client setting is yes;
        ' otherwise it returns False without touching any connection.
        If IsRenverexNetwork() Then
            LogMessage("", "Renverex network detected")
            ClientFind("LS_BUG", "SyncCheck", Stamp)
            If Not IsYes(Stamp) Then
                LogMessage("SyncCheckRead", "Not required as Renverex network")
                Exit Function
            End If
        End If

        For ConIndex = 1 To curcon.Count
            If SyncCheckIsPossible(ConIndex) Then
                If ec.Logging Then LogMessage("", "Doing Connection " & CStr(ConIndex))
                ' Each out-of-sync result waits 110, 120, 130, then 140 ms and checks again, so a
                ' mismatch must survive all five reads to count. The first in-sync or failed read
                ' ends the loop early.
                For Count = 1 To 5
                    If SyncCheckFind(ConIndex, Counter, LocationUniqueID, LicenseeNo) Then
                        If Count >= 5 Then
                            Found = True
                            Exit For
                        End If
                        System.Threading.Thread.Sleep(100 + Count * 10)


                    Else
                        Exit For
                    End If
                Next
                ' Runs whether or not the mismatch persisted, using the Counter and
                ' LocationUniqueID the last SyncCheckFind left. Counter is reset to 0 at the start
                ' of SyncCheckFind, so an exit there before any counter is read writes 1.
                SyncCheckWrite(ConIndex, Counter + 1, LocationUniqueID, LicenseeNo)
            End If
        Next ConIndex
SyncCheckReadExit:
        SyncCheckRead = Found
        LogMessage("SyncCheckRead", "End")
        Exit Function
' Any runtime error lands here, and the function returns False because its result is never
' assigned on this path.
errSyncCheckRead:
        SystemWarning("SyncCheckRead", "Error " & Err.Number & " " & Err.Description)
    End Function
    ''' <summary>
    ''' The empty Case keeps True for the listed database engines. The primary connection,
    ''' connections with serial ID 0, and hidden or disabled connections are then excluded.
    ''' </summary>
    Private Function SyncCheckIsPossible(ByRef ConIndex As Short) As Boolean
        SyncCheckIsPossible = True
        With curcon.Item(ConIndex)
            Select Case .Engine
                Case LS_CONNECTION.IS_MSSQL, LS_CONNECTION.IS_ORACLE, LS_CONNECTION.IS_DB2 _
                ,LS_CONNECTION.IS_ACCESS, LS_CONNECTION.IS_FOXPRO, LS_CONNECTION.IS_DBASE _
                , LS_CONNECTION.IS_SYBASE, LS_CONNECTION.IS_CONCORDE, LS_CONNECTION.IS_MYSQL
                Case Else
                    SyncCheckIsPossible = False
            End Select
            If SyncCheckIsPossible Then
                If ConIndex = curcon.PrimaryIndex Then SyncCheckIsPossible = False
                If .Serial.Id = 0 Then SyncCheckIsPossible = False
                If Not .Visible Then SyncCheckIsPossible = False
                If Not .Enabled Then SyncCheckIsPossible = False
            End If

        End With
    End Function
    ''' <summary>
    ''' True only for Access, FoxPro and dBase, which keep sync data in files under
    ''' ConnectionDataDirectory instead of the lasAG_SS table.
    ''' </summary>
    Private Function SyncCheckIsFileFormat(ByRef ConIndex As Short) As Boolean
        SyncCheckIsFileFormat = True
        With curcon.Item(ConIndex)
            Select Case .Engine
                Case LS_CONNECTION.IS_ACCESS, LS_CONNECTION.IS_FOXPRO, LS_CONNECTION.IS_DBASE
                Case Else
                    SyncCheckIsFileFormat = False
            End Select

        End With
    End Function
    ''' <summary>
    ''' Serial 12 and location 345 give the tag followed by "0012-000000000000345", so the register
    ''' key changes whenever the location ID changes.
    ''' </summary>
    Private Function SyncKeyVision(ByRef ConIndex As Short, ByRef LocationUniqueID As Double) As String
        With curcon.Item(ConIndex)
            SyncKeyVision = LE_SERIAL_REG_SYSTEM_SNYC_KEY_TAG & Format(.Serial.Id, "0000") _
            & "-" & Format(LocationUniqueID, New String("0", 15))
        End With
    End Function
    ''' <summary>
    ''' Key of the lasAG_SS row holding the location ID. SyncKeyUniqueID below keys the row holding
    ''' the unique ID, counter and licensee.
    ''' </summary>
    Private Function SyncKeyLocationID(ByRef ConIndex As Short) As String
        With curcon.Item(ConIndex)
            SyncKeyLocationID = LE_SERIAL_REG_SYSTEM_SNYC_LOCID_TAG & Format(.Serial.Id, "0000")
        End With
    End Function
    Private Function SyncKeyUniqueID(ByRef ConIndex As Short) As String
        With curcon.Item(ConIndex)
            SyncKeyUniqueID = LE_SERIAL_REG_SYSTEM_SNYC_UID_TAG & Format(.Serial.Id, "0000")
        End With
    End Function
    ''' <summary>
    ''' Puts the location ID into LocationUniqueID and returns False on success. It returns True
    ''' when the ID could not be read or stored.
    ''' </summary>
    Private Function SyncCheckLocationID(ByRef ConIndex As Short, ByRef LocationUniqueID As Double) As Boolean
        Dim Stamp As String, ConFile As Short
        Dim iSyncCheck As New LS_ALCHEMY_PRODUCT_SYNC_FILE_STRUCT
        With curcon.Item(ConIndex)
            If SyncCheckIsFileFormat(ConIndex) Then
                Stamp = .ConnectionDataDirectory & "LasAG_SS.Syl"
                ' An existing .Syl file is read as one record at position 1, and a read error or a
                ' zero ID is reported as failure.
                If FileExistsCheck(Stamp) = LS_LIBRARY.FILE_EXISTS Then
                    On Error Resume Next
                    Err.Clear()
                    ConFile = FreeFile()
                    Microsoft.VisualBasic.FileOpen(ConFile, Stamp, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    FileGet(ConFile, iSyncCheck, 1)
                    FileClose(ConFile)
                    LocationUniqueID = iSyncCheck.UniqueID
                    If Err.Number <> 0 Or LocationUniqueID = 0# Then
                        'pick it up by the primary connection DB
                        SyncCheckLocationID = True
                    Else
                        SyncCheckLocationID = False
                    End If
                    LogMessage("SyncCheckLocationID", "read file " & .ProductCode & " LocationUniqueID=" & Trim(LocationUniqueID) & " Status= " & Err.Description)
                    Exit Function
                End If
                ' With no file yet, a new ID is generated and written together with the current
                ' time, so later calls read this same ID back.
                On Error Resume Next
                Err.Clear()
                LocationUniqueID = UniqueIDNumber()
                iSyncCheck.UniqueID = LocationUniqueID
                iSyncCheck.Updated = Now
                ConFile = FreeFile()
                Microsoft.VisualBasic.FileOpen(ConFile, Stamp, OpenMode.Binary, OpenAccess.Default, OpenShare.Shared)
                FilePut(ConFile, iSyncCheck, 1)
                FileClose(ConFile)
                If Err.Number <> 0 Then
                    SyncCheckLocationID = True 'pick it up by the primary connection DB
                Else
                    SyncCheckLocationID = False
                End If
                LogMessage("SyncCheckLocationID", "Create file " & .ProductCode & " LocationUniqueID=" & Trim(LocationUniqueID) & " Status=" & Err.Description)
                Exit Function
            End If
            ' The other engines keep the location ID in lasAG_SS, so the result and the ID come
            ' from SyncCheckWriteSqlLocationID.
            SyncCheckLocationID = SyncCheckWriteSqlLocationID(ConIndex, LocationUniqueID)
            LogMessage("SyncCheckLocationID", .ProductCode & " LocationUniqueID=" & Trim(LocationUniqueID) & " Status=" & SyncCheckLocationID)
            Exit Function
        End With
    End Function
    ''' <summary>
    ''' Stamps the register entry under the vision key, and then the product side, with one freshly
    ''' generated unique ID plus the given counter and licensee. As a result, the next SyncCheckFind
    ''' sees matching IDs unless one side is changed in between.
    ''' </summary>
    Private Function SyncCheckWrite(ByRef ConIndex As Short, ByRef Counter As Decimal, ByRef LocationUniqueID As Double, ByRef LicenseeNo As String) As Boolean
        Dim Stamp As String, ConFile As Short
        Dim iSyncCheck As New LS_ALCHEMY_PRODUCT_SYNC_FILE_STRUCT
        Dim thisUniqueID As Double
        thisUniqueID = UniqueIDNumber()
        Stamp = ""
        ' Without a location ID the vision key cannot be built, so a failed lookup leaves both
        ' sides unwritten.
        If LocationUniqueID = 0# Then
            If SyncCheckLocationID(ConIndex, LocationUniqueID) Then Exit Function
        End If
        ServerRegisterCommit(SyncKeyVision(ConIndex, LocationUniqueID), 0, "", Trim(thisUniqueID), Trim(Counter), LicenseeNo, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
        With curcon.Item(ConIndex)
            ' The file holds a single record at position 1 that is overwritten each time, and file
            ' errors are swallowed by On Error Resume Next.
            If SyncCheckIsFileFormat(ConIndex) Then
                Stamp = .ConnectionDataDirectory & "LasAG_SS.Syc"
                LogMessage("SyncCheckWrite", .ProductCode & " UniqueID=" & Trim(thisUniqueID) & " Counter=" & Counter & " File=" & Stamp)
                iSyncCheck.Counter = Counter
                iSyncCheck.UniqueID = thisUniqueID
                iSyncCheck.LicenseeNo = LicenseeNo
                On Error Resume Next
                Err.Clear()
                ConFile = FreeFile()
                Microsoft.VisualBasic.FileOpen(ConFile, Stamp, OpenMode.Binary, OpenAccess.Default, OpenShare.Shared)
                FilePut(ConFile, iSyncCheck, 1)
                FileClose(ConFile)
                Exit Function
            End If
            LogMessage("SyncCheckWrite", .ProductCode & " UniqueID=" & Trim(thisUniqueID) & " Counter=" & Counter & " LicenseeNo=" & LicenseeNo)
            SyncCheckWriteSql(ConIndex, thisUniqueID, Counter, LicenseeNo)
        End With
    End Function
    ''' <summary>
    ''' Returns True only when the register and product IDs differ while the licensee numbers match,
    ''' trimmed and case-insensitive. Failing to resolve the location, find the register entry or
    ''' read the product side returns False. When the product side is read, Counter ends holding its
    ''' counter.
    ''' </summary>
    Private Function SyncCheckFind(ByRef ConIndex As Short, ByRef Counter As Decimal, ByRef LocationUniqueID As Double, ByVal LicenseeNo As String) As Boolean
        Dim Stamp As String, SystemStamp As String, ConFile As Short
        Dim iSyncCheck As New LS_ALCHEMY_PRODUCT_SYNC_FILE_STRUCT
        Stamp = ""
        SystemStamp = ""
        Counter = 0D
        Dim Count As Short
        Dim thisUniqueID As Double = 0
        LocationUniqueID = 0   'the register location id for vision
        SyncCheckFind = False
        If SyncCheckLocationID(ConIndex, LocationUniqueID) Then Exit Function
        ' A True result ends the check as not out of sync. Otherwise curServerReg holds the entry,
        ' whose Dtext2 and Dtext3 supply the register's ID and counter.
        If ServerRegisterFind(SyncKeyVision(ConIndex, LocationUniqueID), False, "", False, Nothing, False) Then Exit Function
        thisUniqueID = ValDouble(Me.curServerReg.Dtext2)
        Counter = ValDouble(Me.curServerReg.Dtext3)

        With curcon.Item(ConIndex)
            If SyncCheckIsFileFormat(ConIndex) Then
                Stamp = .ConnectionDataDirectory & "LasAG_SS.Syc"
                LogMessage("SyncCheckFind", .ProductCode & " " & Trim(thisUniqueID) & " File=" & Stamp)
                If FileExistsCheck(Stamp) <> LS_LIBRARY.FILE_EXISTS Then
                    Exit Function
                Else
                    ' Up to four read attempts are made. After failures 1–3 it waits 110, 120,
                    ' then 130 ms, and a fourth failure returns False.
                    Do Until Count > 4
                        On Error Resume Next
                        Err.Clear()
                        ConFile = FreeFile()
                        Microsoft.VisualBasic.FileOpen(ConFile, Stamp, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                        FileGet(ConFile, iSyncCheck, 1)
                        FileClose(ConFile)
                        If Err.Number <> 0 Then
                            Count += 1
                            If Count < 4 Then
                                System.Threading.Thread.Sleep(100 + Count * 10)
                                'wait 
                            Else
                                Exit Function
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    ' Replaces the counter taken from the register, so the value passed back is
                    ' the product file's.
                    Counter = iSyncCheck.Counter
                    SystemStamp = Trim(iSyncCheck.LicenseeNo)
                End If
            Else
                ' The ID, counter and licensee are filled from the lasAG_SS row, and a True result
                ' ends with False.
                If SyncCheckFindSQL(ConIndex, iSyncCheck.UniqueID, Counter, SystemStamp) Then Exit Function
            End If
            If iSyncCheck.UniqueID <> thisUniqueID Then
                If Trim(SystemStamp) = "" Then
                    LogMessage("SyncCheckFind", "Different location id's and Licensee No is blank so old system" & vbLf & _
                            " product uniqueID=" & iSyncCheck.UniqueID & "Vision ID=" & thisUniqueID & vbLf & _
                            "Productd Licensee No=" & SystemStamp & " Vision Licensee No=" & LicenseeNo)
                End If
                ' A licensee mismatch, including a blank product licensee against a non-blank one,
                ' is logged and returned as not out of sync.
                If UCase(Trim(LicenseeNo)) <> UCase(Trim(SystemStamp)) Then
                    LogMessage("SyncCheckFind", "Different location id's but Licensee No's are different also" & vbLf & _
                       " product uniqueID=" & iSyncCheck.UniqueID & "Vision ID=" & thisUniqueID & vbLf & _
                       "Productd Licensee No=" & SystemStamp & " Vision Licensee No=" & LicenseeNo)
                    Exit Function
                End If
                SyncCheckFind = True
                LogMessage("SyncCheckFind", "Out of sync!! " & .ProductDesc & " product uniqueID=" & iSyncCheck.UniqueID & " Vision uniqueID=" & thisUniqueID & vbLf & _
                           "Productd Licensee No=" & SystemStamp & " Vision Licensee No=" & LicenseeNo)
            End If
        End With


    End Function
    ''' <summary>
    ''' Reads the location ID from the row under the location key. If there is no row, the value is
    ''' zero or the read throws, it generates a new ID, deletes any row with that key and inserts a
    ''' fresh one. It returns False when an ID is available and True when the insert fails.
    ''' </summary>
    Private Function SyncCheckWriteSqlLocationID(ByRef ConIndex As Short, ByRef LocationUniqueID As Double) As Boolean
        Dim Stamp As String, LSSQL As String, LSKey As String
        Dim LSVision As System.Data.IDataReader = Nothing
        LSSQL = ""
        Try
            LSKey = Sc(ConIndex, SyncKeyLocationID(ConIndex))
            Try
                LSSQL = "SELECT * FROM lasAG_SS  WHERE KEY_ID='" & LSKey & "'"
                ConnectOpenIDataReader(ConIndex, LSVision, LSSQL)
                If LSVision.Read Then
                    Stamp = LSVision("DAT_TEXT2")
                    LocationUniqueID = Val(Stamp)
                    If LocationUniqueID <> 0 Then
                        LogMessage("SyncCheckWriteSqlLocationID", "Found key " & LSKey & " " & LocationUniqueID)
                        Return False
                    End If
                End If
            Catch
            End Try
            LocationUniqueID = UniqueIDNumber()
            LogMessage("SyncCheckWriteSqlLocationID", "Create new key " & LSKey & " " & LocationUniqueID)
            Try
                LSSQL = "DELETE FROM lasAG_SS  WHERE KEY_ID='" & LSKey & "'"
                ConnectExecuteIDbCommand(ConIndex, LSSQL, True, False)
            Catch
            End Try
            Try
                ' The VALUES list is positional, so it relies on the table's column order. The
                ' 15-digit padded ID sits where the SyncCheckWriteSql insert puts the unique ID
                ' that its UPDATE writes to DAT_TEXT2.
                LSSQL = "INSERT INTO lasAG_SS  VALUES ('" & LSKey & "',0,' ','" & Format(LocationUniqueID, New String("0", 15)) & "',' ',' ')" & vbLf
                ConnectExecuteIDbCommand(ConIndex, LSSQL, True, False)
                Return False
            Catch ex As Exception
                With curcon.Item(ConIndex)
                    LogMessage("ERROR", "SyncCheckWriteSqlLocationID failed to update lasAG_SS table in " & .ProductDesc & vbLf & "Error=" & Err.Number & " " & Err.Description & vbLf & LSSQL)
                End With
                Return True
            End Try
        Catch ex As Exception
        Finally
            ' Closes the reader on every path, including the early Return False after a successful
            ' read.
            sql_IDataReaderClose(LSVision)
        End Try
    End Function
    ''' <summary>
    ''' Inserts or updates the row holding the unique ID, counter and licensee, and returns True
    ''' when the command fails.
    ''' </summary>
    Private Function SyncCheckWriteSql(ByRef ConIndex As Short, ByRef UniqueID As Double, ByRef Counter As Decimal, ByRef LicenseeNo As String) As Boolean
        Dim LSSQL As String, LSKey As String
        LSKey = Sc(ConIndex, SyncKeyUniqueID(ConIndex))
        ' A True result from SyncCheckFindSQL is taken to mean no row exists, so an INSERT is
        ' built. The literal arguments discard whatever values it reports.
        If SyncCheckFindSQL(ConIndex, 0, 0, "") Then
            ' The licensee is stored with a trailing space, which SyncCheckFind trims away before
            ' comparing licensee numbers.
            LSSQL = "INSERT INTO lasAG_SS  VALUES ('" & LSKey & "',0,' ','" & Trim(UniqueID) & "','" & Trim(Counter) & "','" & Sc(ConIndex, LicenseeNo) & " ')" & vbLf
        Else
            LSSQL = "UPDATE lasAG_SS SET DAT_TEXT2='" & Trim(UniqueID) & "',DAT_TEXT3='" & Trim(Counter) & "', DAT_TEXT4='" & Sc(ConIndex, LicenseeNo) & " ' WHERE KEY_ID='" & LSKey & "'"
        End If
        On Error Resume Next
        Err.Clear()
        ConnectExecuteIDbCommand(ConIndex, LSSQL, True, False)
        If Err.Number <> 0 Then
            With curcon.Item(ConIndex)
                LogMessage("ERROR", "SyncCheckWriteSQL failed to update lasAG_SS table in " & .ProductDesc & vbLf & "Error=" & Err.Number & " " & Err.Description & vbLf & LSSQL)
            End With
            Return True
        End If
        Return False
    End Function

End Class

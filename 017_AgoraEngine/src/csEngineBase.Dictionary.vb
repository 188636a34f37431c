' Stores and reads dictionary entries: one header row per code in lasAG_DICT_1 and one text row
' per TRANS_ID in lasAG_DICT_2, both loaded into the shared curdict record through the shared
' reader _DictionaryDr. A single lookup runs DictMainFind, then DictMainTransfer, then
' DictItemTransfer. A full scan calls DictMainFindALL once, then loops on DictMainFindAllEof and
' DictMainFindAllMoveNext, reading items on a separate reader so the header reader keeps its
' place. DictItemFindSmart splits a coded string into a code plus parameters in DictParm, fetches
' its text for ec.Translation with a fallback to TRANS_ID 0, and substitutes the %%n markers. Any
' call that reopens _DictionaryDr ends a scan in progress.
Partial Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Removes the header row and every item row for Code without checking for other codes.
    ''' DictMainUpdate calls it first so the inserts that follow replace the entry rather than
    ''' duplicate it. A failing delete is reported through SystemWarning and not raised.
    ''' </summary>
    Sub DictMainDelete(ByRef Code As String)
        'Used by fixed field definitions where a seperate code is used for every field
        'Deletes the dictionary code ONLY of another code has already been used for the
        'same information; the original info is NOT over-written.
        On Error GoTo LocalError

        ConnectExecuteIDbCommandPrimary("DELETE FROM lasAG_DICT_1 WHERE CODE = '" & Scp(Code) & "'", True)
        ConnectExecuteIDbCommandPrimary("DELETE FROM lasAG_DICT_2 WHERE CODE = '" & Scp(Code) & "'", True)

        Exit Sub
LocalError:
        SystemWarning("DictMainDelete", "Can't delete Code [" & Code & "]" & vbLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Writes curdict to both tables. Returns False on success and True when the code is blank or
    ''' an error reached LocalError, so callers must treat True as failure.
    ''' </summary>
    Function DictMainUpdate() As Boolean
        On Error GoTo LocalError

        Dim Value As LS_LANGUAGE
        Dim SqlString As String
        Dim AnyValues As Boolean
        Const SqlInsert As String = "INSERT INTO lasAG_DICT_2 VALUES( '"

        DictMainUpdate = True
        If Trim$(curdict.Code) = "" Then Exit Function

        If ec.Logging Then LogMessage("DictMainUpdate", "Code=" & curdict.Code & " Comment=" & curdict.Comment)

        DictMainDelete(curdict.Code)

        ' All sixteen slots 0 to 15 get a row, with Block fixed at 1, even when the description is
        ' blank. AnyValues only records whether any description had text.
        For Value = 0 To 15
            If Trim$(curdict.Item(Value).Description) <> "" Then AnyValues = True
            SqlString = SqlInsert & Scp(curdict.Code) & "'," & Value & ",1,'" & Scp(curdict.Item(Value).Description) & "')" & vbLf
            ConnectExecuteIDbCommandPrimary(SqlString, True)
        Next

        ' The header row is written only when at least one description has text. An entry with no
        ' text keeps its item rows but gets no lasAG_DICT_1 row, so DictMainFindALL will not
        ' return it.
        If AnyValues Then

            SqlString = "INSERT INTO lasAG_DICT_1 VALUES( '" & Scp(curdict.Code) & "','" & Scp(curdict.Comment) & "','" & Scp(curdict.CreatedBy) & "','" & Scp(curdict.UpdatedBy) & "'," & sql_DatePrimary(curdict.Created) & "," & sql_DatePrimary(curdict.Updated) & "," & curdict.Locked & ")" & vbLf
            ' The first header insert is allowed to fail. On failure it is retried with CreatedBy
            ' and UpdatedBy cut to three characters, so "ADMIN" becomes "ADM". The handler is
            ' restored before the retry so that a second failure goes to LocalError.
            On Error Resume Next
            Err.Clear()
            ConnectExecuteIDbCommandPrimary(SqlString, True)
            If Err.Number Then
                On Error GoTo LocalError
                SqlString = "INSERT INTO lasAG_DICT_1 VALUES( '" & Scp(curdict.Code) & "','" & Scp(curdict.Comment) & "','" & Scp(Left(curdict.CreatedBy, 3)) & "','" & Scp(Left(curdict.UpdatedBy, 3)) & "'," & sql_DatePrimary(curdict.Created) & "," & sql_DatePrimary(curdict.Updated) & "," & curdict.Locked & ")" & vbLf
                ConnectExecuteIDbCommandPrimary(SqlString, True)
            End If
        End If

        ' Reaching this line means every statement ran, hence False for success.
        DictMainUpdate = False

        Exit Function

LocalError:
        SystemWarning("DictMainUpdate", "Error " & Err.Number & " " & Err.Description & vbLf & SqlString)
    End Function


    Sub DictClose()
        sql_IDataReaderClose(_DictionaryDr)
    End Sub 'MainDictClose


    ''' <summary>
    ''' Opens the shared reader over all headers in code order and loads the first one into curdict
    ''' along with its items. Returns True when the table yields no row. The reader stays open for
    ''' DictMainFindAllMoveNext; on an exception it is closed and the function returns False.
    ''' </summary>
    Function DictMainFindALL() As Boolean

        '===============================================================================================================
        ' NAME:         DictMainFindALL
        DictMainFindALL = False

        Try

            'MOVE to FIRST record in file :)

            Call DictClose()

            Call ConnectOpenIDataReaderPrimary(_DictionaryDr, "SELECT * FROM lasAG_DICT_1 ORDER BY CODE")

            DictMainTransfer()
            DictMainFindAllItemTransfer()

            If curdict.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then
                DictMainFindALL = True
            End If

        Catch Ex As Exception

            sql_IDataReaderClose(_DictionaryDr)

        End Try

    End Function


    Sub DictMainFindAllItemTransfer()
        '===============================================================================================================
        ' NAME:         DictMainFindAllItemTransfer
        '
        'Multiple Lines
        Dim Value As LS_LANGUAGE
        ' A local reader keeps _DictionaryDr on the current header during a DictMainFindALL scan.
        Dim _DictionaryItemDr As IDataReader = Nothing

        Try

            ' Skipped when no header was loaded. Item slots that have no row in lasAG_DICT_2 keep
            ' the values DictMainTransfer initialized.
            If (curdict.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET) Then Exit Sub

            Call ConnectOpenIDataReaderPrimary(_DictionaryItemDr, "SELECT * FROM lasAG_DICT_2 WHERE CODE = '" & Scp(curdict.Code) & "' ORDER BY CODE,TRANS_ID")

            Do While _DictionaryItemDr.Read

                Value = _DictionaryItemDr("TRANS_ID")
                curdict.Item(Value).Block = _DictionaryItemDr("Block")
                curdict.Item(Value).Description = RTrim(_DictionaryItemDr("Description"))


            Loop

            sql_IDataReaderClose(_DictionaryItemDr)

        Catch Ex As Exception

            sql_IDataReaderClose(_DictionaryItemDr)

        End Try


    End Sub
    ''' <summary>
    ''' True once the scan has run past the last header, and the shared reader is closed at that
    ''' point, so a DictMainFindAllEof/DictMainFindAllMoveNext loop needs no separate close.
    ''' </summary>
    Function DictMainFindAllEof() As Boolean

        DictMainFindAllEof = (curdict.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET)

        If DictMainFindAllEof = True Then Call DictClose()

    End Function

    Sub DictMainFindAllMoveNext()
        '===============================================================================================================
        ' NAME:         DictMainFindAllMoveNext
        '

        'MOVE to NEXT record in file :)
        If curdict.CurrentSet <> LE_CURRENT_RECORD.IS_NOT_SET Then

            DictMainTransfer()

            DictMainFindAllItemTransfer()

        End If

    End Sub

    ''' <summary>
    ''' A closed reader counts as end of data. Any exception, such as a reader that was never
    ''' opened, is also treated as end.
    ''' </summary>
    Function DictEof() As Boolean

        Try
            DictEof = _DictionaryDr.IsClosed
        Catch
            Return True
        End Try


    End Function

    ''' <summary>
    ''' Loads one entry into curdict. Returns True when the header is missing or an exception
    ''' occurs, and False for a blank Code without touching curdict.
    ''' </summary>
    Function DictMainFind(ByRef Code As String) As Boolean
        '===============================================================================================================
        ' NAME:         DictMainFind
        '
        DictMainFind = False

        Try

            If Trim$(Code) = "" Then GoTo Exit_DictMainFind

            Call DictClose()

            Call ConnectOpenIDataReaderPrimary(_DictionaryDr, "SELECT * FROM lasAG_DICT_1 WHERE CODE = '" & Scp(Code) & "'")

            DictMainTransfer()

            Call DictClose()

            ' Items are read only after the header reader is closed, because both use
            ' _DictionaryDr.
            Call ConnectOpenIDataReaderPrimary(_DictionaryDr, "SELECT * FROM lasAG_DICT_2 WHERE CODE = '" & Scp(Code) & "' ORDER BY CODE,TRANS_ID")

            ' DictItemTransfer closes the reader when rows run out, which is what makes DictEof
            ' end this loop.
            Do While Not DictEof()
                DictItemTransfer()
            Loop

            Call DictClose()

            If curdict.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET Then
                DictMainFind = True
            End If

Exit_DictMainFind:
        Catch Ex As Exception

            DictMainFind = True
            Call DictClose()

        End Try

    End Function


    ''' <summary>
    ''' Example: "&lt;&lt;MSG|A|B&gt;&gt;" grooms to the code "MSG" with parameters A and B, and the
    ''' returned text has %%1 and %%2 replaced by them.
    ''' </summary>
    Function DictItemFindSmart(ByRef Code As String) As String
        '===============================================================================================================
        ' NAME:         DictItemFindSmart
        '

        Dim NewCode As String = DictCodeGroom(Code)

        If Trim(NewCode) = "" Then
            Return ""
        End If

        Dim txt As String = DictItemFindSmartText(NewCode)

        DictParmaterReplace(txt)

        DictItemFindSmart = txt

    End Function

    ''' <summary>
    ''' Returns the Description for Code in ec.Translation. If that row is missing or blank and
    ''' ec.Translation isn't 0, it falls back to TRANS_ID 0. If nothing has text, the result is "!!"
    ''' plus the code, for example "!!MSG".
    ''' </summary>
    Function DictItemFindSmartText(ByRef Code As String) As String
        On Error GoTo LocalError

        Dim Lang As Short
        Dim SqlString As String = "SELECT * FROM lasAG_DICT_2 WHERE CODE = '" & Scp(Code) & "'" & vbLf & "AND TRANS_ID = " & ec.Translation & vbLf & "ORDER BY CODE,TRANS_ID"

        DictClose()
        Call ConnectOpenIDataReaderPrimary(_DictionaryDr, SqlString)

        If DictItemFindSmartNothingFound() Then

            DictItemFindSmartText = "!!" & Code

            If ec.Translation <> 0 Then

                SqlString = "SELECT * FROM lasAG_DICT_2 WHERE CODE = '" & Scp(Code) & "'" & vbLf & "AND TRANS_ID = " & 0 & vbLf & "ORDER BY CODE,TRANS_ID"

                DictClose()
                Call ConnectOpenIDataReaderPrimary(_DictionaryDr, SqlString)

                If DictItemFindSmartNothingFound() Then
                    Call DictClose()
                    Exit Function

                Else

                    DictItemFindSmartText = RTrim(_DictionaryDr("Description"))
                End If


            End If

        Else
            DictItemFindSmartText = RTrim(_DictionaryDr("Description"))
        End If

        Call DictClose()



        Exit Function
LocalError:

        If Lang = 0 Then
            Lang = -1
        End If


        ' The error is reported through SystemError and the reader is closed; the result is
        ' whatever was assigned before the failure.
        SystemError("DictItemFindSmartText", SqlString & vbLf & Err.Description)
        DictClose()

    End Function
    ''' <summary>
    ''' Advances _DictionaryDr by one row and returns True for no row, a null Description, or one of
    ''' only spaces. When it returns False, the reader stays on that row so the caller can read its
    ''' Description.
    ''' </summary>
    Function DictItemFindSmartNothingFound() As Boolean

        If _DictionaryDr.Read() = False Then Return True

        If IsDBNull(_DictionaryDr("Description")) Then
            Return True
        Else
            If Trim$(_DictionaryDr("Description")) = "" Then Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' Reads the next header from _DictionaryDr into curdict. curdict is reset from curdict_Clear
    ''' and initialized in both branches, so no field from the previous entry survives.
    ''' </summary>
    Sub DictMainTransfer()

        '===============================================================================================================
        ' NAME:         DictMainTransfer
        '
        If _DictionaryDr.Read = False Then
            curdict = curdict_Clear
            curdict.Initialize()
            curdict.CurrentSet = LE_CURRENT_RECORD.IS_NOT_SET
            Exit Sub
        End If

        curdict = curdict_Clear
        curdict.Initialize()
        curdict.CurrentSet = LE_CURRENT_RECORD.IS_SET

        curdict.Code = RTrim(_DictionaryDr("Code"))

        ' Tries column "Comments" first, then "Comment" if that read fails. On Error Resume Next
        ' stays in effect for the rest of the sub, so any failing read below leaves its field at
        ' the initialized value instead of raising.
        On Error Resume Next
        Err.Clear()
        curdict.Comment = RTrim(_DictionaryDr("Comments"))
        If Err.Number Then
            curdict.Comment = RTrim(_DictionaryDr("Comment"))
        End If

        curdict.CreatedBy = RTrim(_DictionaryDr("USERID_CRT"))
        curdict.UpdatedBy = RTrim(_DictionaryDr("USERID_UPD"))

        curdict.Updated = _DictionaryDr("Updated")
        curdict.Created = _DictionaryDr("Created")

        curdict.Locked = _DictionaryDr("USER_LOCK")


    End Sub
    ''' <summary>
    ''' Reads one item row into curdict. At end of data it closes the reader, which is how DictEof
    ''' signals the end to DictMainFind.
    ''' </summary>
    Sub DictItemTransfer()
        '===============================================================================================================
        ' NAME:         DictItemTransfer
        '

        'TRANS_ID,Block, Description
        If _DictionaryDr.Read() = False Then
            DictClose()

            Exit Sub
        End If

        Dim id As LS_LANGUAGE = _DictionaryDr("TRANS_ID")
        Dim i As Integer = id
        curdict.Item(i).Block = _DictionaryDr("Block")
        curdict.Item(i).Description = RTrim(_DictionaryDr("Description"))


    End Sub
    ''' <summary>
    ''' Returns the bare code from a coded string and fills DictParm with up to 30 parameters. The
    ''' delimiter is "|" when present, otherwise ",".
    ''' </summary>
    Function DictCodeGroom(ByRef Code As String) As String

        DictParm.Count = 0

        If (Trim(Code) = "") Then
            Return Code
        End If

        Dim Delimiter As String = xif(InStr(Code, "|") > 0, "|", ",")

        'split
        Dim B As Short = InStr(Code, Delimiter)
        ' Each parameter runs from a delimiter to the next delimiter, else to ">>", else to the
        ' end of the string. Trace of "<<MSG|A|B>>": B=6 and E=8 give "A"; then B=8, and with no
        ' further "|" E=10 at ">>", giving "B".
        While (B <> 0 And B < Len(Code))
            Dim E As Short = InStr(B + 1, Code, Delimiter)

            If (E = 0) Then
                E = InStr(B + 1, Code, ">>")
            End If
            ' When the closing ">>" is followed by another ">>", E moves past the first pair so a
            ' nested code keeps its markers. In "<<MSG|<<SUB>>>>" the parameter becomes "<<SUB>>",
            ' which DictParmaterReplace later looks up.
            If (E = 0) Then
                E = (Len(Code) + 1)
            ElseIf (Mid(Code, E, 4) = ">>>>") Then
                'Problems with more than one text near each other
                E = E + 2
            End If
            If (E) Then
                ' Parameters beyond the 30th are dropped.
                If (DictParm.Count >= 30) Then
                    Exit While
                End If

                DictParm.Count += 1
                ' Items are initialized only when the first parameter is found; with no
                ' parameters, Count stays 0.
                If (DictParm.Count = 1) Then DictParm.Initialize()
                ' Two adjacent delimiters give an empty parameter.
                If (E = B + 1) Then
                    DictParm.Item(DictParm.Count) = ""
                ElseIf E - B - 1 < 1 Then
                    'This caused an error
                    'To do then here was a | at the end of the string
                    LogMessage("ERROR", "DictCodeGroom [" & Code & "]")
                Else
                    DictParm.Item(DictParm.Count) = Mid(Code, B + 1, E - B - 1)
                End If
            End If
            B = B + 1
            If (B >= Len(Code)) Then Exit While
            B = InStr(B, Code, Delimiter)
        End While

        ' The code is the text after an optional leading "<<", cut at the first ">>", "|" or ",",
        ' then trimmed. For example, "<<MSG|A|B>>" gives "MSG".
        Dim newcode As String = Trim(Code)

        If (Left(newcode, 2) = "<<") Then newcode = Mid(newcode, 3)

        B = InStr(newcode, ">>")
        If (B) Then newcode = Left(newcode, B - 1)
        B = InStr(newcode, "|")
        If (B) Then newcode = Left(newcode, B - 1)
        B = InStr(newcode, ",")
        If (B) Then newcode = Left(newcode, B - 1)

        DictCodeGroom = Trim(newcode)

    End Function

    ''' <summary>
    ''' Replaces each %%n in Description with DictParm item n. It counts down so "%%1" can't match
    ''' the start of "%%10": with ten parameters, %%10 is replaced before %%1.
    ''' </summary>
    Sub DictParmaterReplace(ByRef Description As String)

        If InStr(Description, "%%") = 0 Then Exit Sub

        Dim i As Short

        For i = DictParm.Count To 1 Step -1
            ' A parameter wrapped in "<<...>>" is itself a code. Its markers are stripped and it
            ' is replaced by its dictionary text, so "<<SUB>>" becomes the text of SUB. A bare
            ' "<<>>" is left as is.
            If (Left(DictParm.Item(i), 2) = "<<" And Right(DictParm.Item(i), 2) = ">>" And DictParm.Item(i) <> "<<>>") Then
                DictParm.Item(i) = Mid(DictParm.Item(i), 3, Len(DictParm.Item(i)) - Len("<<>>"))
                DictParm.Item(i) = DictItemFindSmartText(DictParm.Item(i))
            End If
            Description = Replace(Description, "%%" & i, DictParm.Item(i))
        Next i

        ' Any %%1 to %%30 markers left without a parameter are removed, again from the highest
        ' number down.
        If InStr(Description, "%%") = 0 Then Exit Sub

        For i = 30 To 1 Step -1
            Description = Replace(Description, "%%" & i, "")
            If InStr(Description, "%%") = 0 Then Exit Sub
        Next

    End Sub


End Class

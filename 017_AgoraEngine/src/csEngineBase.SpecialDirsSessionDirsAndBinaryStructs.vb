Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Agora.Engine.csEngineConstants

Partial Friend Class csEngineBase 'BIN.CLS
    Inherits csEngineBaseGlobals


    ''' <summary>
    ''' Unknown categories return an empty string. Every other branch ends in a backslash except
    ''' IS_WINDOWS, which keeps the separator that stood before "system32".
    ''' </summary>
    Public Function GetSpecialDir(ByRef Category As LS_SPECIAL_DIR) As String

        Select Case Category
            Case LS_SPECIAL_DIR.IS_APPDATA
                GetSpecialDir = GetUserAppDataDir()
            Case LS_SPECIAL_DIR.IS_PERSONAL
                GetSpecialDir = GetUserDocumentsDir()
            Case LS_SPECIAL_DIR.IS_PROGRAM_FILES
                GetSpecialDir = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\"
            Case LS_SPECIAL_DIR.IS_PROGRAM_FILES_COMMON
                GetSpecialDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\"
            Case LS_SPECIAL_DIR.IS_SYSTEM
                GetSpecialDir = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\"
            Case LS_SPECIAL_DIR.IS_PROGRAMS
                GetSpecialDir = Environment.GetFolderPath(Environment.SpecialFolder.Programs) & "\"
            Case LS_SPECIAL_DIR.IS_DESKTOP
                GetSpecialDir = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
            Case LS_SPECIAL_DIR.IS_WINDOWS
                ' Lower-cases the system path and strips "system32". For example,
                ' "C:\Windows\System32" becomes "c:\windows\". The result is always lower case.
                GetSpecialDir = Replace(Environment.GetFolderPath(Environment.SpecialFolder.System).ToLower, "system32", "")
            Case Else
                GetSpecialDir = ""
        End Select
    End Function

    '===================
    Public Function GetUserAppDataDir() As String
        '===================

        If _GetUserAppDataDir_AlreadyDone Then
            ' An empty result is not cached, so the next call asks the system again.
            If _GetUserAppDataDir_LastValue <> "" Then
                'use the value we gathered the last time
                GetUserAppDataDir = _GetUserAppDataDir_LastValue
                Exit Function
            End If
        End If

        ' The value is worked out once per instance and reused, with a backslash appended.
        _GetUserAppDataDir_AlreadyDone = True

        _GetUserAppDataDir_LastValue = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\"
        GetUserAppDataDir = _GetUserAppDataDir_LastValue

    End Function

    '==================
    Public Function GetUserDocumentsDir() As String
        '==================

        If _GetUserDocumentsDir_AlreadyDone Then
            ' As with the application data folder, an empty result is looked up again on the next
            ' call.
            If _GetUserDocumentsDir_LastValue <> "" Then
                'use the value we gathered the last time
                GetUserDocumentsDir = _GetUserDocumentsDir_LastValue
                Exit Function
            End If
        End If

        _GetUserDocumentsDir_AlreadyDone = True

        _GetUserDocumentsDir_LastValue = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\"
        GetUserDocumentsDir = _GetUserDocumentsDir_LastValue

    End Function

    '=========================
    Public Function ValDouble(ByVal Value As String) As Double
        '=========================
        Dim tempValue As Double
        ' Empty or all-space input returns 0 without any conversion.
        If RTrim(Value) = "" Then
            ValDouble = 0
            Exit Function
        End If

        ' The decimal separator is read once per instance by formatting 1.2 under the current
        ' culture and taking the second character. A comma culture yields ",". A later culture
        ' change is not picked up.
        If Not _ValDouble_SepDone Then
            _ValDouble_SepDone = True
            _ValDouble_DecSep = Mid(Format(1.2, "0.0"), 2, 1)
        End If

        ' A failed CDbl below leaves tempValue unchanged and sets Err, which is tested after each
        ' attempt.
        On Error Resume Next
        Err.Clear()

        ' Periods are first turned into the local separator, so in a comma culture "3.5" is
        ' converted as "3,5".
        If _ValDouble_DecSep <> "." Then
            'separator is not a period
            'so try and convert with the language separator
            tempValue = CDbl(Replace(Value, ".", _ValDouble_DecSep, 1, -1, CompareMethod.Binary))
            If Err.Number Then
                'that failed, so try switching the separator
                Err.Clear()
                ' Second try with the text exactly as given, in case it was already in local form.
                tempValue = CDbl(Value)
                ' Val never fails. It reads up to the first character it cannot use, after local
                ' separators have been turned back into periods.
                If Err.Number Then
                    'that also failed
                    'so use Val(), as a last resort
                    tempValue = Val(Replace(Value, _ValDouble_DecSep, ".", 1, -1, CompareMethod.Binary))
                    ValDouble = tempValue
                    Exit Function
                End If
            End If
            ValDouble = tempValue
            Exit Function
        Else
            'separator is a period
            'first try converting with period separator
            tempValue = CDbl(Value)
            ' Here the separator is already a period, so the Replace changes nothing and Val reads
            ' the raw text.
            If Err.Number Then
                'that failed, so switch separator
                tempValue = Val(Replace(Value, _ValDouble_DecSep, ".", 1, -1, CompareMethod.Binary))
            Else
                'the period separated conversion worked
                'so simply use that value

            End If
            ValDouble = tempValue
            Exit Function

        End If

    End Function
    Public Function ValCurrency(ByVal Value As String) As Decimal
        Dim tempValue As Decimal
        If RTrim(Value) = "" Then
            ValCurrency = 0
            Exit Function
        End If

        ' Same one-time separator detection as ValDouble, cached separately.
        If Not _ValCurrency_SepDone Then
            _ValCurrency_SepDone = True
            _ValCurrency_DecSep = Mid(Format(1.2, "0.0"), 2, 1)
        End If
        Try

            If _ValCurrency_DecSep <> "." Then
                'separator is not a period
                'so try and convert with the language separator
                tempValue = CDec(Replace(Value, ".", _ValCurrency_DecSep, 1, -1, CompareMethod.Binary))
            Else
                tempValue = CDec(Value)
            End If
        Catch
            ' The fallbacks run in this order: raw text, local separator swapped to a period, then
            ' Val. The first that converts wins.
            Try
                tempValue = CDec(Value)
            Catch
                Try
                    tempValue = CDec(Replace(Value, _ValCurrency_DecSep, ".", 1, -1, CompareMethod.Binary))
                Catch
                    ' Val returns a Double, which is widened to Decimal on assignment.
                    tempValue = Val(Replace(Value, _ValCurrency_DecSep, ".", 1, -1, CompareMethod.Binary))
                End Try
            End Try
        End Try
        ValCurrency = tempValue
    End Function

    '================================
    Public Function FileNameGetTemp(ByVal BaseFileName As String) As String
        '================================
        Dim retval As String

        ' The session id makes names from concurrent sessions differ. The same BaseFileName in one
        ' session always yields the same name.
        If BaseFileName = "" Then
            'a common temp filename is wanted
            retval = GetTempDir() & "LasAgTemp" & ec.SessionIdThread & ".$$$"   'included session uniqueness in the name
        Else
            'a user specific tempfile is wanted
            retval = GetTempDir() & "LasAgTemp" & BaseFileName & ec.SessionIdThread & ".$$$"  'included session uniqueness in the name
        End If
        FileNameGetTemp = retval
    End Function

    '=================================
    Public Function FileNameGrooming(ByVal Filename As String) As String
        '=================================
        Dim i As Short
        Dim retval As String
        Dim illegal As String

        retval = ""
        ' These nine characters are removed, not replaced. For example, "a:b?.txt" becomes
        ' "ab.txt".
        illegal = "/\:*?<>|" & Chr(34)

        For i = 1 To Len(Filename)
            If InStr(illegal, Mid(Filename, i, 1)) = 0 Then
                retval = retval & Mid(Filename, i, 1)
            End If
        Next i
        FileNameGrooming = retval
    End Function

    '=========================================
    Public Function FileNameFromDirectoryGet(ByVal DirectoryAndFileName As String, ByRef ReturnDirectoryPortion As String) As String
        '=========================================
        Dim i As Short
        Dim retval As String
        Dim leftTempHolder As String
        Dim trailingSlash As Short
        Dim specifiedFileName As Boolean

        retval = ""
        leftTempHolder = ""

        ' A caller passing Nothing gets only the file name. Any other string, including "", also
        ' receives the directory part.
        specifiedFileName = xif(IsNothing(ReturnDirectoryPortion), False, True)

        ' Scans right to left, so the last ":" or "\" splits the name from its directory.
        For i = Len(DirectoryAndFileName) To 1 Step -1
            Select Case Mid(DirectoryAndFileName, i, 1)
                Case ":", "\"
                    If specifiedFileName Then
                        leftTempHolder = Mid(DirectoryAndFileName, i, 1) & leftTempHolder
                        ' From here on every character goes to the directory part, separators
                        ' included. For example, "C:\data\file.txt" gives "file.txt" and
                        ' "C:\data\".
                        trailingSlash = -1
                    Else
                        Exit For
                    End If


                Case Else
                    If trailingSlash Then
                        leftTempHolder = Mid(DirectoryAndFileName, i, 1) & leftTempHolder
                    Else
                        retval = Mid(DirectoryAndFileName, i, 1) & retval
                    End If
            End Select
        Next i

        FileNameFromDirectoryGet = Trim(retval)
        If specifiedFileName Then
            ReturnDirectoryPortion = Trim(leftTempHolder)
        End If
    End Function


    '===============================
    Public Function SessDirCreate(ByRef Keyword As String) As Integer
        '===============================
        Dim i As Integer
        Dim done As Boolean

        triad_set(TRIAD_AGORA_FILESYS, TRIAD_COMPID, -1) 'for streamlined traps
        With ec
            ' The root folder is created once per engine under the temp folder, and every session
            ' directory lives inside it.
            If .SessionDir.RootDirectory = "" Then
                .SessionDir.RootDirectory = GetTempDir() & "Renverex\"

                ' On Error Resume Next set here stays active for the rest of this call. MkDir
                ' failures below are therefore ignored only on the call that creates the root.
                On Error Resume Next
                Err.Clear()

                MkDir(.SessionDir.RootDirectory)
                ' The parent folder may already exist from another session, so that error is
                ' discarded.
                Err.Clear()

                System.Windows.Forms.Application.DoEvents()

                .SessionDir.RootDirectory = .SessionDir.RootDirectory & "LsAgEg-" & Format(UniqueIDCurrency(True), "0.0000") & "\"
                MkDir(.SessionDir.RootDirectory)

            End If

            'find an unused array position
            For i = 1 To .SessionDir.Count
                ' Slots are 1-based. The first inactive slot is reused before the array grows.
                If Not .SessionDir.Item(i).IsActive Then
                    .SessionDir.Current = i
                    done = True
                    Exit For
                End If
            Next i

            ' ReDim Preserve to Count keeps every earlier slot and adds exactly one.
            If Not done Then
                'increment up the array
                .SessionDir.Count = .SessionDir.Count + 1

                'allocate more memory to the array
                ReDim Preserve ec.SessionDir.Item(.SessionDir.Count)

                .SessionDir.Current = .SessionDir.Count
            End If

            .SessionDir.Item(.SessionDir.Current).IsActive = True
            ' The keyword plus a unique number keeps directories distinct even when the same
            ' keyword is used twice.
            .SessionDir.Item(.SessionDir.Current).Directory = .SessionDir.RootDirectory & Keyword & Format(UniqueIDCurrency(False), "0.0000") & "\"
            MkDir(.SessionDir.Item(.SessionDir.Current).Directory)

            ' Callers keep this index for SessDirPath and SessDirDelete.
            SessDirCreate = .SessionDir.Current
        End With

    End Function

    '=========================================
    Public Function SessDirPath(ByRef Index As Integer) As String
        '=========================================

        With ec
            Select Case Index
                Case 1 To .SessionDir.Count
                    ' Out-of-range or already deleted indexes only raise a warning and return
                    ' "??". Callers must check for it.
                    If .SessionDir.Item(Index).IsActive Then
                        SessDirPath = .SessionDir.Item(Index).Directory
                    Else
                        SystemWarning("oLibrary.SessionDirPath", "This index is already closed " & Index)
                        SessDirPath = "??"
                    End If
                Case Else
                    SystemWarning("oLibrary.SessionDirPath", "invalid index " & Index)
                    SessDirPath = "??"
            End Select
        End With

    End Function

    '======================================
    Public Sub SessDirDelete(ByRef Index As Integer)
        '======================================

        With ec
            Select Case Index
                Case 1 To .SessionDir.Count
                    If .SessionDir.Item(Index).IsActive Then
                        ' The slot is marked free before deletion so SessDirCreate can reuse it.
                        .SessionDir.Item(Index).IsActive = False
                        FileDeleteSuper(.SessionDir.Item(Index).Directory)
                    Else
                        SystemWarning("oLibrary.SessionDirDelete", "This index is already closed " & Index)
                    End If
                Case Else
                    SystemWarning("oLibrary.SessionDirDelete", "invalid index " & Index)
            End Select
        End With
    End Sub

    '=========================
    Public Sub SessDirCleanUp()
        '=========================
        Dim i As Integer
        Dim anyopen As Boolean

        With ec
            For i = 1 To .SessionDir.Count
                If .SessionDir.Item(i).IsActive Then
                    anyopen = True
                    FileDeleteSuper(.SessionDir.Item(i).Directory)
                End If
            Next i

            ' The root is removed whenever it was created. Count and
            ' RootDirectory are not reset.
            If anyopen Or .SessionDir.RootDirectory <> "" Then
                FileDeleteSuper(.SessionDir.RootDirectory)
            End If

        End With
    End Sub

    '==============================================
    Public Function InternalCodeGenerate(ByRef Description As String, ByRef MethodType As Short) As String
        '===============================================
        'THIS FUNCTION TAKES A DESCRIPTIVE STRING THAT CAN BE ENTERED
        'BY THE USER TO ACT AS A VARIABLE UNIQUE IDENTIFIER AND GENERATES A
        'UNIQUE & INVISIBLE INTERNALLY GENERATED VARIABLE NAME USED AS THE
        'COLUMN COMMENT FIELD IN A DATABASE TABLE.  THIS IS CRUCIAL WHEN
        'USER FIELDS ARE ADDED TO THE "ABODY_CUSTOM_" TABLE.
        Dim strRules As String
        Dim strDescDataHolder As String
        Dim tByteCtr As Short
        Dim strInternalName As String
        Dim strCharacter As String
        Dim strConvertedCharacter As String
        Dim iSpacePosition As Short

        strRules = ""
        strDescDataHolder = Description
        strInternalName = ""
        strCharacter = ""
        strConvertedCharacter = ""
        On Error Resume Next
        ' Builds a short upper-case code from a free-text description. Only MethodType 1, 2 or 3
        ' produce anything. Other values return "".
        strDescDataHolder = Trim(UCase(strDescDataHolder))
        strRules = ":;_-.,[]<>(){}!@#$%^&*?/\+=|`" & Chr(34)
        For tByteCtr = 1 To CShort(Len(strDescDataHolder))
            strCharacter = Mid(strDescDataHolder, tByteCtr, 1)
            If InStr(strRules, Mid(strDescDataHolder, tByteCtr, 1)) Then
                Mid(strDescDataHolder, tByteCtr, 1) = " "
            Else
                ' Characters sorting above "Z" are folded into one character built from their
                ' hexadecimal code point. The low byte is tried first, then the high byte or the
                ' middle digits, and finally the first hex digit. For example, "É" (C9) ends up as
                ' "C".
                If strCharacter > "Z" Then
                    strConvertedCharacter = ""
                    strConvertedCharacter = UCase(Chr(CInt("&H" & Right("0000" & Hex(AscW(strCharacter)), 2))))
                    If strConvertedCharacter < "0" Or strConvertedCharacter > "Z" Or InStr(strRules, strConvertedCharacter) <> 0 Then
                        If Left(Hex(AscW(strCharacter)) & "0000", 2) <> "00" Then
                            strConvertedCharacter = UCase(Chr(CInt("&H" & Left(Hex(AscW(strCharacter)) & "0000", 2))))
                        Else
                            strConvertedCharacter = UCase(Chr(CInt("&H" & Mid("0000" & Hex(AscW(strCharacter)), 2, 2))))
                        End If
                        If strConvertedCharacter < "0" Or strConvertedCharacter > "Z" Or InStr(strRules, strConvertedCharacter) <> 0 Then
                            strConvertedCharacter = Left(Hex(AscW(strCharacter)), 1)
                        End If
                    End If
                    Mid(strDescDataHolder, tByteCtr, 1) = strConvertedCharacter
                End If
            End If
        Next tByteCtr
        ' A single pass of Replace shrinks each run of spaces by one space per pair. Three spaces
        ' become two, which is why each method checks for a second space after the first.
        strDescDataHolder = Trim(Replace(strDescDataHolder, "  ", " "))
        Select Case MethodType
            Case 1
                'THIS METHOD WHEN USED WILL GENERATE THE ARREVIATED SHORT FORMULA
                'STRING USED IN DATABASE RECORDS WITH ADMIN RIGHTS.  THIS STRING
                'IS REPRESENTATIVE OF THE INTERNAL NAME OF THE FIELD IN THE COMMENT
                'COLUMN OF THE TABLE "ABODY_CUSTOM_" AND IS INVISIBLE TO THE USER.
                strInternalName = Left(strDescDataHolder, 1)
                ' Method 1 takes the first character, the first letter of the second word (or the
                ' second character), and the last character. For example, "ORDER DATE" gives
                ' "ODE".
                iSpacePosition = InStr(strDescDataHolder, " ")
                If iSpacePosition Then 'We found a space, so use letter after space
                    If Mid(strDescDataHolder, iSpacePosition + 1, 1) = " " Then
                        If iSpacePosition < Len(strDescDataHolder) - 2 Then
                            strInternalName = strInternalName & Mid(strDescDataHolder, iSpacePosition + 2, 1)
                        End If
                    Else
                        strInternalName = strInternalName & Mid(strDescDataHolder, iSpacePosition + 1, 1)
                    End If
                Else  'No spaces, get me the 2nd character
                    Select Case Len(strDescDataHolder)
                        Case Is < 2
                            'No 2nd letter possible
                            'We can get out of this function in case the
                            'description is empty.
                        Case Is < 4
                            'The 2nd component can only be the 2nd letter
                            strInternalName = strInternalName & Mid(strDescDataHolder, 2, 1)
                        Case Else
                            'Here we really have a choice
                            'We have to decide if we take the 2nd letter
                            'Or the middle one.
                            'We choose here to take the 2nd letter,
                            'If we would like to have the middle one, we'd
                            'have to remove the spaces at this moment.
                            strInternalName = strInternalName & Mid(strDescDataHolder, 2, 1)
                    End Select
                End If
                strInternalName = strInternalName & Right(strDescDataHolder, 1)


            Case 2
                'THIS METHOD WHEN USED WILL GENERATE THE ARREVIATED SHORT FORMULA
                'STRING USED IN DATABASE RECORDS AND IS SUITABLE FOR RENVEREX
                'ADMINISTRATIVE USERS.  THIS STRING IS REPRESENTATIVE OF THE
                'INTERNAL NAME OF THE FIELD IN THE COMMENT COLUMN OF THE TABLE
                '"ABODY_CUSTOM_" AND IS INVISIBLE TO THE USER.
                strInternalName = Left(strDescDataHolder, 1)
                iSpacePosition = InStr(strDescDataHolder, " ")
                If iSpacePosition Then 'We found a space, so use letter after space
                    If Mid(strDescDataHolder, iSpacePosition + 1, 1) = " " Then
                        If iSpacePosition < Len(strDescDataHolder) - 2 Then
                            strInternalName = strInternalName & Mid(strDescDataHolder, iSpacePosition + 2, 1)
                        End If
                    Else
                        strInternalName = strInternalName & Mid(strDescDataHolder, iSpacePosition + 1, 1)
                    End If
                Else  'No spaces, get me the 2nd character
                    Select Case Len(strDescDataHolder)
                        Case Is < 2
                            'No 2nd letter possible
                            'We can get out of this function in case the
                            'description is empty.
                        Case Is < 4
                            'The 2nd component can only be the 2nd letter
                            strInternalName = strInternalName & Mid(strDescDataHolder, 2, 1)
                        Case Else
                            'Here we really have a choice
                            'We have to decide if we take the 2nd letter
                            'Or the middle one.
                            'We choose here to take the middle one,
                            'so the spaces are removed at this moment.
                            strDescDataHolder = Replace(strDescDataHolder, " ", "")
                            ' CInt rounds halves to even. A 5-character text therefore takes
                            ' position 2, and a 7-character text position 4.
                            strInternalName = strInternalName & Mid(strDescDataHolder, CInt(Len(strDescDataHolder) / 2), 1)
                    End Select
                End If
                ' Takes the character two from the end. For example, "QUANTITY" gives "QNI". For
                ' texts shorter than three characters the start is below 1, Mid raises an error,
                ' and under On Error Resume Next nothing is appended.
                strInternalName = strInternalName & Mid(strDescDataHolder, CInt(Len(strDescDataHolder) - 2), 1)

            Case 3
                'THIS METHOD WHEN USED WILL RETURN THE ARREVIATED SHORT FORMULA
                'STRING USED IN DATABASE RECORDS AND IS SUITABLE FOR ABODY
                'DISPLAY.  THIS STRING IS REPRESENTATIVE OF FIRST LETTER OF
                'FIRST WORD FIRST LETTER OF FIRST WORD AND LAST WORD AND THE
                'LAST LETTER OF THE LAST WORD OF A STRING
                strInternalName = Left(strDescDataHolder, 1)
                iSpacePosition = InStr(strDescDataHolder, " ")
                If iSpacePosition Then 'We found a space, so use letter after space
                    If Mid(strDescDataHolder, iSpacePosition + 1, 1) = " " Then
                        If iSpacePosition < Len(strDescDataHolder) - 2 Then
                            strInternalName = strInternalName & Mid(strDescDataHolder, iSpacePosition + 2, 1)
                        End If
                    Else
                        strInternalName = strInternalName & Mid(strDescDataHolder, iSpacePosition + 1, 1)
                    End If
                Else  'No spaces, get me the 2nd character
                    ' For two- or three-character texts this takes the third character, which is
                    ' empty for a two-character text.
                    Select Case Len(strDescDataHolder)
                        Case Is < 2
                            'No 2nd letter possible
                            'We can get out of this function in case the
                            'description is empty.
                        Case Is < 4
                            'The 2nd component can only be the 3rd letter
                            strInternalName = strInternalName & Mid(strDescDataHolder, 3, 1)
                        Case Else
                            'Here we really have a choice
                            'We have to decide if we take the 2nd letter
                            'Or the middle one.
                            'We choose here to take the middle one,
                            'so the spaces are removed at this moment.
                            strDescDataHolder = Replace(strDescDataHolder, " ", "")
                            strInternalName = strInternalName & Mid(strDescDataHolder, CInt(Len(strDescDataHolder) / 2), 1)
                    End Select
                End If
                ' Method 3 ends with the second-to-last character rather than the last.
                strInternalName = strInternalName & Mid(strDescDataHolder, CInt(Len(strDescDataHolder) - 1), 1)
        End Select
        ' Spaces picked up from the text are dropped. If nothing is left, up to the first three
        ' characters of the cleaned text are used instead.
        If InStr(strInternalName, " ") Then
            strInternalName = Replace(strInternalName, " ", "")
            If strInternalName = "" Then
                For tByteCtr = 1 To Len(strDescDataHolder)
                    If Mid(strDescDataHolder, tByteCtr, 1) <> "" Then
                        strInternalName = strInternalName & Mid(strDescDataHolder, tByteCtr, 1)
                        If Len(strInternalName) = 3 Then Exit For
                    End If
                Next tByteCtr
            End If

        End If

        InternalCodeGenerate = strInternalName
    End Function

    '======================================
    Public Sub StructPutStringToBinaryOpenedFileVB6Style(ByVal filenum As Integer, ByVal strg As String)
        '======================================

        '//PURPOSE: To deliver a variable length string to a previously
        '           opened binary file (opened with the FileOpen() call.


        Dim iLen As Short
        Dim lLen As Integer

        ' Nothing is written as length 0, so it reads back as "" and cannot be told apart from an
        ' empty string.
        If strg Is Nothing Then
            iLen = 0
            FilePut(filenum, iLen)
            Exit Sub
        End If

        iLen = 0
        lLen = strg.Length

        ' 32767 is the largest Short. Longer strings write -1 as a marker followed by a 32-bit
        ' length. For example, 40000 characters are written as -1, 40000, then the text.
        If lLen > 32767 Then
            iLen = -1
            FilePut(filenum, iLen)
            FilePut(filenum, lLen)
        Else
            iLen = lLen
            FilePut(filenum, iLen)
        End If

        ' FilePut writes only the characters, so the prefix above is the only record of the
        ' length.
        FilePut(filenum, strg)

    End Sub

    '==================================================
    Public Function StructGetStringFromBinaryOpenedFile(ByVal FileNum As Integer) As String
        '==================================================

        '//PURPOSE: To ingest variable length string from a previously
        '           opened binary file (opeded with the FileOpen() call).

        Dim iLen As Short
        Dim lLen As Integer
        Dim retval As String

        retval = ""

        ' Must mirror StructPutStringToBinaryOpenedFileVB6Style: a Short length, and if it is -1,
        ' an Integer length after it.
        FileGet(FileNum, iLen)
        If iLen = -1 Then
            FileGet(FileNum, lLen)
            ' A 32-bit length of -1 leaves the buffer empty, so nothing is read after the prefix.
            If lLen <> -1 Then
                If lLen < 0 Then
                    retval = Space(StructStringLengthLimit(FileNum, -1))  'go for the max possible!
                Else
                    retval = Space(StructStringLengthLimit(FileNum, lLen))
                End If
            End If
        ElseIf iLen < 0 Then
            ' Other negative Shorts are treated as unsigned. For example, -32768 becomes 32768.
            lLen = 65536 + iLen
            retval = Space(StructStringLengthLimit(FileNum, lLen))
        Else
            retval = Space(StructStringLengthLimit(FileNum, CInt(iLen)))
        End If

        ' FileGet fills exactly as many characters as the buffer holds, which is why the buffer is
        ' pre-sized with Space.
        FileGet(FileNum, retval)
        StructGetStringFromBinaryOpenedFile = retval

    End Function

    Private Function StructStringLengthLimit(ByVal FileNum As Integer, ByVal Requested As Long) As Integer
        'Limits a string length to the bytes remaining in the opened file
        Dim lRemaining As Long
        ' Seek is the 1-based next position. With LOF 100 and Seek 91, ten bytes remain.
        lRemaining = LOF(FileNum) - Seek(FileNum) + 1
        If lRemaining < 0 Then lRemaining = 0
        If lRemaining > Integer.MaxValue Then lRemaining = Integer.MaxValue
        ' Negative or oversized requests are cut to the bytes left, so a corrupt prefix cannot
        ' allocate more than the file holds.
        If Requested < 0 OrElse Requested > lRemaining Then Return CInt(lRemaining)
        Return CInt(Requested)
    End Function


    ''' <summary>
    ''' The format is a Short flag of 0 for an empty range, or 1 followed by ubound and then lbound.
    ''' StructGetSingleDimensionArrayHeader reads in the same order.
    ''' </summary>
    Public Sub StructStructWriteSingleDimensionArrayHeader(ByVal FileNum As Integer, ByVal lbound As Integer, ByVal ubound As Integer)
        'PURPOSE: Simplifies writing out a single dimension array to a sequencial file

        If lbound > ubound Then
            Dim iBounds As Short = 0
            FilePut(FileNum, iBounds)
        Else
            Dim iBounds As Short = 1
            FilePut(FileNum, iBounds)
            FilePut(FileNum, ubound)
            FilePut(FileNum, lbound)
        End If
    End Sub


    Public Sub StructGetSingleDimensionArrayHeader(ByVal FileNum As Integer, ByRef lbound As Integer, ByRef ubound As Integer)
        'PURPOSE: Simplifies reading a single dimension array header from a sequencial file
        Dim iBounds As Short

        FileGet(FileNum, iBounds)
        ' An empty range comes back as -1 for both bounds, not the values that were written.
        If iBounds = 0 Then
            lbound = -1
            ubound = -1
        ElseIf iBounds <> 1 Then
            ' Any flag other than 0 or 1 raises error 394575.
            Err.Raise(394575, Description:="Array was not single dimensional")
        Else
            FileGet(FileNum, ubound)
            FileGet(FileNum, lbound)
        End If
    End Sub


    Public Function ConnectionGetSQLErrorNumber(ByRef ex As Exception) As Integer
        'PURPOSE: To offer a uniform way to dig through the different
        '   SQL providers to find and return the SQL error number.
        'This is an almost empty db-provider specific function, unless
        '   .Net has a standard way to do this, please add to this function
        '   the retrieval of the sql error code for your provider type,
        '   should you get one out of the return range.
        'NOTE: There is no "universal" way to do this; the exception has
        '   to be cast to the provider's own exception type.

        Dim iCode As Integer
        Try
            'To get the "instance" of the subordinate SQLClient exception:

            Select Case ex.GetType.Namespace.ToUpper
                ' The provider is chosen by the exception's namespace, compared in upper case.
                Case "System.Data.SqlClient".ToUpper
                    Dim userSQLEx As System.Data.SqlClient.SqlException
                    userSQLEx = CType(ex, System.Data.SqlClient.SqlException)
                    iCode = userSQLEx.ErrorCode
                Case "System.Data.OleDb".ToUpper
                    Dim userSQLEx As System.Data.OleDb.OleDbException
                    userSQLEx = CType(ex, System.Data.OleDb.OleDbException)
                    iCode = userSQLEx.ErrorCode
                ' The Oracle namespace, and any namespace not listed, return -1.
                Case "System.Data.OracleClient".ToUpper
                    'With further study to what can be returned from the MS
                    'Oracle provider.
                    iCode = -1
                Case "System.Data.Odbc".ToUpper
                    Dim userSQLEx As System.Data.Odbc.OdbcException
                    userSQLEx = CType(ex, System.Data.Odbc.OdbcException)
                    iCode = userSQLEx.ErrorCode
                Case Else
                    iCode = -1
            End Select
        Catch
            ' -99 means the exception could not be examined, for example when it is Nothing or its
            ' type does not match the cast. Callers must tell -1 and -99 apart from real codes.
            iCode = -99
        End Try
        Return iCode
    End Function

End Class

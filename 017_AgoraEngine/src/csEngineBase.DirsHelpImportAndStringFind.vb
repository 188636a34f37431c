' Collects engine helpers for merging language tables between two binary files, deleting, testing,
' creating and copying directories, setting attributes across a directory tree, and building and
' running help command lines. It also splits "code=data" lines and scans a text buffer line by
' line, and it grows 1-based lists. The scanner keeps its state in CurString(CurStringNestNo).
' StringFindStart picks the slot, loads the buffer and reads the first line. StringFindMoveNext
' and StringFindEOF then work on whichever slot the last StringFindStart selected.
' WindowHelpBasedOnProductConIndex builds a command line that WindowHelp resolves further and
' runs.
Option Strict Off
Option Explicit On

Imports System.IO

Imports System.Runtime.InteropServices.Marshal


Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Slot 1 holds the source file and slot 2 the destination; index 0 of each array is never
    ''' used. Each destination entry with Category &amp;H100 replaces the first source entry with
    ''' the same Code. The source definition and the merged list are then written to DestFile.
    ''' Returns True only when that write raises no error.
    ''' </summary>
    Private Function AlchemyLanguagesLoad(ByRef SourceFile As String, ByRef DestFile As String) As Boolean
        Dim i, j As Integer
        Dim Def(2) As csAlchemyGlobal.LS_ALCHEMY_DEF_FILE_STRUCT
        Dim Lang(2) As csAlchemyGlobal.LS_ALCHEMY_FILE_LANG_STRUCT
        Dim FileNo As Short

        On Error GoTo ErrorHandler

        LogMessage("AlchemyLanguagesLoad", "SourceFile=" & SourceFile & " DestFile=" & DestFile)

        'Read in current definition
        On Error Resume Next
        Err.Clear()
        FileNo = FreeFile()
        FileOpen(FileNo, SourceFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        FileGet(FileNo, Def(1))
        FileGet(FileNo, Lang(1))
        FileClose(FileNo)
        ' If the source can't be read, the function returns False and leaves DestFile untouched; a
        ' blank source list still goes on.
        If Err.Number Then
            LogMessage("", "Source Language Err " & Err.Number & " " & Err.Description)
            Exit Function
        ElseIf Lang(1).Count = 0 Then
            LogMessage("", "Source Language is blank")
        End If

        'Read in current definition 2
        'a/c to user guide, the "B" file maintained.
        On Error Resume Next
        Err.Clear()
        FileNo = FreeFile()
        FileOpen(FileNo, DestFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        FileGet(FileNo, Def(2))
        FileGet(FileNo, Lang(2))
        FileClose(FileNo)
        ' A destination read failure is only logged, and the source data is still written to
        ' DestFile below.
        If Err.Number Then
            LogMessage("", "Dest Language Err " & Err.Number & " " & Err.Description)
        ElseIf Lang(2).Count = 0 Then
            LogMessage("", "Dest Language is blank")

        End If

        'Update language
        If Lang(2).Count > 0 Then

            For i = 1 To Lang(2).Count
                If Lang(2).Item(i).Category = &H100S Then
                    For j = 1 To Lang(1).Count
                        If Lang(1).Item(j).Code = Lang(2).Item(i).Code Then
                            Lang(1).Item(j) = Lang(2).Item(i)
                            If ec.Logging Then LogMessage("", "Langage Code " & Lang(2).Item(i).Code & " was modifed")
                            Exit For
                        End If
                    Next j
                End If
            Next i


        End If

        'Write out new definition
        Err.Clear()
        FileNo = FreeFile()
        ' The destination's own definition record is not kept: Def(1) from the source is written
        ' in its place.
        FileOpen(FileNo, DestFile, OpenMode.Binary, OpenAccess.Write)
        FilePut(FileNo, Def(1))
        FilePut(FileNo, Lang(1))
        FileClose(FileNo)
        If Err.Number Then
            SystemWarning("AlchemyLanguagesLoad", "Error " & Err.Number & " " & Err.Description & vbLf & "SourceFile=" & SourceFile & " DestFile=" & DestFile)
        Else
            AlchemyLanguagesLoad = True
        End If



        Exit Function
ErrorHandler:

        SystemWarning("AlchemyLanguagesLoad", "Error " & Err.Number & " " & Err.Description & vbLf & "SourceFile=" & SourceFile & " DestFile=" & DestFile)

    End Function

    ''' <summary>
    ''' Adds a trailing backslash and deletes the tree recursively; any exception is swallowed, so
    ''' callers get no signal of failure.
    ''' </summary>
    Public Sub DirDelete(ByRef Directory As String)
        Dim dir As DirectoryInfo

        Try

            Dim DirPath As String = Directory
            If Right(DirPath, 1) <> "\" Then DirPath = DirPath & "\"
            dir = New DirectoryInfo(DirPath)
            dir.Delete(True)

        Catch


        End Try

    End Sub

    Public Function DirExists(ByRef Directory As String) As Boolean
        Try

            DirExists = System.IO.Directory.Exists(Directory)

        Catch
            DirExists = False
        End Try
    End Function

    ''' <summary>
    ''' The result is inverted: False means the directory now exists (created or already there),
    ''' True means CreateDirectory threw.
    ''' </summary>
    Public Function DirMake(ByRef Directory As String) As Boolean
        Try

            System.IO.Directory.CreateDirectory(Directory)

            DirMake = False
        Catch
            DirMake = True
        End Try
    End Function
    ''' <summary>
    ''' Returns True without copying when the source is missing or the destination's parent is
    ''' missing. Otherwise it falls off the end and returns False. Results of recursive calls are
    ''' ignored, and copy exceptions propagate to the caller.
    ''' </summary>
    Public Function DirCopy(ByVal SourcePath As String, ByVal DestPath As String, Optional ByVal Overwrite As Boolean = True) As Boolean


        Dim SourceDir As New DirectoryInfo(SourcePath)

        Dim DestDir As New DirectoryInfo(DestPath)


        If SourceDir.Exists = False Then

            Return True

        End If


        If DestDir.Parent.Exists = False Then

            Return True

        End If


        If DestDir.Exists = False Then DestDir.Create()



            For Each FileMoving As FileInfo In SourceDir.GetFiles

                ' With Overwrite False, only files absent from the destination are copied;
                ' existing ones are left as they are.
                If Overwrite Then

                    FileMoving.CopyTo(System.IO.Path.Combine(DestDir.FullName, FileMoving.Name), True)

                ElseIf File.Exists(System.IO.Path.Combine(DestDir.FullName, FileMoving.Name)) = False Then

                    FileMoving.CopyTo(System.IO.Path.Combine(DestDir.FullName, FileMoving.Name), False)

                End If

            Next


            For Each DirectoryMoving As DirectoryInfo In SourceDir.GetDirectories

                DirCopy(DirectoryMoving.FullName, System.IO.Path.Combine(DestDir.FullName, DirectoryMoving.Name), Overwrite)

            Next

    End Function
    ''' <summary>
    ''' Applies the same attribute value to the directory, its files and every subdirectory below. A
    ''' failure on the directory or on one file skips the rest of that level's files, but its own
    ''' Try still lets the subdirectories be processed.
    ''' </summary>
    Public Sub DirAttrib(ByVal Directory As String, ByVal FileAttribute As FileAttributes)
        Dim NEXT_DIR As DirectoryInfo
        Dim FileList() As FileInfo
        Dim i As Integer

        Try
            Dim DIR As New DirectoryInfo(Directory)

            Try

                DIR.Attributes = FileAttribute

                FileList = DIR.GetFiles
                For i = 0 To FileList.Length - 1
                    FileList(i).Attributes = FileAttribute
                Next i

            Catch

            End Try

            Try
                For Each NEXT_DIR In DIR.GetDirectories
                    Try
                        DirAttrib(NEXT_DIR.FullName, FileAttribute)
                    Catch

                    End Try
                Next
            Catch

            End Try

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Falls back to the "Vision" help key when ConIndex is 0 or the product has no HelpFile,
    ''' unless SuppressIfNone is set.
    ''' </summary>
    Public Sub WindowHelpBasedOnProductConIndex(ByRef ConIndex As Short, Optional ByRef SuppressIfNone As Boolean = False)
        Dim b As String
        On Error GoTo ErrorHandler


        If ConIndex = 0 Then
            If SuppressIfNone Then Exit Sub
            WindowHelp("Vision", "")
            Exit Sub
        End If


        'Vision have default messaagw
        b = curcon.Item(ConIndex).HelpFile
        If b = "" Then
            If SuppressIfNone Then Exit Sub
            WindowHelp("Vision", "")
            Exit Sub
        End If

        ' {Directory} becomes the alchemy directory plus the product code and a backslash.
        ' {LangRefNo} is empty for English, else the two-digit translation number; for example, a
        ' translation value of 3 gives "03".
        b = Replace(b, "{Directory}", AlchemyDirectoryGet(False, False) & curcon.Item(ConIndex).ProductCode & "\")
        If ec.Translation = LS_LANGUAGE.ENGLISH Then
            b = Replace(b, "{LangRefNo}", "")
        Else
            b = Replace(b, "{LangRefNo}", Format(CInt(ec.Translation), "00"))
        End If

        WindowHelp("", b)

        Exit Sub
ErrorHandler:

        SystemWarning("WindowHelpBasedOnProductConIndex", "Error " & Err.Number & " " & Err.Description)


    End Sub

    Public Sub WindowHelp(ByRef HelpKey As String, ByRef CommandLine As String)
        Dim i As Integer
        Dim Buffer, Help, HelpFileName As String
        Buffer = ""
        Help = ""
        HelpFileName = ""
        Dim PrefLang As String
        PrefLang = ""


        ' Loads the install directory once, on first use, and makes sure it ends in a backslash.
        If ec.AppInstallDir = "" Then
            ClientFind("LS_SYS", "AppInstallDir", ec.AppInstallDir)
            If Right(ec.AppInstallDir, 1) <> "\" Then
                ec.AppInstallDir = ec.AppInstallDir & "\"
            End If
        End If

        ' Order of choice: a branding command line (with {Topic} replaced by HelpKey), then the
        ' passed CommandLine, then the LS_HLP lookups.
        If ec.Branding.Enabled And ec.Branding.HelpCommandLine <> "" And ec.Branding.HelpMode = "SPECIFIED" Then

            'Branding is set so override
            Buffer = ec.Branding.HelpCommandLine
            Buffer = Replace(Buffer, "{Topic}", HelpKey)

        ElseIf CommandLine <> "" Then

            'Passed parameter
            Buffer = CommandLine

        ElseIf ClientFind("LS_HLP", CInt(ec.Translation).ToString("00") & "_" & HelpKey, Buffer) AndAlso ClientFind("LS_HLP", (0).ToString("00") & "_" & HelpKey, Buffer) Then
            If ec.SilentRunning = False Then
                MsgBox(TranslateMes("@NOT_FOUND_CODE", HelpKey, Buffer, Nothing, Nothing, Nothing), MsgBoxStyle.Exclamation, TranslateMes("@VIS_HELP", Nothing, Nothing, Nothing, Nothing, Nothing))
                Exit Sub
            End If
        End If

        'Replace {InstallDir}Help with current folder if Vision
        If Buffer Like "*""*""" Then
            i = InStr(Buffer, """")
            Help = Replace(Mid(Buffer, i), """", "")
            Select Case ec.Translation
                Case LS_LANGUAGE.ENGLISH : PrefLang = "EN"
                Case LS_LANGUAGE.JAPANESE : PrefLang = "JP"
                Case LS_LANGUAGE.FRENCH : PrefLang = "FR"
                Case LS_LANGUAGE.GERMAN : PrefLang = "DE"
                Case LS_LANGUAGE.ITALIAN : PrefLang = "IT"
                Case LS_LANGUAGE.SPANISH : PrefLang = "ES"
                Case LS_LANGUAGE.CHINESE_S : PrefLang = "CHS"
                Case LS_LANGUAGE.CHINESE_T : PrefLang = "CHT"
                Case LS_LANGUAGE.KOREAN : PrefLang = "KR"
                Case LS_LANGUAGE.PORTUGUESE : PrefLang = "PT"
                Case LS_LANGUAGE.INDONESIAN : PrefLang = "ID"
                Case LS_LANGUAGE.GREEK : PrefLang = "EL"
                Case LS_LANGUAGE.OTHER_1 : PrefLang = "O1"
                Case LS_LANGUAGE.OTHER_2 : PrefLang = "O2"
                Case LS_LANGUAGE.OTHER_3 : PrefLang = "O3"
                Case LS_LANGUAGE.OTHER_4 : PrefLang = "O4"
            End Select
            ' Points {Directory}Help\ at a language subfolder. For example, with AppInstallDir
            ' "C:\App\" and French, it becomes "C:\App\Help\FR\".
            HelpFileName = Replace(Help, "{Directory}Help\", ec.AppInstallDir & "Help\" & PrefLang & "\")
            ' Drops any "::" suffix, such as "x.chm::/t.htm" becoming "x.chm", so that only the
            ' file itself is tested for existence.
            i = InStr(HelpFileName, "::")
            If i Then HelpFileName = Left(HelpFileName, i - 1)

            If (FileExistsCheck(HelpFileName)) = LS_LIBRARY.FILE_EXISTS Then
                Buffer = Replace(Buffer, "{Directory}Help\", ec.AppInstallDir & "Help\" & PrefLang & "\")
            End If
        End If

        'Convert directory and run
        Buffer = Replace(Buffer, "{Directory}", ec.AppInstallDir)
        ' A failure to start the command is logged, not raised to the caller.
        On Error Resume Next
        Err.Clear()
        LogMessage("WindowHelp", "Key=" & HelpKey & " CommandLine=" & CommandLine & vbLf & "Buffer=" & Buffer)
        Shell(Buffer, AppWinStyle.NormalFocus)
        If Err.Number Then
            LogMessage("ERROR", "Error=" & Err.Number & " " & Err.Description)
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Returns the trimmed line's text before the first "=". Example: " ABC=12 " gives "ABC". A
    ''' line with no "=" or starting with "=" gives "". Spaces inside are kept, so "AB =1" gives "AB
    ''' ".
    ''' </summary>
    Public Function ImportFileCode(ByRef Buffer As String) As String
        Dim i As Short
        Dim s, b As String

        s = Trim(Buffer)
        b = ""
        If s <> "" Then
            i = InStr(s, "=")
            If i > 1 Then b = Left(s, i - 1)
        End If
        ImportFileCode = b

    End Function

    ''' <summary>
    ''' Returns the text after the first "=". Example: "ABC=12" gives "12". The result is "" when
    ''' "=" is missing, first or last, as in "ABC=".
    ''' </summary>
    Public Function ImportFileData(ByRef Buffer As String) As String
        Dim i As Short
        Dim s, b As String

        s = Trim(Buffer)
        b = ""
        If s <> "" Then
            i = InStr(s, "=")
            If i > 1 AndAlso i <> Len(s) Then b = Mid(s, i + 1)
        End If

        ImportFileData = b

    End Function

    ''' <summary>
    ''' Selects the nest slot and resets its buffer and position, then reads the first line at once,
    ''' so Text, Code and Data are ready before any MoveNext.
    ''' </summary>
    Public Sub StringFindStart(ByRef Buffer As String, ByRef NestNo As Short)
        CurStringNestNo = NestNo
        With CurString(CurStringNestNo)
            .Buffer = Buffer
            .Eof = xif(Len(Buffer) = 0, True, False)
            .Text = ""
            .Code = ""
            .Data = ""
            .Position = 1
        End With
        StringFindTransfer()
    End Sub

    Public Sub StringFindMoveNext()

        StringFindTransfer()

    End Sub

    Public Function StringFindEOF() As Boolean

        StringFindEOF = CurString(CurStringNestNo).Eof

    End Function

    ''' <summary>
    ''' Reads the line starting at Position into Text, Code and Data and moves Position past the
    ''' line break. For a CR directly followed by LF, n is the LF, so both characters are skipped.
    ''' </summary>
    Public Sub StringFindTransfer()
        Dim i, j As Integer
        Dim n As Integer

        With CurString(CurStringNestNo)

            .Eof = False
            .Text = ""
            .Code = ""
            .Data = ""

            'Work out text
            i = InStr(.Position, .Buffer, vbLf)
            j = InStr(.Position, .Buffer, vbCr)
            If i = 0 And j <> 0 Then n = j
            If j = 0 And i <> 0 Then n = i
            If i <> 0 And j <> 0 Then n = xif(j + 1 = i Or i < j, i, j)
            ' With no break left and Position past the end, Eof is set and Position goes back to
            ' 1, so a further MoveNext starts again from the top. A trailing CRLF therefore yields
            ' no extra blank line.
            If n = 0 And .Position > Len(.Buffer) Then
                .Eof = True
                .Position = 1
                Exit Sub
            ElseIf n = 0 Then
                .Text = Mid(.Buffer, .Position)
                .Position = Len(.Buffer) + 1
            Else
                ' Text is cut at its first LF and then at its first CR. Example: "A" & vbCrLf
                ' gives "A" & vbCr, and the trim loop below then leaves "A".
                .Text = Mid(.Buffer, .Position)
                .Position = n + 1
                i = InStr(.Text, vbLf)
                If i <> 0 Then .Text = Left(.Text, i)
                j = InStr(.Text, vbCr)
                If j <> 0 Then .Text = Left(.Text, j)
            End If

            ' Strips trailing characters that compare at or below CR, such as tab, LF and CR, and
            ' leading characters at or below LF.
            Do While Right(.Text, 1) <= vbCr
                If .Text = "" Then Exit Do
                .Text = Left(.Text, Len(.Text) - 1)
            Loop
            Do While Left(.Text, 1) <= vbLf
                If .Text = "" Then Exit Do
                .Text = Right(.Text, Len(.Text) - 1)
            Loop

            ' Code is the trimmed text before the first "=", and Data is the untrimmed rest. A
            ' line with no "=" or starting with "=" leaves both empty while Text is still set.
            n = InStr(.Text, "=")
            If n > 1 Then
                .Code = Trim(Left(.Text, n - 1))
                If n <> Len(.Text) Then
                    .Data = Mid(.Text, n + 1)
                    ' An "@START" value takes the raw lines up to the CRLF before an "@END" line.
                    ' Example: "K=@START", then "x", "y", "@END", all CRLF-terminated: Position
                    ' 11, marker found at 15, Data = Mid(11, 4) = "x" & vbCrLf & "y", Position 23.
                    If .Data = "@START" Then
                        n = InStr(.Position, .Buffer, vbCrLf & "@END" & vbCrLf)
                        ' Without "@END", Data stays "@START" and Position jumps to the end, so
                        ' the next read reports Eof.
                        If n = 0 Then
                            'Missing closure
                            .Position = Len(.Buffer) + 1
                            Exit Sub
                        End If
                        .Data = Mid(.Buffer, .Position, n - .Position)
                        .Position = n + Len(vbCrLf & "@END" & vbCrLf)
                    End If

                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' The list is 1-based: Count rises first, and the array grows by 10 when Count passes Max.
    ''' Example: Max 0 with Count now 1 makes Max 10 and the array 0..10.
    ''' </summary>
    Friend Sub GeneralArrayAdd(ByRef GeneralList As LS_GENERAL_LIST_STRUCT, ByRef Code As String)
        GeneralList.Count = GeneralList.Count + 1
        If GeneralList.Count > GeneralList.Max Then
            GeneralList.Max = GeneralList.Max + 10
            ReDim Preserve GeneralList.Code(GeneralList.Max)
        End If
        GeneralList.Code(GeneralList.Count) = Code
    End Sub

    ''' <summary>
    ''' Both arrays are always resized together, so Code1 and Code2 stay parallel at the same
    ''' indices.
    ''' </summary>
    Friend Sub GeneralArrayAdd2(ByRef GeneralList As LS_GENERAL_LIST_STRUCT2, ByRef Code1 As String, ByRef Code2 As String)
        GeneralList.Count = GeneralList.Count + 1
        If GeneralList.Count > GeneralList.Max Then
            GeneralList.Max = GeneralList.Max + 10
            ReDim Preserve GeneralList.Code1(GeneralList.Max)
            ReDim Preserve GeneralList.Code2(GeneralList.Max)
        End If
        GeneralList.Code1(GeneralList.Count) = Code1
        GeneralList.Code2(GeneralList.Count) = Code2
    End Sub

    ''' <summary>
    ''' A "!" From becomes one space and a "!" To becomes 15 spaces, and a blank To becomes
    ''' ec.LastASCII. BangExcluded is True only for an empty From, since "!" yields " ".
    ''' SingleRecord compares both ends after RTrim.
    ''' </summary>
    Public Sub ConvFromToBangEtc(ByRef NewFrom As String, ByRef OldFrom As String, ByRef NewTo As String, ByRef OldTo As String, ByRef SingleRecord As Boolean, ByRef BangExcluded As Boolean)
        'Convert bangs, width, etc
        NewFrom = xif(Trim(OldFrom) = "!", " ", RTrim(OldFrom))
        BangExcluded = (NewFrom = "")
        NewTo = xif(Trim(OldTo) = "!", Space(15), RTrim(OldTo))
        If NewTo = "" Then NewTo = ec.LastASCII
        SingleRecord = (RTrim(NewFrom) = RTrim(NewTo))
    End Sub

    ''' <summary>
    ''' Only fills PassWin's fields: the translated title and comment, the initial text, the max
    ''' length stored in CodeStatus and the password flag. It shows no window here and always
    ''' returns True. Text is not updated.
    ''' </summary>
    Public Function WindowInBox(ByRef Title As String, ByRef Comment As String, ByRef MaxLength As Short, ByRef Text As String, Optional ByRef IsPassword As Boolean = False) As Boolean


        PassWin.CodeTitle = TransKeyCheck(Title)
        PassWin.CodeComment1 = TransKeyCheck(Comment)
        PassWin.CodeFrom = Text
        PassWin.CodeStatus = MaxLength
        PassWin.CodeIsPassword = IsPassword

        WindowInBox = True

    End Function

End Class

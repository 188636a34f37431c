' Helper routines for the engine class cover several jobs: building a tooltip, deleting and
' probing files, converting dates and periods between text and Date or integer forms, reading and
' writing tagged text blocks, padding strings, and locating machine and system folders. Most
' methods stand alone and share no state. ToolTipSet reads Me.ec and calls LsEngineVersion.
' ImportText and ExportText form a pair over the same file number. They are designed so that a
' multi-line value written by one can be read back by the other.
#Region "Imports"

#End Region

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    Public Sub ToolTipSet(ByRef Version As String, ByRef UserID As String)
        Me.ec.ToolTip = ""
        If Me.ec.Start <> 0 Then
            If Version <> "" Then Me.ec.ToolTip = Me.ec.ToolTip & Me.TranslateMes("@VERSION", Nothing, Nothing, Nothing, Nothing, Nothing) & " " & Version & " / "
            If UserID <> "" Then Me.ec.ToolTip = Me.ec.ToolTip & Me.TranslateMes("@USERID", Nothing, Nothing, Nothing, Nothing, Nothing) & " " & UserID & " / "
        End If
        Me.ec.ToolTip = Me.ec.ToolTip & Microsoft.VisualBasic.Trim(Reflection.Assembly.GetExecutingAssembly.GetName.Name) & " " & Me.LsEngineVersion()
    End Sub

    '*************************************************************************
    '* FUNCTION: KillFile
    '*  
    '*  PURPOSE: kills a file
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '* RETURN : 0=ok, else error
    '*************************************************************************
    '''

    Public Function KillFile(ByRef Filename As String, _
                             Optional ByRef SuperKillMode As Boolean = False) As Short
        ' A blank or whitespace-only name returns -1 without touching the disk. Otherwise the
        ' return value is never assigned, so the function returns its default of 0.
        If Microsoft.VisualBasic.Trim$(Filename) = "" Then
            KillFile = -1
            Exit Function
        End If

        Try
            IO.File.Delete(Filename)
        Catch
            ' In super-kill mode, opening the file for Output truncates it, an empty line is
            ' printed and the file is closed. The delete is then tried once more. Every error in
            ' this path is swallowed.
            If SuperKillMode = True Then
                Try
                    Dim FileN As Integer = FreeFile()
                    FileOpen(FileN, Filename, OpenMode.Output)
                    Print(FileN, "")
                    FileClose(FileN)
                Catch
                End Try

                Try
                    IO.File.Delete(Filename)
                Catch
                End Try
            End If
        End Try
    End Function

    '*************************************************************************
    '* FUNCTION: FileExistsCheck
    '*  
    '*  PURPOSE: checks whether files exists
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '* RETURN : TRUE = file exists
    '*************************************************************************
    '''

    Public Function FileExistsCheck(ByVal Filename As String) As LS_LIBRARY
        ' Any blank name, missing file or exception yields FILE_NOT_FOUND. File.Exists is also
        ' false for a directory path, so only real files report FILE_EXISTS.
        Try
            If Microsoft.VisualBasic.Trim$(Filename) = "" Then
                FileExistsCheck = LS_LIBRARY.FILE_NOT_FOUND
                Exit Function
            End If

            If IO.File.Exists(Filename) Then
                FileExistsCheck = LS_LIBRARY.FILE_EXISTS
                Exit Function
            End If
            FileExistsCheck = LS_LIBRARY.FILE_NOT_FOUND
            Exit Function
        Catch
            FileExistsCheck = LS_LIBRARY.FILE_NOT_FOUND
            Exit Function
        End Try
    End Function

    '*************************************************************************
    '* FUNCTION: DateConvFromSunFormat
    '*  
    '*  PURPOSE: convert date from YYYYMMDD to date represntaional
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*************************************************************************
    '''

    Public Function DateConvFromSunFormat(ByVal SunDate As String) As Date
        Dim tmp As String
        On Error GoTo err_
        tmp = RTrim(SunDate)
        ' Blank, "0" and the eight-zero string all mean "no date" and map to LE_DATE_IS_NULL
        ' instead of being parsed.
        If tmp = "" Or tmp = "0" Or tmp = "00000000" Then
            DateConvFromSunFormat = LE_DATE_IS_NULL
            Exit Function
        End If
        ' The YYYYMMDD text is sliced into YYYY-MM-DD before CDate. Text that cannot form a valid
        ' date jumps to err_ and also returns LE_DATE_IS_NULL.
        DateConvFromSunFormat = CDate(Left(SunDate, 4) & "-" & _
            Mid(SunDate, 5, 2) & "-" & _
            Right(SunDate, 2))
        Exit Function

err_:
        DateConvFromSunFormat = LE_DATE_IS_NULL
    End Function

    '*************************************************************************
    '* FUNCTION: DateConvToSunFormat
    '*  
    '*  PURPOSE: convert date from date represntaional to YYYYMMDD
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*************************************************************************
    '''

    Public Function DateConvToSunFormat(ByVal ymd As Date) As String
        ' This is the inverse of DateConvFromSunFormat. The custom format always gives eight
        ' digits, with the month and day zero-padded.
        DateConvToSunFormat = Format(ymd, "yyyyMMdd")
    End Function

    ''' <summary>
    ''' Dir returns an empty string when no file matches the path, so a missing assembly yields
    ''' Nothing. Load failures from LoadFrom are not caught and reach the caller.
    ''' </summary>
    Public Shared Function LateBindingToOBject(ByVal AssemblyName As String, ByVal ClassName As String, ByVal vArgs As Object()) As Object
        If Dir(AssemblyName).Equals("") Then
            Return Nothing
        End If
        Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(AssemblyName)
        ' The class name is matched case-sensitively, and vArgs picks the constructor.
        ' CreateInstance returns Nothing when no type of that name exists in the assembly.
        Dim oInstance As System.Object = oAssembly.CreateInstance(ClassName, _
                   False, Reflection.BindingFlags.CreateInstance, Nothing, vArgs, Nothing, Nothing)
        If oInstance Is Nothing Then
            Return Nothing
        Else
            Return oInstance
        End If
    End Function

    '*************************************************************************
    '* FUNCTION: DateCalCaption
    '*  
    '*  PURPOSE: returns a description of the calculation rule
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*************************************************************************
    '''

    Public Function DateCalCaption(ByRef CalType As LS_CAL_DATE) As String

        ' Maps each calculation rule to its translated caption. IS_WEEKDAY_START shows as Sunday
        ' and IS_WEEKDAY_END as Saturday, and any other value shows "??".
        Select Case CalType
            Case csEngineConstants.LS_CAL_DATE.IS_FIXED
                DateCalCaption = Me.TranslateMes("@DATE_USERDEF", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_TODAY
                DateCalCaption = Me.TranslateMes("@TODAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_CURRENT_MONTH
                DateCalCaption = Me.TranslateMes("@CURRENTMONTH", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_1ST_DAY_CURRENT_MONTH
                DateCalCaption = Me.TranslateMes("@1ST_DAY_MTH", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_START
                DateCalCaption = Me.TranslateMes("@SUNDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_MON
                DateCalCaption = Me.TranslateMes("@MONDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_TUE
                DateCalCaption = Me.TranslateMes("@TUESDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_WED
                DateCalCaption = Me.TranslateMes("@WEDNESDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_THU
                DateCalCaption = Me.TranslateMes("@THURSDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_FRI
                DateCalCaption = Me.TranslateMes("@FRIDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case csEngineConstants.LS_CAL_DATE.IS_WEEKDAY_END
                DateCalCaption = Me.TranslateMes("@SATURDAY", Nothing, Nothing, Nothing, Nothing, Nothing)
            Case Else
                DateCalCaption = "??"
        End Select
    End Function

    '*************************************************************************
    '* FUNCTION: DateCalRelative
    '*  
    '*  PURPOSE: evaluates a date depending on the calculation rule
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*************************************************************************
    '''

    Public Sub DateCalRelative(ByRef OverRideDate As Date, _
                               ByRef PassDate As Date, _
                               ByRef CalType As LS_CAL_DATE, _
                               ByRef PlusDaysMonths As Short, _
                               Optional ByRef no1to2 As Short = 1 _
    )
        Dim Days As Short
        Dim temp As String
        Dim sWeekDate As Short
        Dim workdate As Date
        ' The zero OLE Automation date stands for "no override", so the current date and time are
        ' used as the base.
        If OverRideDate = Date.FromOADate(0) Then
            workdate = Now
        Else
            workdate = OverRideDate
        End If

        Select Case CalType
            ' Clearing writes through the ByRef parameters: the caller's date becomes the zero
            ' date, its rule becomes IS_FIXED and its offset becomes 0.
            Case LS_CAL_DATE.FOR_CLEAR
                PassDate = Date.FromOADate(0)
                CalType = LS_CAL_DATE.IS_FIXED
                PlusDaysMonths = 0

            Case LS_CAL_DATE.IS_FIXED
                Exit Sub

            Case LS_CAL_DATE.IS_TODAY
                ' The offset is added as whole days to the OLE Automation value, so any time of
                ' day carried by workdate stays in the result.
                PassDate = Date.FromOADate(workdate.ToOADate + PlusDaysMonths)

            Case LS_CAL_DATE.IS_CURRENT_MONTH
                temp = Format(workdate, "yyyy-MM-dd")
                If no1to2 = 1 Then
                    ' With no1to2 = 1 the result is the first day of the base month, moved by
                    ' PlusDaysMonths months.
                    PassDate = DateAdd(DateInterval.Month, CDbl(PlusDaysMonths), CDate(Left(temp, 8) & "01"))
                Else
                    ' Here the result is the last day of the base month plus PlusDaysMonths
                    ' months. The 25th plus 10 days always falls in the next month, and stepping
                    ' back one day from that month's first gives the wanted month end. For a
                    ' January base with offset 0: 25 January plus 10 days is 4 February, then 1
                    ' February, then 31 January.
                    PassDate = DateAdd(DateInterval.Day, 10, CDate(Left(temp, 8) & "25"))
                    PassDate = DateAdd(DateInterval.Month, CDbl(PlusDaysMonths), PassDate)
                    temp = Format(PassDate, "yyyy-MM-dd")
                    PassDate = DateAdd(DateInterval.Day, -1, CDate(Left(temp, 8) & "01"))
                End If

            Case LS_CAL_DATE.IS_1ST_DAY_CURRENT_MONTH
                temp = Format(workdate, "yyyy-MM-dd")
                ' For this rule the offset counts days from the first of the base month, not
                ' months. An offset of 4 gives the 5th.
                PassDate = DateAdd(DateInterval.Day, CDbl(PlusDaysMonths), CDate(Left(temp, 8) & "01"))

            Case LS_CAL_DATE.IS_WEEKDAY_START, _
                   LS_CAL_DATE.IS_WEEKDAY_MON, _
                   LS_CAL_DATE.IS_WEEKDAY_TUE, _
                   LS_CAL_DATE.IS_WEEKDAY_WED, _
                   LS_CAL_DATE.IS_WEEKDAY_THU, _
                   LS_CAL_DATE.IS_WEEKDAY_FRI, _
                   LS_CAL_DATE.IS_WEEKDAY_END
                ' Turns the rule into a Weekday number counted from Sunday. A rule value of 11
                ' gives target 1, which Weekday reports for Sunday.
                sWeekDate = CalType - 11 + 1

                Days = Weekday(workdate, FirstDayOfWeek.Sunday)
                ' Steps back one day at a time until the weekday matches. If workdate already
                ' falls on the target day it is kept, so the result is the most recent such day,
                ' today included.
                Do Until Days = sWeekDate Or Days < 1 Or Days > 7
                    workdate = DateAdd(DateInterval.Day, -1, workdate)
                    Days = Weekday(workdate, FirstDayOfWeek.Sunday)
                Loop
                If PlusDaysMonths = 0 Then
                    PassDate = workdate
                Else
                    ' A nonzero offset is added in days to the found weekday. For example, an
                    ' offset of 7 gives the same weekday one week later.
                    PassDate = Date.FromOADate(workdate.ToOADate + PlusDaysMonths)
                End If

            Case Else
                PassDate = Date.FromOADate(0)
        End Select
    End Sub

    '*************************************************************************
    '* FUNCTION: PeriodConvYYYYPPP
    '*  
    '*  PURPOSE: returns a formated period - YYYY/PPP
    '*
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*
    '*************************************************************************
    '''

    Public Function PeriodConvYYYYPPP(ByRef YYYYPPP As Integer) As String

        ' Formats a packed period as year and three-digit period, for example 2001005 becomes
        ' "2001/005". Values with fewer than seven digits are zero-padded on the left.
        PeriodConvYYYYPPP = Format(YYYYPPP, "0000/000")
    End Function

    '*************************************************************************
    '* FUNCTION: PeriodConvLocal
    '*  
    '*  PURPOSE: returns a formated period - logfile formatierung
    '*
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*
    '*************************************************************************
    '''

    Public Function PeriodConvLocal(ByRef YYYYPPP As Integer) As String
        PeriodConvLocal = Format(YYYYPPP, "0000/000")
    End Function

    '*************************************************************************
    '* FUNCTION:PeriodConvSmart
    '*  
    '*  PURPOSE: evaluates the smartinput language for a period
    '*  OPTIONS:
    '*     1:20
    '*     2:6/123
    '*     2:2001-5 --> 2:2001005
    '*
    '* CREATED: 22.04.1997
    '* CHANGED: 22.04.1997 V1.0
    '*
    '*************************************************************************
    '''

    Public Function PeriodConvSmart(ByRef Period As String, ByRef YYYYPPP As Integer) As Boolean
        ' The return value is an error flag: False means the text was understood, and True means
        ' it was rejected, with YYYYPPP set to 0.
        PeriodConvSmart = False

        ' Like patterns must match the whole string. Year-first and period-first forms accept "/",
        ' "." or "-" as the separator, and short periods are zero-filled to three digits. For
        ' example, "2001-5" becomes 2001005 and "6/2001" becomes 2001006.
        If Period Like "####[/.-]###" Then  'YYYY/PPP
            YYYYPPP = Val(Left(Period, 4) & Right(Period, 3))
        ElseIf Period Like "####[/.-]##" Then  'YYYY/PP  (Add PPP)
            YYYYPPP = Val(Left(Period, 4) & "0" & Right(Period, 2))
        ElseIf Period Like "####[/.-]#" Then  'YYYY/P    (Add PPP)
            YYYYPPP = Val(Left(Period, 4) & "00" & Right(Period, 1))

        ElseIf Period Like "###[/.-]####" Then  'PPP/YYYY
            YYYYPPP = Val(Right(Period, 4) & Left(Period, 3))
        ElseIf Period Like "##[/.-]####" Then  'PP/YYYY  (Add PPP)
            YYYYPPP = Val(Right(Period, 4) & "0" & Left(Period, 2))
        ElseIf Period Like "#[/.-]####" Then  'P/YYYY  (Add PPP)
            YYYYPPP = Val(Right(Period, 4) & "00" & Left(Period, 1))

        ElseIf Period Like "#######" Then  'YYYYPPP
            YYYYPPP = Val(Period)
        ElseIf Trim(Period) = "0" Or Trim(Period) = "" Then  'delete
            YYYYPPP = 0

        Else
            PeriodConvSmart = True
            YYYYPPP = 0
            Exit Function
        End If

        ' A nonzero result is accepted only if its first four digits, as a year, lie between 1000
        ' and 2300. Otherwise the flag is raised while the parsed value stays in YYYYPPP.
        If YYYYPPP Then                            ' validate calendar year
            If Val(Left(YYYYPPP, 4)) >= 1000 _
              And Val(Left(YYYYPPP, 4)) <= 2300 Then _
            Exit Function
            PeriodConvSmart = True
        End If
    End Function


    Public Function PeriodConvUser(ByRef UserInputPeriod As String) As Integer
        Dim positionslash As Short
        Dim year As Integer
        Dim Period As Integer
        ' Finds the year/period separator, trying "/" first and then ".". A missing separator, or
        ' one in the first position, returns 0.
        positionslash = InStr(UserInputPeriod, "/")
        If positionslash = 0 Then positionslash = InStr(UserInputPeriod, ".")
        If Trim(UserInputPeriod) = "" Or _
           positionslash <= 1 Then
            PeriodConvUser = 0
            Exit Function
        End If
        year = Val(Trim(Left(UserInputPeriod, positionslash - 1)))
        Period = Val(Trim(Mid(UserInputPeriod, positionslash + 1)))

        ' Returns 0 unless the year lies between 1000 and 2200 and the period lies between 1 and
        ' 999. Val reads any text that is not a number as 0, which also fails these checks.
        If year < 1000 Or year > 2200 Or _
           Period < 1 Or Period > 999 Then
            PeriodConvUser = 0
            Exit Function
        End If

        ' Packs the parts as four year digits and three period digits, so "2001/5" yields 2001005.
        PeriodConvUser = Val(Format(year, "0000") & Format(Period, "000"))

    End Function


    Public Function DatePack(ByRef VarDate As Date) As String
        ' Dates after 1900/01/01 are packed as ten characters yyMMddHHmm. Earlier or empty dates
        ' become ten zeros.
        DatePack = xif(VarDate > ConvDateAllLanguages("1900/01/01"), _
        Format(VarDate, "yyMMddHHmm"), "0000000000")
    End Function

    Public Function DateUnPack(ByRef VarDate As String) As Date
        ' Only eight-character strings that compare greater than the ten-zero string are parsed.
        ' They are sliced as YYYY-MM-DD, and any other input gives LE_DATE_IS_NULL.
        If Len(VarDate) = 8 And VarDate > "0000000000" Then
            On Error Resume Next
            Err.Clear()
            DateUnPack = ConvDateAllLanguages( _
            Microsoft.VisualBasic.Left(VarDate, 4) + "-" + Microsoft.VisualBasic.Mid(VarDate, 5, 2) + "-" + Microsoft.VisualBasic.Right(VarDate, 2))
            ' On Error Resume Next lets a failed conversion fall through, and the Err check then
            ' replaces the result with LE_DATE_IS_NULL.
            If Err.Number <> 0 Then DateUnPack = LE_DATE_IS_NULL
        Else
            DateUnPack = LE_DATE_IS_NULL
        End If
    End Function


    Public Function ImportText(ByRef FileNo As Short, _
                               ByRef Text As String) As String
        Dim LineText As String = ""
        Dim tmp As String
        Dim TableText As String = ""
        ' Text is a line already read by the caller. A line ending in "=@START" opens a block that
        ' runs until a trimmed "@END" line or end of file. This matches what ExportText writes
        ' when Tag ends with "=".
        If Microsoft.VisualBasic.Right(Text, Len("=@START")) = "=@START" Then

            While EOF(FileNo) = False

                ' Lines are joined with CRLF, and the separator is added before each read. Once a
                ' line has been gathered, the CRLF added just before reading "@END" stays at the
                ' end of the result.
                If TableText <> "" Then TableText = TableText & vbCrLf
                LineText = LineInput(FileNo)
                If Trim(LineText) = "@END" Then Exit While
                TableText = TableText & LineText
            End While
            tmp = TableText
        Else
            Dim position As Short
            ' For a single-line entry the value is everything after the first "=", at most 5000
            ' characters. A trailing "=" gives an empty value, and no "=" at all gives "???".
            position = InStr(Text, "=")
            If position Then
                If position <> Len(Text) Then _
                tmp = Mid(Text, position + 1, 5000) _
                Else _
                tmp = ""
            Else
                tmp = "???"
            End If
        End If
        ImportText = tmp
    End Function


    Public Sub ExportText(ByRef FileNo As Short, _
                          ByRef Tag As String, _
                          ByRef Text As String)
        ' Text holding any CR or LF is written as a block between a "Tag@START" line and an "@END"
        ' line, so ImportText can read it back across lines. Other text goes on one line right
        ' after Tag.
        If InStr(Text, Chr(10)) _
        Or InStr(Text, Chr(13)) Then
            PrintLine(FileNo, Tag & "@START")
            PrintLine(FileNo, Text)
            PrintLine(FileNo, "@END")
        Else
            PrintLine(FileNo, Tag & Text)
        End If

    End Sub



    '*************************************************************************
    '* FUNCTION:Pad
    '*  
    '*  PURPOSE: returns the left aqligned string
    '*  OPTIONS:
    '*     Length: 1 ... 255
    '*     Text: as string ( longer than Length --> sub strime to Length )
    '*
    '* CREATED: 05.09.1997
    '* CHANGED: 05.09.1997 V1.0
    '*
    '*************************************************************************
    '''

    Public Function Pad(ByRef Text As String, ByRef Length As Short) As String
        ' Left-aligns Text in a field of exactly Length characters, padding with spaces or cutting
        ' on the right. For example, ("ab", 5) gives "ab   " and ("abcdef", 3) gives "abc".
        Pad = Left(Text & Space(Length), Length)
    End Function

    '*************************************************************************
    '* FUNCTION:PadLeft
    '*  
    '*  PURPOSE: returns the right aligned string
    '*  OPTIONS:
    '*     Length: 1 ... 255
    '*     Text: as string ( longer than Length --> sub strime to Length )
    '*
    '* CREATED: 05.09.1997
    '* CHANGED: 05.09.1997 V1.0
    '*
    '*************************************************************************
    '''

    Public Function PadLeft(ByRef Text As String, ByRef Length As Short) As String
        ' Right-aligns Text in Length characters, so cutting keeps the rightmost characters. For
        ' example, ("ab", 5) gives "   ab" and ("abcdef", 3) gives "def".
        PadLeft = Right(Space(Length) & Text, Length)
    End Function

    '*************************************************************************
    '* FUNCTION:StringReplace
    '*  
    '*  PURPOSE: replaces substrings in strings
    '*  OPTIONS:
    '*     Orginal: as string ( examp: "hallo" )
    '*     ReplaceString: as string ( examp: "a" )
    '*     WithString: as string ( examp: "e" )
    '*
    '* CREATED: 05.09.1997
    '* CHANGED: 05.09.1997 V1.0
    '*
    '*************************************************************************
    '''

    Public Function StringReplace(ByRef Orginal As String, _
                                   ByRef ReplaceString As String, _
                                   ByRef WithString As String) _
                                   As String
        ' Replaces every occurrence, using the case-sensitive binary comparison that Replace uses
        ' by default.
        Return Replace(Orginal, ReplaceString, WithString)
    End Function

    '*************************************************************************
    '* FUNCTION:LsEngineVersion
    '*  
    '*  PURPOSE: gets the version of the LsEngine
    '*
    '* CREATED: 03.01.2002
    '*
    '*************************************************************************

    Public Function LsEngineVersion() As String
        Try
            Dim work As String
            ' My.Application.Info reports the version of the assembly that holds this code, shown
            ' as Major.Minor.Build.Revision. Any exception gives "unknown" in lower case.
            work = My.Application.Info.Version.Major & "." & _
                   My.Application.Info.Version.Minor & "." & _
                   My.Application.Info.Version.Build & "." & _
                   My.Application.Info.Version.Revision
            LsEngineVersion = work
            Exit Function

        Catch
            LsEngineVersion = "unknown"
        End Try
    End Function

    '*************************************************************************
    '* FUNCTION:GetComputerName
    '*  
    '*  PURPOSE: returns the name of the computer and return "unknown" if a exception occur
    '*
    '* CREATED:  10.04.2006 Observe globalization and requires a FULL TRUSTED station.
    '*
    '*************************************************************************
    Function GetComputerName() As String
        Try
            ' The DNS host name is upper-cased and cut to 35 characters, and any failure gives
            ' "Unknown" with a capital U. GetComputerNameRaw returns the same name unchanged.
            GetComputerName = Left(Microsoft.VisualBasic.UCase(System.Net.Dns.GetHostName), 35)
        Catch
            GetComputerName = "Unknown"
        End Try
    End Function

    Function GetComputerNameRaw() As String
        Try
            GetComputerNameRaw = System.Net.Dns.GetHostName
        Catch
            GetComputerNameRaw = "Unknown"
        End Try
    End Function

    Function GetSystemDir() As String
        ' The system folder path is lower-cased and always ends with a backslash, so callers can
        ' append file names directly.
        Dim result As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System).ToLower
        If Microsoft.VisualBasic.Right(result, 1) <> "\" Then result = result + "\"
        Return result
    End Function

    Function GetTempDir() As String
        ' The temp path keeps its case but, like GetSystemDir, always ends with a backslash.
        Dim result As String = My.Computer.FileSystem.SpecialDirectories.Temp
        If Microsoft.VisualBasic.Right(result, 1) <> "\" Then result = result + "\"
        Return result
    End Function

    Private Function GetWindowsGacFolder() As String
        Dim result As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System).ToLower
        Dim n As Integer
        ' Cuts the system folder back to its parent, keeping the backslash, and appends the
        ' GAC_MSIL path. For example, "c:\windows\system32" becomes
        ' "c:\windows\assembly\GAC_MSIL\".
        n = InStrRev(result, "\")
        result = Microsoft.VisualBasic.Left(result, n) & "assembly\GAC_MSIL\"
        Return result
    End Function

    Public Function GetWindowsFolder(ByRef CSIDL_FolderConst As Integer, ByRef BrowseErrMessage As String) As String
        ' Only the folder constant is passed on to GetSpecialDir. BrowseErrMessage is neither read
        ' nor set.
        Return GetSpecialDir(CSIDL_FolderConst)
    End Function

End Class

' Exposes a set of engine helpers through one COM-creatable object: hashing, encryption and code
' pass-throughs, number, colour and date conversion, file, folder, registry and binary-file
' access, and dialog windows. Most members forward to the csEngineBase handed to Initialize, so
' Initialize must run before any other member is used. Two pieces of state outlive a call: one
' binary file handle, used in the order FileBinaryOpen, FileBinaryGet*, FileBinaryClose, and the
' last folder-browse path. The VbScript variants take Object arguments and copy ByRef results back
' into them for late-bound callers.
Option Strict Off
Option Explicit On

Imports Xceed.Compression
Imports Xceed.Zip
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports System.Drawing.Text
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Reflection
Imports Microsoft
''' <summary>
''' The ProgId attribute names the class for COM creation by late binding. The Object and ByRef
''' parameters on the VbScript members serve callers that use that route.
''' </summary>
<System.Runtime.InteropServices.ProgId("RenverexLibrary_NET.csLibrary")> Public Class csLibrary

    ''' <summary>
    ''' Set only by Initialize. Nearly every member dereferences it, so a call made before
    ''' Initialize fails with a null reference. In Message that failure is swallowed by the empty
    ''' Catch.
    ''' </summary>
    Private EngineBase As csEngineBase
    ''' <summary>
    ''' FreeFile number set by FileBinaryOpen and read by the FileBinaryGet* methods and
    ''' FileBinaryClose. Only one binary file is tracked at a time: a second open overwrites the
    ''' number, and the first file is not closed.
    ''' </summary>
    Private mFileBinaryNo As Short
    ''' <summary>
    ''' Path from the most recent WindowBrowseFolders call, read back by WindowBrowseFoldersResult.
    ''' It holds Nothing until the first browse.
    ''' </summary>
    Private mFolderBrowseResult As String

    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub

    ''' <summary>
    ''' The text is encoded as UTF-8 and hashed with SHA-256 into 32 bytes, then returned as Base64.
    ''' Every input therefore gives a 44-character string ending in one "=", and equal text always
    ''' gives an equal key.
    ''' </summary>
    Public Function HashKeySHA(StringBuffer As String) As String
        Dim HashValue() As Byte, MessageBytes As Byte() = UTF8Encoding.UTF8.GetBytes(StringBuffer)
        Dim mSha256 As New SHA256Managed()
        HashValue = mSha256.ComputeHash(MessageBytes)
        Return Convert.ToBase64String(HashValue)
    End Function
    Public Function DecryptTripleDES(SecretKey As String, Buffer As String) As String
        Return EngineBase.CodeDecryptTripleDES(SecretKey, Buffer)
    End Function
    Public Function EncryptTripleDES(SecretKey As String, Buffer As String) As String
        Return EngineBase.CodeEncryptTripleDES(SecretKey, Buffer)
    End Function
    ReadOnly Property SilentRunning() As Boolean
        Get
            Return EngineBase.ec.SilentRunning
        End Get
    End Property
    Public Function ConvertANSItoOEM(ByVal AnsiStr As String) As String
        ' Empty input returns "" without calling the engine. ConvertOEMtoANSI below does the same.
        If AnsiStr = "" Then Return ""
        Return EngineBase.ANSItoOEM(AnsiStr)
    End Function
    Public Function ConvertOEMtoANSI(ByVal OEMStr As String) As String
        If OEMStr = "" Then Return ""
        Return EngineBase.OEMtoANSI(OEMStr)
    End Function
    ReadOnly Property UniqueID(ByVal RandomizeMode As Boolean) As Decimal
        Get
            Return EngineBase.UniqueIDCurrency(RandomizeMode)
        End Get
    End Property
    ReadOnly Property UniqueIDDouble() As Double
        Get
            Return EngineBase.UniqueIDNumber()
        End Get
    End Property
    WriteOnly Property HourGlassCursor() As Boolean
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Function KeywordFindNext(ByRef SQLcmd As String, ByRef StartPosition As Integer, ByRef SqlKeyWord As String, ByRef FoundAtPos As Integer, Optional ByRef PossibleTerminators As String = "") As Boolean
        Return EngineBase.sql_KeywordFindNext(SQLcmd, StartPosition, SqlKeyWord, FoundAtPos, PossibleTerminators)
    End Function
    Public Sub Message(ByRef Title As String, ByRef Message As String, ByRef Seconds As Integer, Optional ByRef WarningIcon As Boolean = False, Optional ByRef DoBeep As Boolean = True)
        Try
            ' All three logs are written before SilentRunning is checked. A silent run therefore
            ' still records every message in the message log, in the user-state log under "MES"
            ' with session, user and profile, and in the event log as warning or info, but shows
            ' nothing.
            EngineBase.LogMessage("Message", "Title=" & Title & " Message=" & Message)
            EngineBase.UserSystemLoggingStateAdd("MES", EngineBase.ec.SessionIdUserLogon, EngineBase.CurUser.Code, EngineBase.CurUser.ProfileCode, Message)

            EngineBase.LogEvent(Title, Message, IIf(WarningIcon, LS_LOG_CATEGORY.IS_WARNING, LS_LOG_CATEGORY.IS_INFO))
            If EngineBase.ec.SilentRunning Then Exit Sub
            If DoBeep AndAlso (Not EngineBase.ec.SilentRunning) Then Call Beep()
            ' The window counter and done flag on PassWin are updated before the form is built, so
            ' they show that a message was raised even if building or showing the dialog then
            ' throws.
            EngineBase.PassWin.MessageWindowCount += 1
            EngineBase.PassWin.MessageWindowDone = True
            Dim oForm As fmSystemDialog, oBox As New csEngineFormSystemWarning
            oBox.ProductName = Title
            oBox.DetailedMessage = Message
            oBox.ComputerName = EngineBase.GetComputerName
            oBox.Version = EngineBase.ApplicationVersion
            oBox.Seconds = Seconds
            oBox.IsWarning = WarningIcon
            oForm = New fmSystemDialog
            oForm.FormCategory = LS_ENGINE_WIN_DIALOG_CAT.IS_MESSAGE
            oForm.FormDetails = oBox
            ' Show is non-modal and returns at once. The caller is not blocked while the dialog
            ' stays up for the given Seconds. Any exception from logging or from the form is
            ' dropped by the empty Catch.
            oForm.Show()
        Catch
        End Try
    End Sub
    Public Function RemoveCrLf(ByRef Buffer As String, ByRef StripCRLFFromEndAsWell As Boolean) As String
        Return EngineBase.StripCRLF(Buffer, StripCRLFFromEndAsWell)
    End Function
    Public Sub RemoveComments(ByRef Buffer As String)
        EngineBase.sql_RemoveComments(Buffer)
    End Sub
    Public Function ShellWindows(ByRef CommandLine As String, ByRef Mode As Short) As Double
        ' Shell starts the program asynchronously and returns its process id, widened to Double.
        ' Mode is passed through as the window style.
        Return Shell(CommandLine, Mode)
    End Function
    Public Function GetWindowsVersion() As LS_WINDOWS_VERSION
        ' Only an empty OS environment variable gives IS_WIN98. Every other combination returns
        ' IS_WINNT.
        If Len(Environ("OS")) = 0 Then
            GetWindowsVersion = LS_WINDOWS_VERSION.IS_WIN98
        ElseIf Len(Environ("PROGRAMFILES")) = 0 Then
            GetWindowsVersion = LS_WINDOWS_VERSION.IS_WINNT
        Else
            GetWindowsVersion = LS_WINDOWS_VERSION.IS_WINNT
        End If

    End Function
    Public Function GetServers(ByRef Category As LS_SERVER_LIST_TYPES, ByRef ServerList() As String, ByRef Count As Short) As Boolean
        Return EngineBase.GetServerList(Category, ServerList, Count)
    End Function
    Public Function GetDomains(ByRef List() As String, ByRef Count As Integer) As Boolean
        Return EngineBase.WindowsGetDomains(List, Count)
    End Function
    Public Function GetDomainUsers(ByRef DomainName As String, ByRef List() As String, ByRef Count As Integer) As Boolean
        Return EngineBase.WindowsGetDomainUsers(DomainName, List, Count)
    End Function
    Public Function GetDomainGroups(ByRef DomainName As String, ByRef List() As String, ByRef Count As Integer) As Boolean
        Return EngineBase.WindowsGetDomainGroups(DomainName, List, Count)
    End Function
    Public Function GetDomainGroupsAndUsers(ByRef DomainName As String, ByRef List() As String, ByRef Count As Integer) As Boolean
        Return EngineBase.WindowsGetDomainGroupsAndUsers(DomainName, List, Count)
    End Function
    Public Function GetUserName() As String
        Return EngineBase.WindowsGetUserName()
    End Function
    Public Function GetUserDomain() As String
        Return EngineBase.WindowsGetUserDomain()
    End Function
    Public Function RegisterDLL(ByRef Filename As String, Optional ByRef WaitMilliSecondsForRegister As Integer = 2000, Optional ByRef SilientMode As Boolean = True, Optional ByRef ShowError As Boolean = False) As Boolean
        Dim p As String
        Dim boError As Boolean
        boError = False
        EngineBase.LogMessage("oLibrary.RegisterDLL", Filename & " Wait MilliSec=" & WaitMilliSecondsForRegister)
        ' The return value is True on failure and False on success. A missing file sets the error
        ' flag and can show a message box (only when ShowError is set and not running silently),
        ' but regsvr32 is still launched afterwards.
        If EngineBase.FileExistsCheck(Trim(Filename)) <> LS_LIBRARY.FILE_EXISTS Then
            boError = True
            EngineBase.LogMessage("", "File Not found")
            If ShowError Then
                If Not EngineBase.ec.SilentRunning Then
                    MsgBox(EngineBase.TranslateMes("@FILENOTFOUND") + Chr(13) + Filename, 48, EngineBase.TranslateMes("@ERROR"))
                End If
            End If
        End If
        On Error Resume Next
        ' Adds /s only when SilientMode is set, and trims and quotes the file name so a path
        ' containing spaces stays one argument.
        p = "regsvr32.exe " & IIf(SilientMode, "/s ", "") & Chr(34) & (Trim(Filename)) & Chr(34)
        EngineBase.LogMessage("", EngineBase.GetSystemDir & p)
        Err.Clear()

        ' Style 2 starts the window minimized with focus. Shell does not wait for regsvr32 to
        ' finish, so the Sleep only gives it time. The outcome of the registration itself is never
        ' checked, only whether Shell raised an error, which skips the wait.
        Shell(EngineBase.GetSystemDir & p, 2)
        If Err.Number Then
            boError = True

        ElseIf WaitMilliSecondsForRegister > 0 Then
            System.Threading.Thread.Sleep(WaitMilliSecondsForRegister)
        End If
        EngineBase.LogMessage("oLibrary.RegisterDLL", "End")
        Return boError
    End Function
    Public Sub SleepMilliseconds(ByVal Milliseconds As Integer)
        System.Threading.Thread.Sleep(Milliseconds)
    End Sub
    Public Sub Help(ByRef HelpKey As String)
        EngineBase.WindowHelp(HelpKey, "")
    End Sub
    Public Sub HelpBasedOnProduct(ByRef ProductIndex As Short)
        EngineBase.WindowHelpBasedOnProductConIndex(ProductIndex, False)
    End Sub
    Public Sub HelpBasedOnProductCode(ByRef ProductCode As String, Optional ByRef SuppressIfNone As Boolean = False)
        Dim i As Short
        ' The product code is trimmed and upper-cased, then compared exactly against each
        ' connection's ProductCode. The first match opens that product's help. Without a match,
        ' help for index 0 opens unless SuppressIfNone is set.
        For i = 0 To EngineBase.curcon.Count
            If Trim(UCase(ProductCode)) = EngineBase.curcon.Item(i).ProductCode Then
                EngineBase.WindowHelpBasedOnProductConIndex(i, False)
                Exit Sub
            End If
        Next i
        If (SuppressIfNone = False) Then EngineBase.WindowHelpBasedOnProductConIndex(0, False)
    End Sub
    Public Function UniqueSectionStamp() As String
        ' Timer is seconds since midnight with a fraction. Right takes the last six characters of
        ' its string form, so calls within the same Timer reading return the same stamp, and
        ' stamps can recur on another day.
        UniqueSectionStamp = "DravoZo" & Right(Microsoft.VisualBasic.Timer, 6)
    End Function
    Public Function WindowAlwaysOnTop(ByRef hwnd As Integer, ByRef SetToTop As Boolean) As Integer
        Return EngineBase.WindowOnTop(hwnd, SetToTop)
    End Function
    Public Function WindowSetToForeGround(ByRef MehWnd As Integer) As Integer
        Return EngineBase.WindowSetForeGround(MehWnd)
    End Function
    Public Function WindowBrowseFolders(ByRef Title As String, ByRef Result As String, Optional ByRef BrowseFor As LS_BROWSE = LS_BROWSE.FOR_DESKTOP, Optional ByRef BrowseFlag As LS_BROWSE_FLAG = LS_BROWSE_FLAG.IS_DEFAULT, Optional ByRef hwnd As Integer = 0) As Short
        Dim boResult As Boolean
        ' The Boolean result converts to the Short return value as -1 for True and 0 for False.
        ' The chosen path is kept so WindowBrowseFoldersResult can return it later.
        boResult = EngineBase.BrowseWindow(hwnd, Title, Result, BrowseFor, BrowseFlag)
        WindowBrowseFolders = boResult
        mFolderBrowseResult = Result
    End Function
    Public Function WindowBrowseFoldersResult() As String
        WindowBrowseFoldersResult = mFolderBrowseResult
    End Function
    Public Function WindowInputBox(ByRef Title As String, ByRef Comment As String, ByRef MaxLength As Short, ByRef Text As String, Optional ByRef IsPassword As Boolean = False) As Boolean
        Return EngineBase.WindowInBox(Title, Comment, MaxLength, Text, IsPassword)
    End Function
    Public Function WindowInputBoxVbScript(ByRef Title As Object, ByRef Comment As Object, ByRef MaxLength As Object, ByRef Text As Object, Optional ByRef IsPassword As Boolean = False) As Boolean
        ' The Object argument is copied into a String local, passed ByRef, and the edited text is
        ' written back, so the caller's Object receives the entered value. The other Object
        ' arguments convert implicitly under Option Strict Off.
        Dim tempTEXT As String = Text
        WindowInputBoxVbScript = EngineBase.WindowInBox(Title, Comment, MaxLength, tempTEXT, IsPassword)
        Text = tempTEXT
    End Function
    Public Function WinRegFind(ByVal HKEY_CONST As LS_WINREG, ByVal Directory As String, ByVal KeyName As String, ByRef RValue As String) As Boolean
        Return EngineBase.RegFind(HKEY_CONST, Directory, KeyName, RValue)
    End Function
    Public Function WinRegFindVbScript(ByRef HKEY_CONST As Object, ByRef Directory As Object, ByRef KeyName As Object, ByRef RValue As Object) As Boolean
        ' Same copy-in, copy-out pattern as WindowInputBoxVbScript, so the found registry value
        ' reaches the caller's Object argument.
        Dim tempVal As String = RValue
        WinRegFindVbScript = EngineBase.RegFind(HKEY_CONST, Directory, KeyName, tempVal)
        RValue = tempVal
    End Function
    Public Function WinRegCreate(ByVal HKEY_CONST As LS_WINREG, ByVal Directory As String, ByVal KeyName As String) As Boolean
        Return EngineBase.RegCreate(HKEY_CONST, Directory, KeyName)
    End Function
    Public Function WinRegCommit(ByVal HKEY_CONST As LS_WINREG, ByVal Directory As String, ByVal KeyName As String, ByVal RValue As String) As Boolean
        Return EngineBase.RegCommit(HKEY_CONST, Directory, KeyName, RValue)
    End Function
    Public Function DateCalculateCaption(ByRef CalType As LS_CAL_DATE) As String
        Return EngineBase.DateCalCaption(CalType)
    End Function
    Public Sub DateCalculateRelative(ByRef OverRideDate As Date, ByRef PassDate As Date, ByRef CalType As LS_CAL_DATE, ByRef PlusDaysMonths As Short, ByRef no1to2 As Short)
        Call EngineBase.DateCalRelative(OverRideDate, PassDate, CalType, PlusDaysMonths, no1to2)
    End Sub
    Public Function UniqueCodeBasedOnDescription(ByRef Description As String, ByRef HistoryBuffer As String) As String
        Dim Result As String, i As Short
        ' Tries engine variants 1, 2 and 3 in turn and keeps the first not already present in
        ' HistoryBuffer. The Binary compare makes the check case-sensitive, so "AB" and "ab" count
        ' as different codes.
        Result = EngineBase.InternalCodeGenerate(Description, 1)
        If InStr(HistoryBuffer, "{" & Result & "}", CompareMethod.Binary) Then
            Result = EngineBase.InternalCodeGenerate(Description, 2)
            If InStr(HistoryBuffer, "{" & Result & "}", CompareMethod.Binary) Then
                Result = EngineBase.InternalCodeGenerate(Description, 3)
                If InStr(HistoryBuffer, "{" & Result & "}", CompareMethod.Binary) Then
                    ' Fallback after all three variants are taken: variant 1 plus a numeric
                    ' suffix. For example, if "ABC" and the other variants are taken, "ABC1" is
                    ' tried, then "ABC2", and so on up to 9999.
                    For i = 1 To 9999
                        Result = EngineBase.InternalCodeGenerate(Description, 1) & i
                        If InStr(HistoryBuffer, "{" & Result & "}", CompareMethod.Binary) = 0 Then Exit For
                    Next i
                End If
            End If
        End If
        UniqueCodeBasedOnDescription = Result
        ' Wrapping each code in braces makes the InStr checks match whole codes only. For example,
        ' "{AB}" is not found inside "{ABC}". Passing the same buffer to later calls keeps their
        ' codes distinct.
        HistoryBuffer = HistoryBuffer & "{" & Result & "}"
    End Function

    Public Function ValDbl(ByVal Value As String) As Double
        Return EngineBase.ValDouble(Value)
    End Function
    Public Function ValCur(ByVal Value As String) As Decimal
        Return EngineBase.ValCurrency(Value)
    End Function
    Public Function ValInt(ByVal Value As String) As Short
        On Error Resume Next
        Dim tempValue As Short = 0
        ' RTrim makes blank or all-space input return 0 before any conversion.
        If RTrim(Value) = "" Then Return tempValue
        ' Val stops at a comma, so Val("1,234") gives 1. CShort instead parses by the current
        ' culture, giving 1234 where the comma groups thousands. If CShort raises an error, such
        ' as overflow beyond 32767, the Val result is used instead.
        If InStr(Value, ",") Then
            Err.Clear()
            tempValue = CShort(Value)
            If Err.Number Then tempValue = Val(Value)
            Return tempValue
        End If
        ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and "abc" gives
        ' 0. CInt rounds half to even, so "3.7" gives 4 and "2.5" gives 2.
        Return CInt(Val(Value))
        Return tempValue
    End Function
    Public Function ValLng(ByVal Value As String) As Integer
        On Error Resume Next
        Dim tempValue As Integer = 0
        If RTrim(Value) = "" Then
            tempValue = 0
            Return tempValue
        End If
        ' Same comma handling as ValInt, but with the Integer range. A CInt failure falls back to
        ' the truncated Val reading.
        If InStr(Value, ",") Then
            Err.Clear()
            tempValue = CInt(Value)
            If Err.Number Then tempValue = CInt(Val(Value))
            Return tempValue
        End If
        Return CInt(Val(Value))
        Return tempValue
    End Function
    Public Function ConvSolidColour(ByRef Colour As Double) As Integer
        ' Values whose hex form has fewer than eight digits get bit &H2000000 set. For example,
        ' 255 (Hex "FF") becomes &H20000FF. Eight-digit values, at or above &H10000000, are
        ' returned unchanged.
        If Len(Hex(Colour)) < 8 Then
            Return CLng(Colour) Or &H2000000
        Else
            Return CInt(Colour)
        End If
    End Function
    Public Function ConvCellColumnRef(ByRef ColumnNo As Integer) As String
        Dim ColumnTen As Short, ColumnOne As Integer, Result As String
        Result = ""
        ' Numbers below 1 are treated as column 1, "A". Subtracting 26 per pass yields a first
        ' letter and a remainder in 1..26. For example, 28 gives ColumnTen 1 and ColumnOne 2, so
        ' "AB". Also 26 gives "Z", and 52 gives "AZ".
        ColumnOne = IIf(ColumnNo < 1, 1, ColumnNo)
        Do Until ColumnOne <= 26
            ColumnOne = ColumnOne - 26
            ColumnTen = ColumnTen + 1
        Loop
        If ColumnTen Then Result = Chr(65 + ColumnTen - 1)
        If ColumnOne Then Result = Result & Chr(65 + ColumnOne - 1)
        ConvCellColumnRef = Result
    End Function
    Public Function PasswordCode(ByRef SecCode As String, ByRef data_text As String) As String
        ' Only a SecCode equal to the engine's SecretOpenGateLevel1 runs SecretCode. Any other
        ' code returns data_text unchanged, with no error raised. PasswordDecode follows the same
        ' rule.
        If SecCode = EngineBase.SecretOpenGateLevel1 Then
            PasswordCode = EngineBase.SecretCode(data_text)
        Else
            PasswordCode = data_text
        End If
    End Function
    Public Function PasswordDecode(ByRef SecCode As String, ByRef data_text As String) As String
        If SecCode = EngineBase.SecretOpenGateLevel1 Then
            PasswordDecode = EngineBase.SecretDecode(data_text)
        Else
            PasswordDecode = data_text
        End If
    End Function
    Public Function ConvDateString(ByVal Value As String) As Date
        Return EngineBase.ConvertDateString(Value)
    End Function
    Public Function ConvOdbcCurrency(ByVal Number As Object) As Decimal
        Return EngineBase.OdbcCurrency(Number)
    End Function
    Public Function ConvOdbcDouble(ByVal Number As Object) As Decimal
        Return Convert.ToDecimal(EngineBase.OdbcDouble(Number))
    End Function
    Public Function ConvDate(ByVal ymd As Object) As Object
        Dim s As String

        ' The return type is Object and its kind depends on the input. A Date input gives a
        ' "yyyyMMdd" String. Eight-digit text gives the engine's conversion or its null date.
        ' Other parseable text gives a Date. Parse errors reach L0 and give LE_DATE_IS_NULL.
        Select Case VarType(ymd)
            Case VariantType.Date
                If IsDate(ymd) Then
                    ConvDate = Format(ymd, "yyyyMMdd")
                Else
                    ConvDate = "00000000"
                End If
            ' VariantType.Integer is the 32-bit type only. Short and Long inputs fall through to
            ' Case Else, where they are converted with Str first.
            Case VariantType.Double, VariantType.String, VariantType.Integer, VariantType.Decimal
                If ymd Like "########" Then
                    ' An eight-digit value below 19010101 or above 22990101 is treated as out of
                    ' range and returns the engine's null-date value. The one exception is
                    ' 18991229, which returns Date.FromOADate(-1), the day before the OLE
                    ' automation zero date.
                    If ymd < "19010101" Or ymd > "22990101" Then
                        If ymd = "18991229" Then Return Date.FromOADate(-1)
                        Return EngineBase.LE_DATE_IS_NULL
                    End If
                    ConvDate = EngineBase.DateConvFromSunFormat(ymd)
                Else
                    On Error GoTo L0
                    ' Six digits are split into three two-digit fields joined by hyphens. CDate
                    ' then decides their order by the current culture. Any other text goes
                    ' straight to CDate.
                    If ymd Like "######" = True Then
                        Return CDate(Left(ymd, 2) & "-" & Mid(ymd, 3, 2) & "-" & Right(ymd, 2))
                    Else
                        Return CDate(ymd)
                    End If
                End If
            Case Else
                ' Str adds a leading space for non-negative numbers, which LTrim removes before
                ' the date and eight-digit tests.
                s = LTrim(Str(ymd))
                If IsDate(s) Then Return Format(s, "yyyyMMdd")
                If s Like "########" Then
                    If s < "19010101" Or s > "22990101" Then
                        If s = "18991229" Then Return Date.FromOADate(-1)
                        Return EngineBase.LE_DATE_IS_NULL
                    End If
                    ConvDate = EngineBase.DateConvFromSunFormat(s.ToString)
                Else
                    On Error GoTo L0
                    If s Like "######" Then Return CDate(Left(s, 2) & "-" & Mid(s, 3, 2) & "-" & Right(s, 2))
                    ' When nothing matches, the input type and value are reported through
                    ' SystemWarning, and the current date and time is returned rather than the
                    ' null date.
                    EngineBase.SystemWarning("oLibrary.ConvDate", "Invalid variant type of " & TypeName(ymd) & " Value=" & ymd)
                    ConvDate = Now
                End If
        End Select
        Exit Function
L0:
        ' Reached only after a CDate failure, enabled by the preceding On Error GoTo.
        ConvDate = EngineBase.LE_DATE_IS_NULL
    End Function
    Public Function ComputerName() As String
        Return EngineBase.GetComputerName()
    End Function
    Public Function TempDir() As String
        Return EngineBase.GetTempDir()
    End Function
    Public Function SpecialDir(ByRef Category As LS_SPECIAL_DIR) As String
        Return EngineBase.GetSpecialDir(Category)
    End Function
    Public Function SystemDir() As String
        Return EngineBase.GetSystemDir()
    End Function
    Public Function UserApplicationDataDir() As String
        Return EngineBase.GetUserAppDataDir()
    End Function
    Public Function UserDocumentsDir() As String
        Return EngineBase.GetUserDocumentsDir()
    End Function
    Public Function DirectoryError(ByVal DirPath As String) As LS_LIBRARY
        Dim TempFile As String = ""
        DirectoryError = CType(-1, LS_LIBRARY)
        On Error GoTo L0
        ' Builds a probe name: "T" plus the last five characters of Timer, with a backslash added
        ' only when the path lacks one. For example, "Work" gives "Work\T" followed by those
        ' characters.
        TempFile = DirPath & IIf(Right(DirPath, 1) = "\", "", "\") & "T" & Right(CObj(Microsoft.VisualBasic.Timer), 5)
        Dim iFreefileID As Short
        iFreefileID = FreeFile()
        ' If open, close and delete all succeed, FILE_EXISTS is returned. Otherwise L0 returns the
        ' runtime error number of the first failing step, converted to LS_LIBRARY.
        FileOpen(iFreefileID, TempFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        FileClose(iFreefileID)
        Kill(TempFile)
        Return LS_LIBRARY.FILE_EXISTS
L0:
        Return Err.Number
    End Function
    Public Function DirectoryCopy(ByVal SourceDirectory As String, ByVal DestDirectory As String) As Boolean
        Return EngineBase.DirCopy(SourceDirectory, DestDirectory, True)
    End Function
    Public Sub DirectoryAttributes(ByRef Directory As String, Optional ByRef FileAttribute As Short = 0)
        EngineBase.DirAttrib(Directory, CType(FileAttribute, FileAttributes))
    End Sub
    Public Sub DirectoryDelete(ByRef Directory As String)
        EngineBase.DirDelete(Directory)
    End Sub
    Public Function DirectoryExists(ByVal Directory As String) As Boolean
        Return EngineBase.DirExists(Directory)
    End Function
    Public Function FileKill(ByVal Filename As String, Optional ByVal SuperDirectoryKill As Boolean = False) As Short
        If SuperDirectoryKill Then
            EngineBase.FileDeleteSuper(Filename)
        Else
            Return EngineBase.KillFile(Filename, False)
        End If
    End Function
    Public Function FileNameGroom(ByRef Filename As String) As String
        Return EngineBase.FileNameGrooming(Filename)
    End Function
    Public Function FileCheck(ByVal Filename As String) As LS_LIBRARY
        Return EngineBase.FileExistsCheck(Filename)
    End Function
    Public Function FileCopy(ByVal Source As String, ByVal Dest As String) As Boolean
        Dim TempName As String, flist() As String,
            tempDirectoryAndFile As String, p As Integer
        ' The return value is False on success and True on failure. Without a wildcard, Dest is
        ' first tried as a full target file name, overwriting any existing file.
        If InStr(Source, "*") = 0 Then
            Try
                File.Copy(Source, Dest, True)
                Return False
            Catch ex As Exception
                Try
                    ' If the first copy fails, Dest is treated as a folder and the source file
                    ' name is appended. Only failure of both attempts returns True.
                    If Right(Dest, 1) <> "\" Then Dest = Dest & "\"
                    File.Copy(Source, Dest & FileNameFromDirectory(Source), True)
                    Return False
                Catch
                    Return True
                End Try
            End Try
        Else
            Try
                ' Splits at the last backslash, or else at the last colon, into folder and
                ' pattern. For example, "Data\*.txt" gives folder "Data\" and pattern "*.txt". An
                ' empty folder part makes Directory.GetFiles throw, so True is returned.
                p = InStrRev(Source, "\")
                If p = 0 Then p = InStrRev(Source, ":")
                TempName = Mid(Source, p + 1, 1000)
                tempDirectoryAndFile = Left(Source, p)
                flist = Directory.GetFiles(tempDirectoryAndFile, TempName)
                If Right(Dest, 1) <> "\" Then Dest = Dest & "\"
                For p = 0 To flist.Length - 1
                    Try
                        ' Each per-file failure is skipped silently. The method still returns
                        ' False even if some or all files were not copied.
                        File.Copy(flist(p), Dest & FileNameFromDirectory(flist(p)), True)
                    Catch
                    End Try
                Next p
                Return False
            Catch
                Return True
            End Try
        End If
    End Function
    Public Function FileNameFromDirectory(ByVal DirectoryAndFileName As String, Optional ByRef ReturnDirectoryPortion As String = "") As String
        Dim Result As String, tempReturnDirectoryPortion As String = ""

        ' The engine fills a local for the folder part, which is then copied into the optional
        ' ByRef argument, so callers that omit it get only the file name.
        Result = EngineBase.FileNameFromDirectoryGet(DirectoryAndFileName, tempReturnDirectoryPortion)
        If Not (IsNothing(ReturnDirectoryPortion)) Then ReturnDirectoryPortion = tempReturnDirectoryPortion
        Return Result
    End Function
    ''' <summary>
    ''' Reversible text cipher. Encoded form: "DRAVOZO81/" followed by FileEnCrypt of
    ''' "yy-MM-dd|&lt;password reversed&gt;&lt;TAB&gt;HH:mm:ss&lt;CRLF&gt;&lt;buffer&gt;", with runs
    ''' of zeros then shortened. Decoding returns "" on any mismatch.
    ''' </summary>
    Public Function CypherBuffer(ByVal Buffer As String, ByVal Password As String, Optional ByVal DeCode As Boolean = False) As String
        Dim a As Long, TempDatePart, ss As String, Result As String = ""
        On Error GoTo L0
        If DeCode = False Then
            ' Reverses the password character by character. For example, "abc" becomes "cba",
            ' which is placed after the date and "|" in the plaintext header.
            a = Len(Password)
            Do Until a < 1
                Result = Result & Mid(Password, a, 1)
                a = a - 1
            Loop
            ss = "DRAVOZO81/" & EngineBase.FileEnCrypt(Format(Now, "yy-MM-dd") & "|" & Trim(Result) & vbTab & Format(Now, "HH\:mm\:ss") & vbCrLf & Buffer)
            ' Longest runs are replaced first so four zeros become one marker rather than two
            ' two-zero markers. For example, "000000" becomes the four-zero marker followed by the
            ' two-zero marker. Decoding expands the markers back in the same order.
            ss = Replace(ss, "0000", Chr(&H3D))
            ss = Replace(ss, "000", Chr(&H2D))
            ss = Replace(ss, "00", Chr(&H2E))
            CypherBuffer = ss
            Exit Function
        Else
            ' Input without the fixed prefix returns Nothing from the function, which callers
            ' comparing with "" treat as empty.
            If Left(Buffer, Len("DRAVOZO81/")) <> "DRAVOZO81/" Then Exit Function
            ss = Mid(Buffer, Len("DRAVOZO81/") + 1)
            ss = Replace(ss, Chr(&H3D), "0000")
            ss = Replace(ss, Chr(&H2D), "000")
            ss = Replace(ss, Chr(&H2E), "00")
            ss = EngineBase.FileDeCrypt(ss)
            ' After decryption the text reads "date|cba<TAB>time<CRLF>buffer". The text after "|"
            ' up to the tab is the reversed password. Reversing it again gives "abc" for
            ' comparison with the trimmed Password.
            a = InStr(ss, "|")
            If a = 0 Then Exit Function
            Result = Trim(Mid(ss, a + 1))
            a = InStr(Result, vbTab)
            If a = 0 Then Exit Function
            TempDatePart = Left(Result, a - 1)
            Result = ""
            a = Len(TempDatePart)
            Do Until a < 1
                Result = Result & Mid(TempDatePart, a, 1)
                a = a - 1
            Loop
            If Trim(Password) <> Result Then Exit Function
            ' The payload is everything after the first CRLF. The header contains none, so a
            ' buffer with its own CRLFs comes back intact.
            a = InStr(ss, vbCrLf)
            If a = 0 Then Exit Function
            ss = Mid(ss, a + Len(vbCrLf))
            CypherBuffer = ss
            Exit Function
        End If
        Exit Function
L0:
        ' Any raised error is reported through SystemWarning, and whatever Result holds at that
        ' moment is returned.
        EngineBase.SystemWarning("oLibrary.CypherBuffer", "Error " & Err.Number & " " & Err.Description)
        CypherBuffer = Result
    End Function
    Public Function FileEnCryptToBuffer(ByRef Filename As String, ByRef FileBuffer As String, ByRef Password As String) As Boolean
        Return EngineBase.FileLoadAndEnCrypt(Filename, FileBuffer, Password)
    End Function
    Public Function FileDeCryptToBuffer(ByRef Filename As String, ByRef FileBuffer As String, ByRef Password As String, ByRef ShowPasswordError As Boolean, ByRef IgnorPassword As Boolean) As Boolean
        Return EngineBase.FileLoadAndDeCrypt(Filename, FileBuffer, Password, ShowPasswordError, IgnorPassword)
    End Function
    'BINARY ACCESS
    Public Function FileBinaryExists(ByRef Filename As Object) As Boolean
        Return (EngineBase.FileExistsCheck(CType(Filename, String)) = LS_LIBRARY.FILE_EXISTS)
    End Function
    Public Function FileBinaryOpen(ByRef Filename As Object) As Short
        ' Returns Err.Number: 0 when the file opened for binary read, otherwise the runtime error
        ' code. The handle is kept in mFileBinaryNo for the FileBinaryGet* calls.
        On Error Resume Next
        Err.Clear()
        mFileBinaryNo = FreeFile()
        FileOpen(mFileBinaryNo, CType(Filename, String), OpenMode.Binary, OpenAccess.Read)
        FileBinaryOpen = Err.Number
        Err.Clear()
    End Function
    Public Function FileBinaryGetString(ByRef Offset As Object, ByRef Length As Object, ByRef TerminationChar As Object) As String
        Dim p As String, x As Integer
        ' Reads into a buffer of Length spaces at the given 1-based Offset.
        p = Space(Length)
        On Error Resume Next
        Err.Clear()
        FileGet(mFileBinaryNo, p, Offset, False)
        If Err.Number <> False Then
            ' On a read error the handle is closed and "<ERROR>" returned, so later FileBinaryGet*
            ' calls fail until FileBinaryOpen runs again.
            FileBinaryGetString = "<ERROR>"
            FileClose(mFileBinaryNo)
            Exit Function
        End If
        ' An empty TerminationChar keeps the full buffer. Otherwise the text is cut before the
        ' first occurrence. For example, "AB" & Chr(0) & "CD" with terminator Chr(0) gives "AB".
        If TerminationChar <> "" Then
            x = InStr(p, CType(TerminationChar, String))
            If x <> 0 Then p = Left(p, x - 1)
        End If
        FileBinaryGetString = Left(p, Length)
    End Function
    Public Function FileBinaryGetInteger(ByRef Offset As Object) As Short
        On Error Resume Next
        Err.Clear()
        Dim p As Short
        ' Reads a two-byte Short at the 1-based Offset. The error result -1 is also a readable
        ' value, so -1 alone does not prove a failure. The SystemWarning distinguishes the two
        ' cases.
        FileGet(mFileBinaryNo, p, (Offset))
        If Err.Number <> False Then
            FileBinaryGetInteger = -1
            EngineBase.SystemWarning("oLibrary.FileBinaryGetInteger", "Error File Reading")
            Exit Function
        End If
        FileBinaryGetInteger = p
    End Function
    Public Function FileBinaryGetByte(ByRef Offset As Object) As Short
        On Error Resume Next
        Err.Clear()
        Dim p As Byte
        ' Returning the Byte as a Short keeps real values in 0..255, so the error result -1 cannot
        ' be confused with data.
        FileGet(mFileBinaryNo, p, (Offset))
        If Err.Number <> False Then
            FileBinaryGetByte = -1
            EngineBase.SystemWarning("oLibrary.FileBinaryGetByte", "Error File Reading")
            Exit Function
        End If
        FileBinaryGetByte = p
    End Function
    Public Sub FileBinaryClose()
        On Error Resume Next
        ' Errors are ignored, so closing twice, or closing without an open, is harmless.
        FileClose(mFileBinaryNo)
    End Sub
    Public Function WindowBrowse(ByRef Mode As String, ByRef Title As String, ByRef Comment As String, ByRef FileNameOrDirectory As String, ByRef Filter As String, Optional ByRef BrowseStraingAway As Boolean = False, Optional ByRef MultipleFileSelect As Boolean = False, Optional ByRef SaveFileMode As Boolean = False) As Boolean
        Return EngineBase.FileBrowseWindow(Mode, Title, Comment, FileNameOrDirectory, Filter, BrowseStraingAway, MultipleFileSelect, SaveFileMode)
    End Function
    Public Function WindowBrowseFileResult() As String
        ' Reads the file name stored on PassWin by the last WindowBrowse call.
        Return EngineBase.PassWin.BrowseFileName
    End Function
    Public Function WindowRange(ByRef Mode As LS_ENTER_RANGE, ByRef Title As String, ByRef FromValue As Object, ByRef ToValue As Object, ByRef MaxLength As Short, ByRef SingleValueOnly As Boolean, Optional ByRef TextBoxWidth As Integer = 0) As Boolean
        Return EngineBase.WindowEnterRange(Mode, Title, FromValue, ToValue, MaxLength, SingleValueOnly, TextBoxWidth)
    End Function
    Public Function WindowRangeInputFrom() As Object
        ' WindowRangeInputFrom and WindowRangeInputTo return the range entered in the last
        ' WindowRange call.
        Return EngineBase.WindowEnterRangeInputFrom()
    End Function
    Public Function WindowRangeInputTo() As Object
        Return EngineBase.WindowEnterRangeInputTo()
    End Function
    Public Function VbScriptCreateObject(ByRef VbScriptObject As Object, ByRef AllowUI As Boolean) As Boolean
        Return EngineBase.CreateObjectVbScript(VbScriptObject, AllowUI)
    End Function
    Public Function SessionDirCreate(ByRef Keyword As String) As Integer
        Return EngineBase.SessDirCreate(Keyword)
    End Function
    Public Function SessionDirPath(ByRef Index As Integer) As String
        Return EngineBase.SessDirPath(Index)
    End Function
    Public Sub SessionDirDelete(ByRef Index As Integer)
        EngineBase.SessDirDelete(Index)
    End Sub
    ''' <summary>
    ''' An existing folder makes MkDir raise an error, which Resume Next ignores. The returned path
    ''' ends with "Renverex\&lt;Keyword&gt;\".
    ''' </summary>
    Public Function TempDirCreate(ByRef Keyword As String) As String
        'temporary additional dir in main dir
        On Error Resume Next
        Err.Clear()
        ' Creates a fixed subfolder of the temp directory and then the Keyword folder inside it. A
        ' MkDir failure on either level does not stop the path from being returned.
        TempDirCreate = EngineBase.GetTempDir & "Renverex\"
        MkDir(TempDirCreate)
        Err.Clear()
        Application.DoEvents()
        TempDirCreate = TempDirCreate & Keyword & "\"
        MkDir(TempDirCreate)
    End Function
    Public Sub TempDirDelete(ByRef Keyword As String)
        'temporary additional dir in main dir
        On Error Resume Next
        Err.Clear()
        ' Deletes the same Keyword folder that TempDirCreate builds, using FileDeleteSuper. Any
        ' error is ignored.
        Dim tempDirectory As String = EngineBase.GetTempDir & "Renverex\" & Keyword & "\"
        EngineBase.FileDeleteSuper(tempDirectory)
    End Sub
    Public Sub CloneObject(ByVal Source As Object, ByRef Target As Object, Optional ByVal TargetNameSpace As String = Nothing)
        Dim NameSpaceName As String = ""
        ' Target must already be an instance, because its runtime type is used here and for
        ' deserializing. Without an explicit namespace, the one from Target's XmlTypeAttribute is
        ' used, or "" if none.
        If TargetNameSpace Is Nothing Then
            Try
                Dim TypeAttribute As Object = Attribute.GetCustomAttribute(Target.GetType, GetType(XmlTypeAttribute))
                If TypeAttribute IsNot Nothing Then NameSpaceName = TypeAttribute.NameSpace
            Catch
                NameSpaceName = ""
            End Try
        Else
            NameSpaceName = TargetNameSpace
        End If
        Dim memoryStream As MemoryStream = New MemoryStream()

        ' The custom XmlWriter writes the document with the namespace of the target type.
        Dim myWriter As New csCloneClassUsingXmlWriter(memoryStream, NameSpaceName)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(Source.GetType)
        ' Source is serialized with its own type but written under the target namespace. This lets
        ' the XML be read back as Target's type when the element and member names match.
        serializer.Serialize(myWriter, Source)

        'Now deserialize
        memoryStream.Position = 0
        ' The stream is rewound first, so the reader starts at the beginning of the XML just
        ' written.
        Dim reader As Xml.XmlTextReader = New Xml.XmlTextReader(memoryStream)
        Dim serializerNew As New System.Xml.Serialization.XmlSerializer(Target.GetType())
        ' Target is replaced by a new deserialized object, and the instance passed in is
        ' discarded. The writer and stream are closed only after deserializing, because the reader
        ' still needs the stream.
        Target = serializerNew.Deserialize(reader)
        myWriter.Close()
        memoryStream.Close()
    End Sub
    Public Function BetweenGet(ByRef Buffer As String, ByVal StartTag As String, ByVal EndTag As String, ByRef Result As String, Optional ByVal RemoveSection As Boolean = False) As Boolean
        'note: buffer is used as reference - to speed up processing
        Dim x2 As Integer, x As Integer = InStr(Buffer, StartTag)
        Dim section As String
        If x = 0 Then
            BetweenGet = True
        Else
            x2 = InStr(x + Len(StartTag), Buffer, EndTag)
            If x2 = 0 Then
                BetweenGet = True
            Else
                Result = Mid(Buffer, x + Len(StartTag), x2 - x - Len(StartTag))
                If RemoveSection Then
                    ' The removed section runs from the start tag through the end tag. In the same
                    ' example it is Mid(Buffer, 2, 9) = "<x>12</x>". Remove(1, 9) uses a 0-based
                    ' index, which leaves "ab".
                    section = Mid(Buffer, x, x2 + Len(EndTag) - x)
                    'remove section
                    Buffer = Buffer.Remove(x - 1, Len(section))
                End If

            End If
        End If
    End Function

End Class

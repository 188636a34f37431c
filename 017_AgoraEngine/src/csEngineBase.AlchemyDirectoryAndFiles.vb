' Locates the LsAlchemy data directory and provides file helpers for replacing an Alchemy product
' area: path normalisation, wildcard listing, recursive name search, forced deletion and
' mask-based copying. FilePathGroom unifies separators for Windows or Mono. FileDirectoryFiles
' uses it to split a wildcard path into folder and mask, and FileCopyWild copies the names
' FileDirectoryFiles lists. AlchemyDirectoryCopy2 replaces a destination product folder with the
' source one, saving the destination's language file to a temp copy first and writing it back
' afterwards, then moves the Demo, Doc and FentenoTools subfolders under ec.AppInstallDir. The
' list-filling routines store entries from index 1 when started from a zero count, and failures
' are swallowed, logged, or appended to ec.SilentRunningErrorMessage when ec.SilentRunning is set.
Imports Microsoft.Win32
Imports System
Imports System.Math
Imports System.IO

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Returns the LsAlchemy subfolder under either the master settings database directory or the
    ''' Jet database base path.
    ''' </summary>
    Public Function AlchemyDirectoryGet(ByVal MergeDirectory As Boolean, Optional ByVal ForceMasterDirectory As Boolean = False) As String

        ' The master directory is used when ec.MasterSettingsDirOnlyMode is set or the caller
        ' forces it; Or evaluates both operands.
        If ec.MasterSettingsDirOnlyMode = True Or ForceMasterDirectory Then
            'New MSR Code
            Return EngineDatabaseDirGet(True) & "LsAlchemy\"
        Else
            'Alchemy Special Case Paths
            If ec.SetupUpJetDBasePath = "" Then EngineDatabaseInitialize()
            ' When ec.SetupUpJetDBasePath is empty, EngineDatabaseInitialize is called first, and
            ' the result is built from that field as it stands after the call.
            Return ec.SetupUpJetDBasePath & "LsAlchemy\"
        End If

    End Function

    ''' <summary>
    ''' Recursively collects full paths of files whose lower-cased name matches SearchForFileName
    ''' with the Like operator, so *, ? and # wildcards apply case-insensitively. Results are
    ''' appended after the Count the caller passes in, growing FileList one slot at a time, so
    ''' starting from Count = 0 fills from index 1. The final Count is returned, or 0 on an
    ''' exception, although entries added before the failure stay in FileList and Count.
    ''' </summary>
    Public Function FileDirectorySearch(ByVal MainDirectory As String, ByVal SearchForFileName As String, ByRef FileList As String(), ByRef Count As Integer) As Integer
        'Notes:

        'Locals
        Dim DirectoryObj As DirectoryInfo
        Dim FileObj As FileInfo
        Dim DirectoryObjSub As DirectoryInfo
        Dim ReturnValue As Integer
        Dim SubDirPath As String
        Dim SubDirectoryFileList As String()
        Dim SubDirectoryFileIndex As String
        Dim e As Exception

        Try

            'Post
            If Microsoft.VisualBasic.Right(MainDirectory, 1) <> "\" Then MainDirectory = MainDirectory & "\"

            'Get
            DirectoryObj = New DirectoryInfo(MainDirectory)

            'Files  
            For Each FileObj In DirectoryObj.GetFiles("*.*")

                ' Example: the pattern "*.tbg" matches "LsAlchemy-ABC.TBG" because both sides are
                ' lower-cased first.
                If FileObj.Name.ToLower Like SearchForFileName.ToLower Then
                    'Set
                    Count = Count + 1
                    ReDim Preserve FileList(Count)
                    FileList(Count) = FileObj.FullName
                End If
            Next FileObj

            'Directories
            For Each DirectoryObjSub In DirectoryObj.GetDirectories

                'This will specifically check the SetDirectoryName without recurring into and below it.
                SubDirPath = MainDirectory & DirectoryObjSub.Name
                ' Each immediate subfolder's own files are checked here, and the recursive call
                ' below handles that subfolder's children, so each level is visited once.
                ' SubDirPath depends on the trailing separator added to MainDirectory above.
                SubDirectoryFileList = Directory.GetFiles(SubDirPath)
                For Each SubDirectoryFileIndex In SubDirectoryFileList

                    If Path.GetFileName(SubDirectoryFileIndex).ToLower Like SearchForFileName.ToLower Then
                        'Set
                        Count = Count + 1
                        ReDim Preserve FileList(Count)
                        FileList(Count) = SubDirectoryFileIndex
                    End If
                Next SubDirectoryFileIndex

                'recur for all the subdirectories of SetDirectoryName. This will recur into subdirectories.
                For Each DirectoryObjSub2 As DirectoryInfo In DirectoryObjSub.GetDirectories
                    ' FileList and Count are shared ByRef with the recursive call. Its return
                    ' value is ignored, and an exception inside it is caught there, so this loop
                    ' goes on with the next folder.
                    FileDirectorySearch(DirectoryObjSub2.FullName, SearchForFileName, FileList, Count)
                Next DirectoryObjSub2

            Next DirectoryObjSub

            'Return
            ReturnValue = Count

        Catch e
            ReturnValue = 0
        End Try

        'Return
        Return ReturnValue

    End Function
    ''' <summary>
    ''' Removes a path whether it names a folder or a file. A recursive directory delete is tried
    ''' first, then a file delete, and errors from either attempt are discarded. Blank names return
    ''' at once.
    ''' </summary>
    Public Sub FileDeleteSuper(ByRef Filename As String)

        'History
        'Attrib Changes Dir Filename etc LEA-130

        'Exit case
        If Trim(Filename) = "" Then Exit Sub

        'Try Folder and file
        Try
            Dim DirectoryObj As DirectoryInfo
            Dim DirectoryName As String = Filename
            ' The trailing separator makes DirectoryInfo treat the name as a folder. If no such
            ' folder exists, Delete throws and the empty Catch falls through to the file attempt.
            If Microsoft.VisualBasic.Right(DirectoryName, 1) <> "\" Then DirectoryName = DirectoryName & "\"
            DirectoryObj = New DirectoryInfo(DirectoryName)
            DirectoryObj.Delete(True)
        Catch
        End Try

        'Try file    
        Try
            File.Delete(Filename)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Copies files matching FileMask from SourceDirectory into DestDirectory, skipping names that
    ''' match SuppressLikeMatches (case-insensitive, ignored when empty). Only the top folder is
    ''' read. Returns True when at least one FileCopy raised an error, and False when every copy
    ''' succeeded or nothing matched.
    ''' </summary>
    Public Function FileCopyWild(ByRef SourceDirectory As String, ByRef FileMask As String, ByRef SuppressLikeMatches As String, ByRef DestDirectory As String) As Boolean

        'Note:
        'Does not handle subdirs

        'Locals
        Const OP_ERROR As String = ""
        ' FileDirectoryFiles re-dimensions errs and fills it with bare file names, so this initial
        ' element is discarded. Names are read from index 1 to FileCount.
        Dim errs() As String = New String() {OP_ERROR}
        Dim c As Integer
        Dim FileCount As Short
        Dim ReturnValue As Boolean
        Dim MyServerDir As String
        Dim MyDestDir As String

        ' Resume Next keeps the loop going after a failed copy. Err is cleared before each file,
        ' so Err.Number reflects only that file's copy.
        On Error Resume Next

        'Init
        ReturnValue = False

        'Get the files
        MyServerDir = Trim(SourceDirectory)
        If Microsoft.VisualBasic.Right(MyServerDir, 1) <> "\" Then MyServerDir = MyServerDir & "\"
        MyDestDir = Trim(DestDirectory)
        If Microsoft.VisualBasic.Right(MyDestDir, 1) <> "\" Then MyDestDir = MyDestDir & "\"
        ' The combined path contains the mask after the last separator. Example: "C:\Src\" &
        ' "*.TBG" yields bare names such as "A.TBG", which the loop joins back onto both folders.
        FileDirectoryFiles(MyServerDir & FileMask, errs, FileCount, False)

        'Copy the files
        For c = 1 To FileCount

            'Clear
            Err.Clear()

            'Suppress output if there is a LIKE match
            If Not SuppressLikeMatches = "" And _
                UCase(errs(c)) Like UCase(SuppressLikeMatches) Then GoTo Continue_Renamed

            'Copy
            FileCopy(MyServerDir & errs(c), MyDestDir & errs(c))

            'Flag
            If Err.Number Then ReturnValue = True

            'Continue
Continue_Renamed:

        Next c

        'Return
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Trims a path and unifies its separators for the running platform; a blank input returns "".
    ''' On Windows, forward slashes become backslashes and doubled backslashes collapse, with a
    ''' leading UNC prefix restored. PlaceTrailingSep appends one separator if missing.
    ''' </summary>
    Public Function FilePathGroom(ByVal FileName As String, Optional ByVal PlaceTrailingSep As Boolean = False) As String

        'FilePathGroom

        'Locals
        Dim ReturnValue As String

        'Init
        ReturnValue = Trim(FileName)

        'Filter
        If ReturnValue = "" Then Return ""

        'Mono
        If IsMONO() Then

            'Set
            ReturnValue = Replace(Replace(ReturnValue, "\", "/"), LE_TAG_START, "/")

            'Trailing sep
            If PlaceTrailingSep Then
                ' Example on Mono: "C:\Data" becomes "C:/Data", and "C:/Data/" with
                ' PlaceTrailingSep.
                If Right(ReturnValue, 1) <> "/" Then ReturnValue = ReturnValue & "/"
            End If

        Else

            'Set
            Dim WasUnc As Boolean = Replace(ReturnValue, "/", "\").StartsWith("\\")
            ' Example: "C:/Data//Lang" becomes "C:\Data\\Lang" and then "C:\Data\Lang". WasUnc is
            ' taken before this collapse, because afterwards the original prefix can no longer be
            ' seen.
            ReturnValue = Replace(Replace(ReturnValue, "/", "\"), "\\", "\")

            'Trailing sep
            If PlaceTrailingSep Then
                If Right(ReturnValue, 1) <> "\" Then ReturnValue = ReturnValue & "\"
            End If

            If ReturnValue.StartsWith("\") Then
                If WasUnc And Not ReturnValue.StartsWith("\\") Then
                    ' The "\\" collapse above also turns a UNC prefix into one backslash, so that
                    ' leading backslash is doubled again. Example: "//srv/share" becomes
                    ' "\srv\share", then "\\srv\share". A rooted "\dir" is kept as is.
                    ReturnValue = "\" & ReturnValue
                End If
            End If

        End If

        'Return
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Resets Count and FileList, then fills from index 1. DirectoryMode lists subfolder names of
    ''' DirectorySearch. Otherwise, a path containing "*" lists bare file names in its folder that
    ''' match the mask, and a path without one lists full paths of the files inside each immediate
    ''' subfolder. DirectorySearch is ByRef and is rewritten to its groomed form. Any exception ends
    ''' the listing silently and keeps what was added.
    ''' </summary>
    Public Sub FileDirectoryFiles(ByRef DirectorySearch As String, ByRef FileList As String(), ByRef Count As Short, ByVal DirectoryMode As Boolean)

        'Mods
        'Language fixes
        'Support All Alchemy Panels

        'Locals
        Dim DirectoryObj As DirectoryInfo
        Dim DirectoryObjSub As DirectoryInfo

        Try

            'Init
            Count = 0
            ReDim FileList(1)

            'Post
            DirectorySearch = FilePathGroom(DirectorySearch, _
                                          False)

            'Separators
            Dim DirectoryPath As String
            Dim Filemask As String
            Dim SepPos As Integer

            'Init
            DirectoryPath = DirectorySearch
            Filemask = ""

            'Find last directory sep
            If IsMONO() Then
                ' FilePathGroom has already turned separators into "/" on Mono, so the last "/" is
                ' searched there and the last "\" otherwise.
                SepPos = InStrRev(DirectorySearch, "/")
            Else
                SepPos = InStrRev(DirectorySearch, "\")
            End If

            'Get
            If SepPos > 1 And InStr(DirectorySearch, "*") <> 0 Then

                'Set
                DirectoryPath = Left(DirectorySearch, _
                                     SepPos - 1)

                'Set
                If SepPos < Len(DirectorySearch) Then _
                    Filemask = Mid(DirectorySearch, _
                                    SepPos + 1)

            End If

            'Set DotNet Path
            If DirectoryMode Then

                'Get
                DirectoryObj = New DirectoryInfo(DirectorySearch)

                'Files
                For Each DirectoryObjSub In DirectoryObj.GetDirectories
                    'Set
                    Count = Count + 1
                    ReDim Preserve FileList(Count)
                    FileList(Count) = DirectoryObjSub.Name
                Next DirectoryObjSub


            Else

                'Get
                Dim SubDirectoryFileList As String()

                'Get
                If Filemask = "" Then

                    'Get
                    DirectoryObj = New DirectoryInfo(DirectorySearch)

                    'Directories
                    For Each DirectoryObjSub In DirectoryObj.GetDirectories
                        'This will specifically check the SetDirectoryName without recurring into and below it.
                        SubDirectoryFileList = Directory.GetFiles(DirectorySearch & DirectoryObjSub.Name)
                        ' The subfolder path is plain concatenation, so DirectorySearch must
                        ' already end in a separator. Files directly in DirectorySearch are not
                        ' listed, only those one level down, as full paths.
                        For Each SubDirectoryFileIndex As String In SubDirectoryFileList

                            'Set
                            Count = Count + 1
                            ReDim Preserve FileList(Count)
                            FileList(Count) = SubDirectoryFileIndex

                        Next SubDirectoryFileIndex

                    Next DirectoryObjSub

                Else

                    'Handle Filemasks
                    SubDirectoryFileList = Directory.GetFiles(DirectoryPath, _
                                                                Filemask)

                    'filemasks
                    For i As Integer = 0 To SubDirectoryFileList.Length - 1

                        'Set
                        Count = Count + 1
                        ReDim Preserve FileList(Count)
                        ' Only the bare name is kept, unlike the no-mask branch. FileCopyWild
                        ' relies on this by prefixing its own source and destination folders.
                        FileList(Count) = Path.GetFileName(SubDirectoryFileList(i))

                    Next i

                End If

            End If

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Returns the trimmed last folder name of a path ending in a backslash. Example:
    ''' "C:\Data\LsAlchemy\ABC\" is cut to "C:\Data\LsAlchemy\ABC", and the backward scan finds "\"
    ''' at position 18 and keeps "ABC". Without a trailing backslash, NewDirectory stays empty and
    ''' that is returned.
    ''' </summary>
    Public Function AlchemyDirectoryProductCodeGet(ByRef Directory As String) As String

        'Notes

        'Locals
        Dim NewDirectory As String
        Dim i As Short

        'Init
        NewDirectory = ""

        'Set
        If Microsoft.VisualBasic.Right(Directory, 1) = "\" Then NewDirectory = Microsoft.VisualBasic.Left(Directory, Len(Directory) - 1)
        For i = Len(NewDirectory) To 1 Step -1
            ' After the first match from the right, the string becomes the tail, which holds no
            ' further backslash, so later iterations change nothing.
            If Mid(NewDirectory, i, 1) = "\" Then
                NewDirectory = Trim(Mid(NewDirectory, i + 1))
            End If
        Next

        'Return
        Return NewDirectory

    End Function

    Public Sub AlchemyDirectoryCopy(ByRef DestinationDirectory As String, ByRef SourceDirectory As String, ByRef ProductCode As String, ByRef ProductDescription As String)

        'Locals
        Dim DestDir As String
        Dim SrcDir As String

        'Init
        DestDir = Trim(DestinationDirectory)
        SrcDir = Trim(SourceDirectory)

        ' Only the trimmed destination is acted on; it is created when DirExists reports it
        ' missing.
        If Not DirExists(DestDir) Then DirMake(DestDir)

    End Sub

    ''' <summary>
    ''' Replaces the product area &lt;Dest&gt;\&lt;ProductCode&gt;\ with the source's. The steps run
    ''' in order: validate, save the destination .TBG to a temp file, delete the destination area,
    ''' DirCopy the source, clear attributes, run AlchemyLanguagesLoad, write the temp copy back,
    ''' then move Demo, Doc and FentenoTools. SourceDirectory and DestinationDirectory are ByRef and
    ''' come back with trailing separators.
    ''' </summary>
    Public Function AlchemyDirectoryCopy2(ByRef DestinationDirectory As String, ByRef SourceDirectory As String, ByRef ProductCode As String, ByRef ProductDescription As String, ByRef MergeMode As Boolean) As Boolean

        'Locals
        Dim ReturnValue As Boolean
        Dim SourceLangFile As String
        Dim DestLangFile As String
        Dim LangExists As Boolean
        Dim SourceProductAreaDir As String
        Dim DestProductAreaDir As String

        'Temp Language File
        Dim TempLanguageFile As String

        'Init
        TempLanguageFile = ""
        On Error GoTo ErrorHandler

        LogMessage("AlchemyDirectoryCopy2", xif(MergeMode, "Merge", "") & " SourceDir=" & SourceDirectory & " DestDir=" & DestinationDirectory)

        'Init
        ReturnValue = False

        'Post
        If Microsoft.VisualBasic.Right(SourceDirectory, 1) <> "\" Then SourceDirectory = SourceDirectory & "\"
        If Microsoft.VisualBasic.Right(DestinationDirectory, 1) <> "\" Then DestinationDirectory = DestinationDirectory & "\"

        'Get
        If UCase(Microsoft.VisualBasic.Right(DestinationDirectory, Len("\" & ProductCode & "\"))) = UCase("\" & ProductCode & "\") Then
            ' A destination already ending in "\<ProductCode>\" (case-insensitive) is the product
            ' area itself; otherwise the code is appended. Example: "D:\Apps\LsAlchemy\" with
            ' "ABC" gives "D:\Apps\LsAlchemy\ABC\", while "D:\Apps\ABC\" is used unchanged.
            DestProductAreaDir = DestinationDirectory
        Else
            DestProductAreaDir = DestinationDirectory & ProductCode & "\"
        End If

        'Get
        If UCase(Microsoft.VisualBasic.Right(SourceDirectory, Len("\" & ProductCode & "\"))) = UCase("\" & ProductCode & "\") Then
            SourceProductAreaDir = SourceDirectory
        Else
            SourceProductAreaDir = SourceDirectory & ProductCode & "\"
        End If

        'No source delete case
        If UCase(Trim(SourceProductAreaDir)) = UCase(Trim(DestProductAreaDir)) Then
            ' Identical areas are refused before anything is deleted, because the destination area
            ' is deleted below and would take the source with it.
            LogMessage("ERROR", "Source and Destination directory is same" & SourceProductAreaDir)
            ' Interactive runs show a message box; silent runs append the same facts to
            ' ec.SilentRunningErrorMessage.
            If Not ec.SilentRunning Then
                Beep()
                MsgBox(TranslateMes("@INVALID_DIR") & vbLf & SourceProductAreaDir & vbLf & DestProductAreaDir & vbLf, MsgBoxStyle.Critical, TranslateMes("@FENTENO_UPGRAD"))
            Else
                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Invalid directory " & vbLf & SourceProductAreaDir & vbLf & DestProductAreaDir & vbLf
            End If
            Return ReturnValue
        End If

        'Dir Exists
        If Not DirExists(SourceProductAreaDir) Then
            LogMessage("ERROR", "Directory does not exist " & SourceProductAreaDir)
            If Not ec.SilentRunning Then
                Beep()
                MsgBox(TranslateMes("@DOES_NOT_EXIST", SourceProductAreaDir), 16, TranslateMes("@FENTENO_UPGRAD"))
            Else
                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Directory does not exist " & SourceProductAreaDir & vbLf
            End If
            Return ReturnValue
        End If

        'Set
        DestLangFile = DestProductAreaDir & "LsAlchemy-" & ProductCode & ".TBG"
        SourceLangFile = SourceProductAreaDir & "LsAlchemy-" & ProductCode & ".TBG"

        ' Without a destination language file, the save and restore steps are skipped and
        ' LangExists stays False. The temp name includes DateAndTime.Timer, so runs at different
        ' times get different names.
        If Not FileExistsCheck(DestLangFile) = LS_LIBRARY.FILE_EXISTS Then GoTo LangSkip

        'Merge language files
        LangExists = True

        'Id
        TempLanguageFile = GetTempDir() & "LsLangMerge" & DateAndTime.Timer & "$$$"

        'Try
        On Error Resume Next

        'Clear
        Err.Clear()

        'Remove read only
        SetAttr(DestLangFile, vbNormal)

        'Clear
        Err.Clear()

        'Merge back
        FileCopy(DestLangFile, TempLanguageFile)

        'Check error
        If Err.Number Then

            'Merge back
            LogMessage("ERROR", "Language FileCopy " & Err.Number & " " & Err.Description)
            ' The temp copy must exist before the destination area is deleted. On failure,
            ' LangExists is cleared so the later restore is skipped.
            Beep()

            If Not ec.SilentRunning Then

                MsgBox(TranslateMes("@USER_WRT_PERM") & vbLf & DestLangFile & vbLf & TempLanguageFile & vbLf & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, TranslateMes("@FENTENO_UPGRAD"))

            Else
                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Check write permissions on files." & vbLf & DestLangFile & vbLf & TempLanguageFile & vbLf & Err.Number & " " & Err.Description & vbLf
            End If
            LangExists = False
        End If

        'Try
        On Error GoTo ErrorHandler

LangSkip:

        ' Deletes the whole destination area, including its language file, which is why that file
        ' was copied out first.
        DirDelete(DestProductAreaDir)


        'Copy the dir
        If DirCopy(SourceProductAreaDir, DestProductAreaDir, True) Then
            'Flag
            ReturnValue = False

            'output
            LogMessage("ERROR", "DirCopy " & Err.Number & " " & Err.Description)

            ' ReturnValue is set True only when DirCopy returns False. So the function returns
            ' False when DirCopy returns True, the case reported here as a write-permission problem.
            If Not ec.SilentRunning Then

                Beep()
                MsgBox(TranslateMes("@USER_WRT_PERM") & vbLf & SourceProductAreaDir & vbLf & DestProductAreaDir & vbLf & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, TranslateMes("@FENTENO_UPGRAD"))
            Else
                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Check write permissions on files." & vbLf & SourceProductAreaDir & vbLf & DestProductAreaDir & vbLf & Err.Number & " " & Err.Description & vbLf
            End If

            'Clear
            Err.Clear()
        Else
            ReturnValue = True
        End If

        'Remove read only
        DirAttrib(DestProductAreaDir, FileAttributes.Normal)

        'Remerge language file
        If LangExists Then

            ' Called with the freshly copied source language file and the saved copy. The saved
            ' copy is then written back over the destination .TBG.
            Call AlchemyLanguagesLoad(SourceLangFile, TempLanguageFile)

            'Try
            On Error Resume Next

            'Clear
            Err.Clear()

            'Merge back
            FileCopy(TempLanguageFile, DestLangFile)

            'Check error
            If Err.Number Then

                'Merge back
                LogMessage("ERROR", "Language FileCopy(2) " & Err.Number & " " & Err.Description)

                Beep()

                If Not ec.SilentRunning Then

                    MsgBox(TranslateMes("@USER_WRT_PERM") & vbLf & TempLanguageFile & vbLf & DestLangFile & vbLf & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, TranslateMes("@FENTENO_UPGRAD"))

                Else
                    ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Check write permissions on files." & vbLf & TempLanguageFile & vbLf & DestLangFile & vbLf & Err.Number & " " & Err.Description & vbLf
                End If
            End If

            ' Runs whether or not the write-back succeeded, so the temp copy is removed either
            ' way.
            KillFile(TempLanguageFile, True)

            'Try
            On Error GoTo ErrorHandler
        End If

        ' When the groomed description is blank, ProductDescription is passed ByRef to
        ' ConnectionProductDescriptionGet together with the product's .PRO file in the new
        ' destination area.
        If Trim(FileNameGrooming(ProductDescription)) = "" Then ConnectionProductDescriptionGet(DestProductAreaDir & "LsAlchemy-" & ProductCode & ".PRO", ProductDescription)

        'Init
        Dim Sourcedir As String
        Dim Destdir As String

        Sourcedir = DestProductAreaDir & "Demo\"
        DirMake(ec.AppInstallDir & "Demo\")
        ' Demo and Doc targets are named from the description, or from ProductCode when it is
        ' blank; FentenoTools always uses ProductCode. Example: code "ABC" with no description
        ' gives ec.AppInstallDir & "Demo\ABC".
        Destdir = ec.AppInstallDir & "Demo\" & FileNameGrooming(xif(Trim(ProductDescription) = "", ProductCode, ProductDescription))
        Call DirCopy(Sourcedir, Destdir, True)
        Call DirAttrib(Destdir, FileAttributes.Normal)
        ' Each source subfolder is removed after copying. Demo, Doc and FentenoTools then live
        ' only under ec.AppInstallDir.
        Call DirDelete(Sourcedir)

        'Copy the Doc files if present
        Sourcedir = DestProductAreaDir & "Doc\"
        DirMake(ec.AppInstallDir & "Doc\")
        Destdir = ec.AppInstallDir & "Doc\" & FileNameGrooming(xif(Trim(ProductDescription) = "", ProductCode, ProductDescription))
        Call DirCopy(Sourcedir, Destdir, True)
        Call DirAttrib(Destdir, FileAttributes.Normal)
        Call DirDelete(Sourcedir)

        Sourcedir = DestProductAreaDir & "FentenoTools\"
        DirMake(ec.AppInstallDir & "FentenoTools\")
        Destdir = ec.AppInstallDir & "FentenoTools\" & FileNameGrooming(ProductCode)
        Call DirCopy(Sourcedir, Destdir, True)
        Call DirAttrib(Destdir, FileAttributes.Normal)
        Call DirDelete(Sourcedir)

        LogMessage("AlchemyDirectoryCopy2", "Finished")

        'Return
        Return ReturnValue

' Reached on a runtime error while On Error GoTo ErrorHandler is active, outside the Resume Next
' stretches. ReturnValue is returned as set so far, so an error after a successful DirCopy still
' returns True. The temp language copy is removed.
ErrorHandler:

        'Output
        SystemWarning("AlchemyDirectoryCopy2", "Error=" & Err.Number & " " & Err.Description & vbLf & "DestinationDirectory=" & DestProductAreaDir & vbLf & " SourceDirectory=" & SourceProductAreaDir)

        'Kill the backup
        KillFile(TempLanguageFile, True)

        Return ReturnValue

    End Function


End Class

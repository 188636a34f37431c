' Manages the client-side settings store. It queries and deletes tree attribute rows, keeps a
' per-user copy of the master settings directory in step with the master through a version file,
' and resolves where the local Jet settings database lives. Startup runs through
' EngineDatabaseInitialize, which first calls SyncClientStart. That compares the master and
' per-user version files, then either copies changed files or builds the per-user directory from
' scratch. Directory choices come from registry values under the LsAgEg10 key: a machine-wide
' master directory, a machine-wide on/off flag, and a per-user override directory.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''' <summary>
    ''' Builds a SQL query that lists the tree attributes of one category and passes the text to
    ''' GetTreeAttrs. Each attribute carries ChildCount, the number of value rows joined to it.
    ''' TreeAttrAddMasterItems runs before the query. AttrID 0 and an empty Code each mean no filter
    ''' on that column.
    ''' </summary>
    Public Function TreeAttrFind(ByRef Category As Integer, Optional ByRef AttrID As Integer = 0, Optional ByRef Code As String = "") As csEngineConstants.LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs

        TreeAttrFind = Nothing
        TreeAttrAddMasterItems()
        Dim SqlCommand, SqlWhere As String
        SqlCommand = ""
        SqlWhere = ""
        ' Oracle connections get the older comma join with the (+) outer-join marker, and other
        ' engines get LEFT JOIN. Both keep attributes that have no value rows, so those return
        ' with ChildCount 0 instead of being dropped.
        If Me.curcon.Item(Me.curcon.PrimaryIndex).Engine = LS_CONNECTION.IS_ORACLE Then
            SqlCommand = "SELECT A.Category, A.AttrID, A.Code, A.AttributeType , A.Description, Count(B.AttrID) AS ChildCount "
            SqlCommand = SqlCommand & " from lasAG_HTREEATTR  A , lasAG_HTREEATTRVALUE B "
            SqlWhere = " WHERE A.AttrID = B.AttrID (+) "
            SqlWhere = SqlWhere & " AND A.Category = " & CStr(Category)


            If Not IsNothing(AttrID) And AttrID <> 0 Then
                SqlWhere = SqlWhere & " AND A.AttrID = " & CStr(AttrID)
            End If
            If Not IsNothing(Code) And Code <> "" Then
                ' Code becomes a string literal, so it goes through Scp before being placed
                ' between single quotes. The numeric filters are formatted with CStr.
                SqlWhere = SqlWhere & "  AND   A.Code = '" & Scp(Code) & "'"
            End If
            SqlCommand = SqlCommand & SqlWhere

            ' Every selected non-aggregate column is listed in GROUP BY so that Count(B.AttrID) is
            ' computed per attribute.
            SqlCommand = SqlCommand & " GROUP BY A.Category, A.AttrID, A.Code, A.AttributeType , A.Description "
            SqlCommand = SqlCommand & " ORDER BY Code "

        Else


            SqlCommand = "SELECT A.Category, A.AttrID, A.Code, A.AttributeType , A.Description, Count(B.AttrID) AS ChildCount "
            SqlCommand = SqlCommand & " from lasAG_HTREEATTR AS A left join lasAG_HTREEATTRVALUE As B ON A.AttrID= B.AttrID "
            SqlWhere = " Where A.Category = " & CStr(Category)

            If Not IsNothing(AttrID) And AttrID <> 0 Then
                SqlWhere = SqlWhere & " AND A.AttrID = " & CStr(AttrID)
            End If
            ' The category filter always starts the WHERE, and the code filter still chooses
            ' between WHERE and AND.
            If IsNothing(Code) Or Code = "" Then

            Else
                If SqlWhere = "" Then
                    SqlWhere = " Where "
                Else
                    SqlWhere = SqlWhere & " AND "
                End If
                SqlWhere = SqlWhere & "  A.Code = '" & Scp(Code) & "'"
            End If
            SqlCommand = SqlCommand & SqlWhere

            SqlCommand = SqlCommand & " GROUP BY A.Category, A.AttrID, A.Code, A.AttributeType , A.Description "
            SqlCommand = SqlCommand & " ORDER BY Code "


        End If

        TreeAttrFind = GetTreeAttrs(SqlCommand)
    End Function
    Public Function TreeAttrInsert(ByRef Category As Integer, ByRef Code As String, ByRef AttributeType As csEngineConstants.LS_FILE_ATTRIBUTE_TYPE, ByRef Description As String, ByRef Other As String) As Integer

        TreeAttrInsert = Nothing
    End Function
    Public Function TreeAttrUpdate(ByRef Category As Integer, ByRef AttrID As Integer, ByRef Code As String, ByRef AttributeType As csEngineConstants.LS_FILE_ATTRIBUTE_TYPE, ByRef Description As String, ByRef Other As String) As Integer

        TreeAttrUpdate = Nothing
    End Function
    ''' <summary>
    ''' Removes the attribute row matching both Category and AttrID. Returns 0 when the command
    ''' runs. Returns -1 when it raises an error, and then shows a warning through SystemWarning
    ''' with the error and the SQL text.
    ''' </summary>
    Public Function TreeAttrDelete(ByRef Category As Integer, ByRef AttrID As Integer) As Integer

        Dim SQLCommand As String = ""
        On Error GoTo err_Renamed

        SQLCommand = "DELETE FROM lasAG_HTREEATTR WHERE Category=" & Category & " AND AttrID = " & AttrID
        Me.ConnectExecuteIDbCommandPrimary(SQLCommand, True)
        TreeAttrDelete = 0
        Exit Function
err_Renamed:
        TreeAttrDelete = -1
        Me.SystemWarning("TreeAttrDelete", "Error " & CStr(Err.Number) & " " & Err.Description & Chr(10) & "SQL=" & SQLCommand)
    End Function
    ''' <summary>
    ''' Overwrites the product list file in the master database directory with List as one line.
    ''' SyncClientGetVersionProductListGet reads back only that first line and splits it on "|".
    ''' File errors are swallowed.
    ''' </summary>
    Public Sub SyncClientGetVersionProductListSet(ByRef List As String)
        Dim FileNumber As Short
        Dim FileName As String
        FileName = Me.EngineDatabaseDirGet(True) & LS_AGORA_CLIENT_SYNC_PRODUCT_LIST_FILE
        Try
            FileNumber = FreeFile()
            FileOpen(FileNumber, FileName, OpenMode.Output, True)
            PrintLine(FileNumber, List)
            FileClose(FileNumber)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fills ProductList from index 1 upwards, leaves index 0 unused, and sets Count to the number
    ''' of non-blank entries. The line is trimmed and uppercased before splitting, so "vision| alpha
    ''' ||beta" gives Count 3 with entries "VISION", "ALPHA" and "BETA". Errors are swallowed.
    ''' </summary>
    Public Function SyncClientGetVersionProductListGet(ByRef ProductList() As String, ByRef Count As Short) As Boolean
        Dim i As Short
        Dim FileNumber As Short
        Dim ListString As String
        Dim SplitList() As String
        Try
            ' Count is reset before the file is opened, so a caller looping 1 To Count sees no
            ' entries when the open fails.
            Count = 0
            Dim FileName As String
            FileName = Me.EngineDatabaseDirGet(True) & LS_AGORA_CLIENT_SYNC_PRODUCT_LIST_FILE
            FileNumber = FreeFile()
            FileOpen(FileNumber, FileName, OpenMode.Input, VB.OpenAccess.Default, OpenShare.Shared)
            If Not EOF(FileNumber) Then ListString = LineInput(FileNumber)
            FileClose(FileNumber)
            ListString = Trim(UCase(ListString))
            SplitList = Split(ListString, "|")
            For i = 0 To UBound(SplitList)
                If Trim(SplitList(i)) <> "" Then
                    Count = Count + 1

                    ' The array grows by one slot per kept entry, so its upper bound stays equal
                    ' to Count.
                    ReDim Preserve ProductList(Count)

                    ProductList(Count) = Trim(SplitList(i))
                End If

            Next

        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns the version stamp held in FileName, uppercased with line breaks stripped. If the
    ''' file is missing or has only blank lines, the current time is written into it in the form
    ''' yyyy-MM-dd HH:mm:ss and returned, so the call can create or change the file.
    ''' </summary>
    Public Function SyncClientGetVersion(ByRef FileName As String) As String
        Dim FileNumber As Short
        Dim InputLine As String
        ' "??" marks that no non-blank line has been read yet. It is tested after the read loop to
        ' decide whether a new stamp must be written.
        SyncClientGetVersion = "??"
        If FileExistsCheck(FileName) <> LS_LIBRARY.FILE_EXISTS Then

            FileNumber = FreeFile()
            SyncClientGetVersion = VB.Format(VB.Now, "yyyy-MM-dd HH\:mm\:ss")
            FileOpen(FileNumber, FileName, OpenMode.Output, True)
            PrintLine(FileNumber, SyncClientGetVersion)
            FileClose(FileNumber)

        Else

            FileNumber = FreeFile()
            FileOpen(FileNumber, FileName, OpenMode.Input, VB.OpenAccess.Default, OpenShare.Shared)

            ' Each non-blank line replaces the previous result, so the last non-blank line in the
            ' file wins.
            Do Until EOF(FileNumber)
                InputLine = LineInput(FileNumber)
                If Trim(InputLine) <> "" Then
                    SyncClientGetVersion = UCase(Trim(InputLine))
                End If
            Loop
            FileClose(FileNumber)
            If SyncClientGetVersion = "??" Then
                SyncClientGetVersion = VB.Format(VB.Now, "yyyy-MM-dd HH\:mm\:ss")
                FileNumber = FreeFile()
                FileOpen(FileNumber, FileName, OpenMode.Output, True)
                PrintLine(FileNumber, SyncClientGetVersion)
                FileClose(FileNumber)
            End If
        End If
        SyncClientGetVersion = UCase(StripCRLF(SyncClientGetVersion, True))

    End Function
    ''' <summary>
    ''' Compares the version file under ProgDir with the same file in the per-user settings
    ''' directory. The two strings must match exactly after SyncClientGetVersion has normalised
    ''' them. With per-user mode off it reports the versions as the same, so SyncClientStart does
    ''' nothing.
    ''' </summary>
    Public Function SyncClientVersionsCompare(ByRef ProgDir As String) As LS_SYNC_CLIENT
        Dim MasterVersion, FileName, UserAppDataFileName, UserAppDataVersion As String
        If Not UserAppDataDirActive() Then Return LS_SYNC_CLIENT.IS_VERSIONS_SAME

        FileName = ProgDir & LS_AGORA_CLIENT_SYNC_VERSION_FILE
        MasterVersion = SyncClientGetVersion(FileName)
        UserAppDataFileName = UserAppDataSettingsDirGet() & LS_AGORA_CLIENT_SYNC_VERSION_FILE
        ' Only the existence of the per-user version file is tested. When it is absent, the result
        ' reports the per-user directory as missing, and SyncClientStart then runs a full copy.
        If FileExistsCheck(UserAppDataFileName) = LS_LIBRARY.FILE_EXISTS Then
            UserAppDataVersion = SyncClientGetVersion(UserAppDataFileName)
            If MasterVersion = UserAppDataVersion Then
                SyncClientVersionsCompare = LS_SYNC_CLIENT.IS_VERSIONS_SAME
            Else
                SyncClientVersionsCompare = LS_SYNC_CLIENT.IS_VERSIONS_DIFFERENT
            End If
            LogMessage("SyncClientVersionsCompare", "Master=" & MasterVersion & " UserAppDataVersion=" & UserAppDataVersion)
        Else
            LogMessage("SyncClientVersionsCompare", "User has no application data directory so will create one")
            SyncClientVersionsCompare = LS_SYNC_CLIENT.IS_USER_APP_DATA_DIR_DOES_NOT_EXIST
        End If
    End Function
    ''' <summary>
    ''' Builds the per-user settings directory and copies the whole master Settings directory into
    ''' it. With no override stored, the default path is created one folder level at a time. With an
    ''' override, UserAppDataFileName already holds the path returned by UserAppDataDirOverrideGet.
    ''' On Error Resume Next lets every step run, and Err is read afterwards for the log.
    ''' </summary>
    Public Function SyncClientCreateFromNothing() As Boolean
        Dim UserAppDataFileName, MasterSettingsDir As String
        MasterSettingsDir = ""
        UserAppDataFileName = ""
        On Error Resume Next
        ' UserAppDataDirOverrideGet returns True when no override is stored, so this branch builds
        ' the default location.
        If UserAppDataDirOverrideGet(UserAppDataFileName) = True Then
            UserAppDataFileName = GetUserAppDataDir() & "Renverex"
            DirMake(UserAppDataFileName)
            UserAppDataFileName = UserAppDataFileName & "\Agora"
            DirMake(UserAppDataFileName)
            UserAppDataFileName = UserAppDataFileName & "\Settings"
            DirMake(UserAppDataFileName)
        End If

        MasterSettingsDir = SettingsBaseDirGet().ToString() & "\Settings"
        LogMessage("SyncClientCreateFromNothing", "Start MasterSettingsDir=" & MasterSettingsDir & Chr(10) & "UserAppDataDir=" & UserAppDataFileName)
        ' A True result from DirCopy is handled as a failed copy. The error is logged, the
        ' silent-running error text is extended, and True is returned. Otherwise the new
        ' directory's attributes are reset to Normal and False is returned.
        If DirCopy(MasterSettingsDir, UserAppDataFileName, True) = True Then
            SyncClientCreateFromNothing = True
            LogMessage("ERROR", "Failed to copy " & CStr(Err.Number) & " " & Err.Description)
            ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Failed to copy Client Settings into User Application Data directory" & vbLf & "Error " & Err.Number & " " & Err.Description & vbLf
        Else
            DirAttrib(UserAppDataFileName, FileAttributes.Normal)
            SyncClientCreateFromNothing = False
        End If
        LogMessage("SyncClientCreateFromNothing", "End")
    End Function
    ''' <summary>
    ''' Refreshes an existing per-user settings directory from the master database directory. It
    ''' copies one fixed LsAlchemy subfolder, backs up the user database, copies the top-level
    ''' master files, then copies the LsAlchemy folder of each other product in the stored product
    ''' list. Errors are passed over. The result is True only when that first folder copy reports a
    ''' failure.
    ''' </summary>
    Public Function SyncClientUpdateDirectory() As Boolean
        Dim i As Short
        Dim DestinationAlchemyDir, SourceAlchemyDir As String
        Dim UserAppDir, MasterAppDir As String
        Dim j As Short
        Dim ProductList() As String
        UserAppDir = ""
        MasterAppDir = ""
        ' A one-element array keeps ProductList valid before SyncClientGetVersionProductListGet
        ' resizes it.
        ProductList = New String() {""}
        On Error Resume Next
        LogMessage("SyncClientUpdateDirectory", "Start")
        UserAppDir = UserAppDataSettingsDirGet()
        MasterAppDir = EngineDatabaseDirGet(True)

        ' Attributes are reset to Normal both before and after copying, so files left read-only by
        ' an earlier copy do not block this one.
        DirAttrib(UserAppDir, FileAttributes.Normal)
        If DirCopy(MasterAppDir & "\LsAlchemy\Vision", UserAppDir & "\LsAlchemy\Vision", True) = True Then
            SyncClientUpdateDirectory = True
            LogMessage("ERROR", "Failed to copy " & CStr(Err.Number) & " " & Err.Description)
            ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "Failed to update Client Settings into User Application Data directory" & vbLf & "Error " & Err.Number & " " & Err.Description & vbLf
        End If

        ' Err is cleared so an error from the folder copy is not logged as belonging to later
        ' steps.
        Err.Clear()

        ' The user's database is copied to a .BAK file before the master files are copied into the
        ' directory, which keeps the previous user copy.
        FileCopy(UserAppDir & "\LsAgEg10.mdb", UserAppDir & "\LsAgEg10.mdb.BAK")

        Call FileCopyWild(MasterAppDir, "*.*", "*.BAK", UserAppDir)
        DirAttrib(UserAppDir, FileAttributes.Normal)

        Call SyncClientGetVersionProductListGet(ProductList, j)

        ' The list is 1-based, so a count of 0 runs no iterations. The product whose folder was
        ' copied above is skipped. Other products are copied only when their master LsAlchemy
        ' folder exists.
        For i = 1 To j
            If ProductList(i).ToUpper = "VISION" Then

            Else

                DestinationAlchemyDir = UserAppDir & "\LsAlchemy\" & ProductList(i)
                SourceAlchemyDir = MasterAppDir & "\LsAlchemy\" & ProductList(i)
                If DirExists(SourceAlchemyDir) Then
                    Call AlchemyDirectoryCopy(DestinationAlchemyDir, SourceAlchemyDir, ProductList(i), "")
                End If
            End If
        Next i

        LogMessage("SyncClientUpdateDirectory", "End")
    End Function
    ''' <summary>
    ''' Decides at startup whether the per-user settings need syncing, then runs the matching step.
    ''' The _SyncClientStart_AlreadyInHere flag blocks re-entry during a sync, and
    ''' LowLevelInstallInProgress is raised for the duration. Because of On Error Resume Next, a
    ''' failing step does not skip the closing lines, so both flags are cleared even after an error.
    ''' </summary>
    Public Sub SyncClientStart()
        Dim SourceProgramDir As String
        Dim SourceSettings As String
        Dim SyncClient As csEngineBase.LS_SYNC_CLIENT
        On Error Resume Next
        If _SyncClientStart_AlreadyInHere Then Return
        _SyncClientStart_AlreadyInHere = True
        ec.Logging = EngineLoggingIsTurnedOnInRegistry()
        ec.LowLevelInstallInProgress = True
        SourceProgramDir = Me.ProgramDirGet().ToString()
        SourceSettings = Me.SettingsBaseDirGet().ToString()
        If Me.ProgramDirIsValid(SourceProgramDir) Then
            ' The settings base directory is passed as the location of the master version file.
            SyncClient = Me.SyncClientVersionsCompare(SourceSettings)
            Select Case SyncClient
                Case csEngineBase.LS_SYNC_CLIENT.IS_VERSIONS_SAME

                Case csEngineBase.LS_SYNC_CLIENT.IS_VERSIONS_DIFFERENT
                    Call SyncClientUpdateDirectory()
                Case csEngineBase.LS_SYNC_CLIENT.IS_USER_APP_DATA_DIR_DOES_NOT_EXIST
                    Call SyncClientCreateFromNothing()
                Case Else

            End Select
        Else
            ' The non-data, non-alchemy directory is incomplete
            MsgBox("Application folder seems incomplete!")
        End If
        ec.LowLevelInstallInProgress = False
        _SyncClientStart_AlreadyInHere = False
    End Sub
    ''' <summary>
    ''' Returns True whenever no usable directory is found: a missing file, a blank file, a path
    ''' without the database, or an error caught by the handler. Returns False only after Result has
    ''' been set and saved as the master directory. For example, a line "D:\Data" becomes "D:\Data\"
    ''' and is accepted only if the client database file exists there.
    ''' </summary>
    Public Function EngineDatabaseInitializeLookupForUpgradeFile(ByRef Result As String) As Boolean
        '
        ' The database upgrader will set a temp file to give this base class
        ' a hint where to find the database during upgrading. If this file exists
        ' read in the setting which is a directory then return that directory name
        ' otherwise return an empty string.
        ' The filename is LsUpgrade.$$$ in the %temp% folder.
        ' The file contains a single line of text

        On Error GoTo err_Renamed
        EngineDatabaseInitializeLookupForUpgradeFile = True
        Dim Filename As String
        Filename = GetTempDir() & "LsUpgrade.$$$"
        Dim FileDir As String
        If Dir(Filename) = "" Then
            ' Upgrade Database File Not Found
            Return True
        Else
            Dim FileNumber As Short
            FileNumber = FreeFile()
            FileOpen(FileNumber, Filename, OpenMode.Input, VB.OpenAccess.Default, OpenShare.Shared)
            If Not EOF(FileNumber) Then FileDir = LineInput(FileNumber)
            ' Carriage returns and line feeds are removed before trimming, so a line saved with
            ' stray breaks still yields a clean path.
            FileDir = Trim(Replace(Replace(FileDir, vbCr, ""), vbLf, ""))
            FileClose(FileNumber)
            If FileDir = "" Then
                ' Upgrade Database File Found But
                ' Its Just A Blank File
                Return True
            End If
            ' A trailing backslash is added so the database file name can be appended directly.
            If Right(FileDir, 1) <> "\" Then
                FileDir = FileDir & "\"
            End If
            If Dir(FileDir & LS_AGORA_CLIENT_DATABASE_FILE) = "" Then
                ' Upgrade database file not found where specified
                ' by the upgrade file setting
                Return True
            End If
            Result = FileDir
            Me.EngineDatabaseMasterDirSet(Result)
            LogMessage("EngineDatabaseInitializeLookupForUpgradeFile ", "Directory=" & FileDir)
            Return False
        End If
err_Renamed:
        LogMessage("ERROR", "EngineDatabaseInitializeLookupForUpgradeFile " & Filename & Chr(10) & "Error " & CStr(Err.Number) & " " & Err.Description & Chr(10) & "Directory=" & FileDir)

    End Function

    ''' <summary>
    ''' Points Jet at the client settings database file and returns at once if AccessFileName is
    ''' already set. SyncClientStart runs before the path is resolved, so the per-user directory is
    ''' synced or created before Jet points into it. Any exception becomes a message box unless
    ''' silent running is on.
    ''' </summary>
    Public Sub EngineDatabaseInitialize()
        Try
            ' points jet at the lsAgEg10.MDB database used for client settings

            If Trim(jet.AccessFileName) <> "" Then Exit Sub ' already open

            Me.SyncClientStart()

            ' SetupUpJetDBasePath is kept between calls and filled only while blank.
            ' EngineDatabaseDirGet(False) returns the per-user directory when that mode is on.
            If Trim(ec.SetupUpJetDBasePath) = "" Then
                ec.SetupUpJetDBasePath = Me.FilePathGroom(Me.EngineDatabaseDirGet(False), False)
            End If

            jet.AccessFileName = FilePathGroom(ec.SetupUpJetDBasePath & LS_AGORA_CLIENT_DATABASE_FILE, False)
            jet.CacheLocation = FilePathGroom(ec.SetupUpJetDBasePath & "Cache\", False)

            ' On Mono the existence check is skipped. Elsewhere a missing file is only logged, not
            ' raised.
            If IsMONO() Then Return
            If File.Exists(jet.AccessFileName) = False Then
                LogMessage("ERROR", "EngineDatabaseInitialize not found " & jet.AccessFileName)
            End If
            LogMessage("JetEngineDatabaseOpen", jet.AccessFileName)
        Catch ex As Exception
            If Not ec.SilentRunning Then
                MessageBox.Show("Failed to initialize client settings database." & vbLf & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns the directory holding the client settings database. With per-user mode off, or when
    ''' Master is True, it reads the machine-wide JetWorkFileDir value, and a nonzero RegFind result
    ''' yields an empty string. Otherwise it returns the per-user settings directory.
    ''' </summary>
    Public Function EngineDatabaseDirGet(ByRef Master As Boolean) As String

        Dim JetWorkFileDir As String = ""
        If (UserAppDataDirActive() = False) Or Master Then
            Dim Result As Integer = RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "JetWorkFileDir", JetWorkFileDir)
            If Result Then
                JetWorkFileDir = ""
            Else
                ' A value starting with ten asterisks is not used as a path. The upgrade-file
                ' lookup may replace it through its ByRef argument.
                If VB.Left(JetWorkFileDir, 10) = "**********" Then
                    Me.EngineDatabaseInitializeLookupForUpgradeFile(JetWorkFileDir)
                End If
                JetWorkFileDir = FilePathGroom(JetWorkFileDir, True)
                ' On Mono an empty value gets a fixed default path, and the database-file check
                ' below is skipped.
                If IsMONO() Then
                    If JetWorkFileDir = "" Then
                        JetWorkFileDir = FilePathGroom("/etc/dorveren eif/Settings/", False)
                    End If
                End If

                If IsMONO() Then Return JetWorkFileDir
                ' When the database file is not in the directory found, the upgrade-file lookup
                ' may swap in a directory that does hold it.
                If FileExistsCheck(JetWorkFileDir & LS_AGORA_CLIENT_DATABASE_FILE) <> LS_LIBRARY.FILE_EXISTS Then
                    Me.EngineDatabaseInitializeLookupForUpgradeFile(JetWorkFileDir)
                End If

            End If
            Return JetWorkFileDir
        Else
            Return UserAppDataSettingsDirGet()
        End If
    End Function
    ''' <summary>
    ''' Writes NewDirectory as the machine-wide JetWorkFileDir value, creating the key first. The
    ''' result codes are not checked.
    ''' </summary>
    Public Sub EngineDatabaseMasterDirSet(ByRef NewDirectory As String)
        Dim Result As Integer
        Result = RegCreate(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\", "Vision\LsAgEg10")
        Result = RegCommit(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "JetWorkFileDir", NewDirectory)
        Me.LogMessage("EngineDatabaseMasterDirSet", "Dir=" & NewDirectory)
    End Sub
    ''' <summary>
    ''' Asks the user to locate the client database file. temp starts as the database file name and
    ''' receives the chosen path. A True result from FileBrowseWindow is handled as a cancel: a
    ''' message is shown unless silent running, jet.IsOpen is cleared, and True is returned. After a
    ''' pick, the path is stored as the master directory when per-user mode is off, and the database
    ''' is initialised again.
    ''' </summary>
    Public Function EngineDatabaseBrowseForDir(ByRef ChangeDir As Boolean) As Boolean
        EngineDatabaseBrowseForDir = Nothing
        Dim temp As String
        temp = LS_AGORA_CLIENT_DATABASE_FILE
        Me.ec.TranslationSuppress = True ' windows doesnt need translation
        If ChangeDir Then
            On Error Resume Next
            ChDir(temp)
            If Me.FileBrowseWindow("Directory Please", "Setup Error", "Please locate the Client Settings Database file " & LS_AGORA_CLIENT_DATABASE_FILE & Chr(10) & "The current searth path is " & jet.AccessFileName & vbLf & "When installing this software administrator rights are required also write permissions to the installation directory.", temp, LS_AGORA_CLIENT_DATABASE_FILE & "| *.mdb", False, False, False) Then
                If Not ec.SilentRunning Then
                    MsgBox("Sorry, the program must abort as the client settings database was not located." & Chr(10) & Chr(10) & jet.AccessFileName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Cancelled file search")
                End If
                jet.IsOpen = False
                Return True
            End If
        Else
            If Me.FileBrowseWindow("Directory Please", "Setup Error", "Please locate the Client Settings Database file " & LS_AGORA_CLIENT_DATABASE_FILE & Chr(10) & "This file was not found in " & jet.AccessFileName & vbLf & "When installing this software administrator rights are required also write permissions to the installation directory.", temp, LS_AGORA_CLIENT_DATABASE_FILE & "| *.mdb", False, False, False) Then
                If Not ec.SilentRunning Then
                    MsgBox("Sorry, the program must abort as the client settings database was not located." & Chr(10) & Chr(10) & jet.AccessFileName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Cancelled file search")
                End If
                Me.LogMessage("ERROR", "User cancelled when locating LsEngine Jet Database File=" & jet.AccessFileName)
                jet.IsOpen = False
                Return True
            End If
        End If

        Me.ec.TranslationSuppress = False
        If Not UserAppDataDirActive() Then
            EngineDatabaseMasterDirSet(temp)
        End If
        ' Both cached paths are cleared so that EngineDatabaseInitialize skips its early exit and
        ' works out the paths again.
        jet.AccessFileName = ""
        ec.SetupUpJetDBasePath = ""

        EngineDatabaseInitialize()
    End Function
    ''' <summary>
    ''' Returns the stored per-user override when there is one, otherwise a fixed path under
    ''' GetUserAppDataDir.
    ''' </summary>
    Public Function UserAppDataSettingsDirGet() As String
        ' The active os user will decide where this directory will be
        Dim Temp As String = ""
        If UserAppDataDirOverrideGet(Temp) = True Then
            Return GetUserAppDataDir() & "Renverex\Agora\Settings\"
        Else
            Return Temp
        End If
    End Function
    ''' <summary>
    ''' Stores the per-user override in the current-user hive, under the same value name the
    ''' machine-wide master directory uses.
    ''' </summary>
    Public Sub UserAppDataDirOverrideSet(Value As String)
        Dim Result As Integer
        Result = RegCreate(LS_WIN_REG_HKEY_CURRENT_USER, "Software\", "Vision\LsAgEg10")
        Result = RegCommit(LS_WIN_REG_HKEY_CURRENT_USER, "Software\Vision\LsAgEg10", "JetWorkFileDir", Trim(Value))
    End Sub
    ''' <summary>
    ''' Reads the per-user override into Value. Returns True when no usable override exists, either
    ''' because the value is missing or because it grooms to an empty string. Returns False when
    ''' Value holds a path. Value is reset first, so a caller never keeps a stale path.
    ''' </summary>
    Public Function UserAppDataDirOverrideGet(ByRef Value As String) As Boolean
        Dim Result As Integer
        Dim JetWorkFileDir As String = ""
        Value = ""
        Result = RegFind(LS_WIN_REG_HKEY_CURRENT_USER, "Software\Vision\LsAgEg10", "JetWorkFileDir", JetWorkFileDir)
        If Result Then
            Return True
        End If
        Value = FilePathGroom(JetWorkFileDir, True)
        If Value = "" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Stores the per-user mode flag machine-wide as "Yes" or "No", which UserAppDataDirActive
    ''' checks with IsYes.
    ''' </summary>
    Public Sub UserAppDataDirActiveSet(ByVal Value As Boolean)
        Dim Result As Integer
        Result = RegCreate(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\", "Vision\LsAgEg10")
        Result = RegCommit(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "UserAppDataDir", xif(Value, "Yes", "No"))
    End Sub

    ''' <summary>
    ''' Per-user mode is on only when MasterSettingsDirOnlyMode is off and the machine-wide
    ''' UserAppDataDir value exists and passes IsYes. A missing value counts as off.
    ''' </summary>
    Public Function UserAppDataDirActive() As Boolean
        Dim UserAppDataDir As String = ""
        If ec.MasterSettingsDirOnlyMode Then
            Return False
        End If
        Dim Result As Integer
        Result = RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "UserAppDataDir", UserAppDataDir)
        If Result Then
            UserAppDataDirActive = False
        Else
            If IsYes(UserAppDataDir) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Prompts for the program install directory and accepts the first choice that passes
    ''' ProgramDirIsValid. Under silent running no dialog appears: the message is appended and an
    ''' empty string is returned. The result gets a trailing backslash unless it already ends in one
    ''' or in a colon. It is saved through ProgramDirSet when UpdateRegistry is True.
    ''' </summary>
    Public Function ProgramDirBrowse(ByRef UpdateRegistry As Boolean) As String
        ProgramDirBrowse = ""
        On Error Resume Next
        Dim temp As String = GetPath()
        Dim Counter As Short
        Dim Found As Boolean
        Counter = 1
        Do
            Beep()
            If ec.SilentRunning Then
                ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & "The program directory was not located. The program will now abort." & Chr(10)
                ProgramDirBrowse = ""
                Exit Function
            End If
            Call BrowseWindow(0, "Please locate the program install directory.", temp, 0, LS_BROWSE_FLAG.IS_DEFAULT)
            temp = Trim(temp)
            If temp <> "" Then
                If ProgramDirIsValid(temp) Then
                    Found = True
                    Exit Do
                End If
            End If
            ' Counter starts at 1 and rises after each rejected or empty choice. Once it passes 3
            ' the loop ends, so at most three dialogs are shown.
            Counter = Counter + 1
            If Counter > 3 Then
                Exit Do
            End If
        Loop

        If Not Found Then
            If Not ec.SilentRunning Then
                Beep()
                MsgBox("The program directory was not located." & Chr(10) & "The program will now abort.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.BrandingAppNameGet)
            End If
            ProgramDirBrowse = ""
            Exit Function
        End If
        If Right(temp, 1) <> "\" And Right(temp, 1) <> ":" Then
            temp = temp & "\"
        End If

        ProgramDirBrowse = temp
        If UpdateRegistry Then
            ProgramDirSet(temp)
        End If
    End Function

End Class

' Scans an auto-update directory for product definition files and compares each against the
' installed connections in curcon, queueing adds and updates into curcon_update. It also opens and
' closes the local settings database held in jet. The update check reads the ec settings first:
' the wait-until date, the forced and silent flags, and the directory. It then reads each
' definition header and body in order and decides per product whether to queue it. The database
' open tries a registry connection string, then the Access file through OLE DB Jet, then a set of
' local cache files, and reports failure as True.
Option Explicit On
Imports System.Data.OleDb
Imports System.XML
' -----------------------------------------------------------
' AGORA 10 ENGINE
' Auto Update
' Support Library engine
' -----------------------------------------------------------
Imports Xceed.Compression
Imports Xceed.Zip
Imports System.Reflection
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

#Region "Auto Update"
    ''' <summary>
    ''' Returns False on every path; the result of the scan is the set of entries appended to
    ''' curcon_update, each flagged for the user to accept, with Action IS_ADD or IS_UPDATE.
    ''' </summary>
    Public Function InstallAutoUpdateCheck() As Boolean

        Dim ConUpdate As csEngineBaseGlobals.LE_ALCHEMY_PRODUCT_STRUCT
        Dim ConUpdateHeader As csEngineBaseGlobals.LE_ALCHEMY_PRODUCT_HEADER_STRUCT
        Dim ConMergeUpdate As csEngineBaseGlobals.LE_ALCHEMY_PRODUCT_STRUCT
        ' Slot 1 holds the language table header from the update directory and slot 2 holds the
        ' one beside the installed connection; slot 0 is unused.
        Dim ConUpdateScript(2) As csAlchemyGlobal.LS_ALCHEMY_DEF_FILE_STRUCT, bMergeUpdate As Boolean, bMergePresent As Boolean
        Dim c, i, ConUpdateIndex As Short
        Dim MergeFileName As String

        Try
            InstallAutoUpdateCheck = False

            ' Filled by AlchemyDirectoryProductList with the file paths and matching descriptions;
            ' the loop below reads indices 1 to NbrOfCons.
            Dim dirToSearch() As String = {""}
            Dim dirDescription() As String = {""}

            Dim ConUpdateMerge As csEngineBaseGlobals.LE_ALCHEMY_PRODUCT_HEADER_STRUCT
            Dim NbrOfCons As Short, MergeFile As Short
            Dim ConUpdateSt As String = ""

            If ec.AutoUpdateAlreadyDone Then GoTo AutoUpdateDone
            ec.AutoUpdateDirectoryIsValid = False
            If ec.AutoUpdateDirectory = "" Then GoTo AutoUpdateDone

            Call LogMessage("InstallAutoUpdateCheck", "Start " & ec.AutoUpdateDirectory)

            'Confirm wait until time
            If Not ClientFind("LS_SYS", "AutoUpdateMessageWaitUntil", ConUpdateSt) Then
                If ec.AutoUpdateIsForced Then
                    Call LogMessage("", "Force updates")
                ElseIf IsDate(ConUpdateSt) And Len(ConUpdateSt) > 3 Then
                    If CDate(ConUpdateSt) > Today Then
                        Call LogMessage("", "Update suppressed until " & ConUpdateSt)
                        GoTo AutoUpdateDone
                    End If
                End If
            End If

            'Check we have files to process
            Try
                Call AlchemyDirectoryProductList(dirToSearch, dirDescription, NbrOfCons, "PRO", ec.AutoUpdateDirectory)
                ' With no product files the directory is still marked valid and the check ends;
                ' any listing error below does the same.
                If NbrOfCons = 0 Then
                    Call LogMessage("", "Invalid network directory File=" & ec.AutoUpdateDirectory & " no files")
                    Err.Clear()
                    ec.AutoUpdateDirectoryIsValid = True
                    GoTo AutoUpdateDone
                Else
                    ec.AutoUpdateDirectoryIsValid = False
                    ' Silent running never queues updates, even when definition files exist.
                    If ec.SilentRunning Then
                        Call LogMessage("", "Don't do any auto updates if in silent running.  Valid directory " & xif(ec.AutoUpdateDirectoryIsValid, "Yes", "No"))
                        GoTo AutoUpdateDone
                    End If
                End If
            Catch ex As Exception
                ec.AutoUpdateDirectoryIsValid = True
                Call LogMessage("", "Invalid network directory File=" & ec.AutoUpdateDirectory & " Error=" & Err.Number & " " & Err.Description)
                Err.Clear()
                GoTo AutoUpdateDone
            End Try

            'Merge file present
            ConUpdateSt = AlchemyMergeDirectory(ec.AutoUpdateDirectory)

            'Dont check the merge directory
            If Trim(UCase(ConUpdateSt)) = Trim(UCase(ec.AutoUpdateDirectory)) Then
                'Do nothing
            Else
                bMergePresent = DirExists(ConUpdateSt)
            End If

            For c = 1 To NbrOfCons
                bMergeUpdate = False

                Try
                    ' A file that cannot be opened is skipped, and the rest of the list is still
                    ' processed.
                    MergeFile = FreeFile()
                    FileOpen(MergeFile, dirToSearch(c), OpenMode.Binary, OpenAccess.Read)
                Catch ex As Exception
                    GoTo NextFile
                End Try

                ConUpdateHeader.HeaderTag = ""
                ' The header structure must be read before the product structure, because FileGet
                ' reads them one after the other from the current file position.
                FileGet(MergeFile, ConUpdateHeader)
                If ConUpdateHeader.HeaderTag <> "RENVEREX ALCHEMY PRODUCT DEF" Then
                    Call SystemWarning("Invalid product definition file format", "FileName=" & dirToSearch(c))
                    FileClose(MergeFile)
                    GoTo NextFile
                End If

                FileGet(MergeFile, ConUpdate)
                FileClose(MergeFile)

                i = 0
                'Then find this connection
                For ConUpdateIndex = 1 To curcon.Count
                    If UCase(curcon.Item(ConUpdateIndex).ProductCode) = UCase(ConUpdate.Code) Then
                        i = ConUpdateIndex
                        GoTo FoundInArrayNow
                    End If
                Next ConUpdateIndex
FoundInArrayNow:
                If i <> 0 Then
                    'If version and date match then do not run alchemy def again
                    If Trim(ConUpdate.Version) = Trim(curcon.Item(i).Version) And ConUpdate.Compiled = curcon.Item(i).Compiled Then
                        ' Seeding both tags with a placeholder makes the script-header test below
                        ' fail whenever either file is missing or unreadable.
                        ConUpdateScript(1).HeaderTag = "---"
                        ConUpdateScript(2).HeaderTag = "---"
                        'See if the new LS_LANGUAGE table is newer than the one we have
                        ConUpdateSt = Left(dirToSearch(c), Len(dirToSearch(c)) - Len(".TBG")) & ".TBG"
                        If FileExistsCheck(ConUpdateSt) = LS_LIBRARY.FILE_EXISTS Then
                            Try
                                MergeFile = FreeFile()
                                FileOpen(MergeFile, ConUpdateSt, OpenMode.Binary, OpenAccess.Read)
                                FileGet(MergeFile, ConUpdateScript(1))
                                FileClose(MergeFile)
                            Catch ex As Exception
                                FileClose(MergeFile)
                                GoTo NextFile
                            End Try
                        End If
                        'Also try the current directory
                        ConUpdateSt = curcon.Item(i).Directory & FileNameFromDirectoryGet(ConUpdateSt, "")
                        If FileExistsCheck(ConUpdateSt) = LS_LIBRARY.FILE_EXISTS Then
                            Try
                                MergeFile = FreeFile()
                                FileOpen(MergeFile, ConUpdateSt, OpenMode.Binary, OpenAccess.Read)
                                FileGet(MergeFile, ConUpdateScript(2))
                                FileClose(MergeFile)
                            Catch ex As Exception
                                FileClose(MergeFile)
                                GoTo NextFile
                            End Try
                        End If

                        If ConUpdateScript(2).HeaderTag = "RENVEREX ALCHEMY SCRIPT DEF" And ConUpdateScript(1).HeaderTag = "RENVEREX ALCHEMY SCRIPT DEF" Then
                            ' A newer date stamp on the update copy queues the product as an
                            ' update even though version and compile stamp are unchanged.
                            If ConUpdateScript(1).DateStamp > ConUpdateScript(2).DateStamp Then
                                Call LogMessage("", "Language table update detected Current=" & Format(ConUpdateScript(2).DateStamp, "yyyy-MM-dd HH\:mm\:ss") & " New=" & Format(ConUpdateScript(1).DateStamp, "yyyy-MM-dd HH\:mm\:ss"))
                                GoTo NeedToProcessNow
                            End If
                        End If

                        'Does it have a merge then
                        If bMergePresent Then
                            ' The merge path is derived from this definition file, not from the
                            ' update directory.
                            MergeFileName = AlchemyMergeDirectory(dirToSearch(c))
                            If FileExistsCheck(MergeFileName) = LS_LIBRARY.FILE_EXISTS Then
                                Call LogMessage("", "Merge file detected " & MergeFileName)
                                MergeFile = FreeFile()
                                ' This open is outside the inner handlers, so a failure here goes
                                ' to the outer Catch and ends the whole scan.
                                FileOpen(MergeFile, MergeFileName, OpenMode.Binary, OpenAccess.Read)
                                FileGet(MergeFile, ConUpdateMerge)
                                If ConUpdateMerge.HeaderTag <> "RENVEREX ALCHEMY PRODUCT DEF" Then
                                    Call SystemWarning("Invalid product merge definition file format", "FileName=" & MergeFileName)
                                    FileClose(MergeFile)
                                    GoTo NextFile
                                End If
                                FileGet(MergeFile, ConMergeUpdate)
                                FileClose(MergeFile)
                                'If this merge file has not been done before then it needs to be done again
                                If curcon.Item(i).MergePresent = False Then
                                    bMergeUpdate = True
                                    Call LogMessage("", "New Merge definition folder has been detected")
                                    GoTo NewProductDetailFolderNow
                                ElseIf ConMergeUpdate.Compiled > curcon.Item(i).CompiledMerge Then
                                    bMergeUpdate = True
                                    Call LogMessage("", "Updated Merge definition has been detected")
                                    GoTo NeedToProcessNow
                                End If
                            End If
                        End If
                    Else
                        ' Versions are compared as numbers, so an update version of 5.1 against an
                        ' installed 5.0 queues it; a newer compile stamp alone also queues it.
                        If ValDouble(ConUpdate.Version) > ValDouble(curcon.Item(i).Version) Or ConUpdate.Compiled > curcon.Item(i).Compiled Then
' The merge and language-table checks above also jump here, with bMergeUpdate set only by the
' merge case.
NeedToProcessNow:
                            Call LogMessage("", "Need to upgrade file " & dirToSearch(c) & vbLf & " Current Version=" & curcon.Item(i).Version & " Update Version=" & ConUpdate.Version & vbLf & " Current Compile=" & curcon.Item(i).Compiled & " Update Compile=" & ConUpdate.Compiled)
                            ' Count is raised before ReDim Preserve so the array's upper bound
                            ' always equals Count and the new entry sits at index Count.
                            curcon_update.Count = curcon_update.Count + 1
                            ReDim Preserve curcon_update.Item(curcon_update.Count)
                            curcon_update.Item(curcon_update.Count).Action = LS_CONNECTION_UPDATE_ACTION.IS_UPDATE

                            curcon_update.Item(curcon_update.Count).ProductCode = ConUpdate.Code
                            curcon_update.Item(curcon_update.Count).ProductDesc = TranslateMesPlus(ConUpdate.Description)
                            curcon_update.Item(curcon_update.Count).Compiled = ConUpdate.Compiled
                            curcon_update.Item(curcon_update.Count).Version = ConUpdate.Version
                            curcon_update.Item(curcon_update.Count).Author = TranslateMesPlus(ConUpdate.Author)
                            ' ConnectionIndex points back into curcon so that the update can find
                            ' the installed connection it replaces.
                            curcon_update.Item(curcon_update.Count).ConnectionIndex = i
                            curcon_update.Item(curcon_update.Count).Directory = dirDescription(c)
                            'Pre flag the selection so they can decide or it automatically decides
                            curcon_update.Item(curcon_update.Count).UserDecidesToUpdate = True
                            curcon_update.Item(curcon_update.Count).MergeUpdate = bMergeUpdate
                            ' For a merge update the stored compile stamp, version and author come
                            ' from the merge definition rather than the base definition.
                            If bMergeUpdate Then
                                curcon_update.Item(curcon_update.Count).Compiled = ConMergeUpdate.Compiled
                                curcon_update.Item(curcon_update.Count).Version = ConMergeUpdate.Version
                                curcon_update.Item(curcon_update.Count).Author = TranslateMesPlus(ConMergeUpdate.Author)
                            End If
                        End If
                    End If
                Else
                    'Not found then add it
                    Call LogMessage("", "New alchemy definition file present " & dirToSearch(c))
NewProductDetailFolderNow:
                    curcon_update.Count = curcon_update.Count + 1
                    ReDim Preserve curcon_update.Item(curcon_update.Count)
                    curcon_update.Item(curcon_update.Count).Action = LS_CONNECTION_UPDATE_ACTION.IS_ADD
                    curcon_update.Item(curcon_update.Count).ProductCode = ConUpdate.Code

                    ' With branding enabled and named, the product whose code matches the fixed
                    ' name takes the brand name as its description, and the others have the fixed
                    ' name replaced by the brand name in theirs.
                    If ec.Branding.Enabled = True And ec.Branding.Name <> "" Then
                        If UCase(curcon_update.Item(curcon_update.Count).ProductCode) = UCase("Vision") Then
                            curcon_update.Item(curcon_update.Count).ProductDesc = TranslateMesPlus(ec.Branding.Name)
                        Else
                            curcon_update.Item(curcon_update.Count).ProductDesc = Replace(TranslateMesPlus(ConUpdate.Description), "Vision", ec.Branding.Name)
                        End If
                    Else
                        curcon_update.Item(curcon_update.Count).ProductDesc = TranslateMesPlus(ConUpdate.Description)
                    End If

                    curcon_update.Item(curcon_update.Count).Compiled = ConUpdate.Compiled
                    curcon_update.Item(curcon_update.Count).Version = ConUpdate.Version
                    curcon_update.Item(curcon_update.Count).Author = TranslateMesPlus(ConUpdate.Author)
                    ' A zero index marks an entry that has no installed connection to replace.
                    curcon_update.Item(curcon_update.Count).ConnectionIndex = 0
                    curcon_update.Item(curcon_update.Count).Directory = dirDescription(c)
                    'Pre flag the selection so they can decide or it automatically decides
                    curcon_update.Item(curcon_update.Count).UserDecidesToUpdate = True
                    curcon_update.Item(curcon_update.Count).MergeUpdate = bMergeUpdate
                    If bMergeUpdate Then
                        curcon_update.Item(curcon_update.Count).Compiled = ConMergeUpdate.Compiled
                        curcon_update.Item(curcon_update.Count).Version = ConMergeUpdate.Version
                        curcon_update.Item(curcon_update.Count).Author = TranslateMesPlus(ConMergeUpdate.Author)
                    End If
                End If
NextFile:
            Next c
            Call LogMessage("InstallAutoUpdateCheck", "Finish " & CStr(InstallAutoUpdateCheck))

        Catch ex As Exception
            InstallAutoUpdateCheck = False
            ' Any unexpected error ends the scan with a warning, and entries already queued stay
            ' in curcon_update.
            Call SystemWarning(Me.GetType().FullName + "." + MethodInfo.GetCurrentMethod().Name(), ex.Message)
        End Try

AutoUpdateDone:
    End Function

#End Region

#Region "ACCESS INTERFACE"

    ''' <summary>
    ''' Returns False when a connection opened and True when every attempt failed, matching
    ''' JetEngineDatabaseClose's convention.
    ''' </summary>
    Public Function JetEngineDatabaseOpenOnly() As Boolean

        Dim DD As String, DP As String

        JetEngineDatabaseOpenOnly = True
        Try
            'Create a database reference
            jet.db = New csConnectionDetails

            DD = ""
            DP = ""
            ' As with ClientFind, a True result is treated as not found, so the value is cleared
            ' and the default path is used.
            If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "ClientDatabaseConnectionString", DD) Then DD = ""
            If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "ClientDatabaseProvider", DP) Then DP = ""

            ' A registry connection string with a provider is parsed for that provider; without a
            ' provider it is treated as a SQL Server connection string.
            If DD <> "" Then
                If DP <> "" Then
                    jet.db.Provider = DP
                    jet.db.EngineType = LS_CONNECTION.IS_NONE
                    ec.dbLib.sql_IdbConnectionStringComDeparse(jet.db, DP, DD, LS_CONNECTION.IS_NONE)
                    ec.dbLib.sql_IDbConnectionStringMaker(jet.db, LS_CONNECTION.IS_NONE)
                    ec.dbLib.sql_IDbConnectionOpen(jet.db)
                Else
                    jet.db.Provider = "System.Data.SqlClient"
                    jet.db.EngineType = LS_CONNECTION.IS_MSSQL
                    ec.dbLib.sql_IdbConnectionStringComDeparse(jet.db, "System.Data.SqlClient", DD, LS_CONNECTION.IS_NONE)
                    ec.dbLib.sql_IDbConnectionStringMaker(jet.db, LS_CONNECTION.IS_NONE)
                    ec.dbLib.sql_IDbConnectionOpen(jet.db)
                End If
                IsMonoDebug(DD, "MONO OPEN WITH CONNECTION STRING")
            Else

                'Deault setting is to connect to the ACCESS database
                Try
                    ' With no registry settings, the default is the Access file at
                    ' jet.AccessFileName, opened through the Jet OLE DB provider.
                    jet.db.Provider = "System.Data.OleDb"
                    jet.db.ProviderHints = "Microsoft.Jet.OLEDB.4.0"
                    jet.db.Database = jet.AccessFileName
                    jet.db.EngineType = LS_CONNECTION.IS_ACCESS
                    ec.dbLib.sql_IDbConnectionStringMaker(jet.db, LS_CONNECTION.IS_NONE)
                    ec.dbLib.sql_IDbConnectionOpen(jet.db)
                Catch ex As Exception
                    'This should not fail
                    Try
                        Dim JetCacheLocation As String

                        JetCacheLocation = jet.CacheLocation
                        jet.db.Provider = "Agora.Cache.DataProvider"
                        jet.db.ProviderHints = ""
                        ' Three cache files are joined with pipes, so a cache location of X\ gives
                        ' X\Language.cache|X\Register.cache|X\Config.cache.
                        jet.db.Database = "" + JetCacheLocation + "Language.cache|" + JetCacheLocation + "Register.cache|" + JetCacheLocation + "Config.cache"
                        jet.db.DataSource = "localhost"
                        jet.db.EngineType = LS_CONNECTION.IS_VISION_CACHE
                        ec.dbLib.sql_IDbConnectionStringMaker(jet.db, LS_CONNECTION.IS_NONE)
                        ec.dbLib.sql_IDbConnectionOpen(jet.db)
                    Catch ex2 As Exception
                        ' The rethrown error carries the Access failure message, but the outer
                        ' Catch discards it and only returns True.
                        Throw New Exception("Can not open local settings database" + vbLf + ex.Message)
                    End Try
                End Try
            End If
            ' Reached only when one of the open attempts succeeded without throwing.
            JetEngineDatabaseOpenOnly = False
        Catch
            JetEngineDatabaseOpenOnly = True
        End Try
    End Function

    Public Function JetEngineDatabaseClose() As Boolean
        'Close the database
        Try
            ' The command is disposed before the connection is closed, and only when jet reports
            ' an open connection.
            If jet.IsOpen Then
                Call LogMessage("JetEngineDatabaseClose", jet.AccessFileName)
                jet.db.IdbCommand.Dispose()
                jet.db.IdbConnection.Close()
            End If
            ' The flag is cleared even when nothing was open, so calling close twice is harmless;
            ' after an exception it is left unchanged.
            jet.IsOpen = False
            JetEngineDatabaseClose = False
        Catch ex As Exception
            Call SystemError(Me.GetType().FullName + "." + MethodInfo.GetCurrentMethod().Name(), ex.Message)
            ' True signals failure to the caller after the error has been reported.
            JetEngineDatabaseClose = True
        End Try
    End Function

    Public Function JetMergerBackupClientRegister(ByRef xcon As System.Data.IDbConnection) As Boolean
        JetMergerBackupClientRegister = True
    End Function

    Public Function JetMergeBackup() As Boolean

    End Function

#End Region

End Class

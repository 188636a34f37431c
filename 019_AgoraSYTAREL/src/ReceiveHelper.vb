' Receives Excel budget workbooks from disk into a connection's database one file at a time, then
' reports how each file fared. For each path, ImportExcelWorkbooks checks the extension and that
' the file exists, makes sure the workbook is closed, opens it, and reads its GvbmBookGuid
' property. It then finds the matching budget file, checks import permission unless the user is a
' super user, saves the workbook and updates the file record. After that it closes the workbook
' and deletes the source file once it has been stored. Outcomes are counted in a new
' MessageCollector and shown in a report at the end, while a system message marks the receive as
' in progress until the Finally block clears it. ExtractExcelFileNamesFromData filters
' drag-and-drop data down to Excel paths for the form.
Option Strict On
Option Explicit On

Imports System.IO

Imports Agora.Needle
Imports Agora.Engine

Friend Module ReceiveHelper
    ''' <summary>
    ''' ExcelFileNames must hold String paths; Nothing returns False, a connection whose display
    ''' cannot be brought up to date returns True, and a completed run returns False.
    ''' </summary>
    Public Function ImportExcelWorkbooks(ByVal Connection As TreeItemConnection, ByVal ExcelFileNames As ArrayList) As Boolean
        Dim SystemMessage As VbmSystemMessageItem
        Dim ImportSuccess As MessageCollectorCounter
        Dim ImportFailure As MessageCollectorCounter
        Dim CheckSuccess As Boolean
        Dim BudgetFileGuid As String
        Dim BudgetFile As VbmBudgetFileItemHelperWorkbook
        Dim BudgetOrganizationVersionId As Integer
        Dim BudgetOrganizationVersionGuid As String
        Dim FileName As String
        Dim FileIndex As Integer
        Dim FileNameWithPath As String
        Dim WindowMetrics As WindowMetricDetail
        Dim BudgetUser As VbmBudgetUser
        Dim VbsUser As VbmUser
        Dim FileDeleteException As Exception
        Dim ReceiveException As Exception

        If ExcelFileNames Is Nothing Then
            Return False
        End If
        ' Returns before any system message is added or any file is touched.
        If Not Connection.EnsureDisplayIsUpToDate Then
            Return True
        End If
        Try
            ' Marks the receive as in progress for the whole loop; the Finally block removes it
            ' even if an exception escapes.
            SystemMessage = New VbmSystemMessageItem(VbmSystemMessageStyle.ReceiveInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(SystemMessage)

            ' A fresh collector per call starts all counters at zero; FindCounter later looks them
            ' up by these exact strings, so a renamed counter needs every lookup changed too.
            MessageCollector = New MessageCollector
            MessageCollector.AddCounter("ReceiveSuccess")
            MessageCollector.AddCounter("ReceiveFailure")
            MessageCollector.AddCounter("DispatchIgnoredSecurity")

            Dim ActivityData As New GenericStatusBarData(oAgora.Translate("@WB.RECEIVING"))
            Dim ActivityItemFile As GenericStatusBarDataItem = ActivityData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Label))
            Dim ActivityItemProgress As GenericStatusBarDataItem = ActivityData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.ProgressBar))
            ' Progress advances at the start of each file, so three files show values 1, 2 and 3
            ' as each one begins.
            ActivityItemProgress.Maximum = ExcelFileNames.Count
            Dim ActivityDisplay As GenericStatusBar = New GenericStatusBar()
            Dim FileMovedToSaved As Boolean
            ActivityDisplay.AddStatusBarData(ActivityData)
            FileMovedToSaved = False
            For FileIndex = 0 To ExcelFileNames.Count - 1
                ' Per-file state is reset so values from the previous file cannot leak into this
                ' one; FileMovedToSaved decides whether the source is deleted after the checks.
                FileMovedToSaved = False
                FileNameWithPath = CType(ExcelFileNames(FileIndex), String)
                BudgetFileGuid = ""
                BudgetOrganizationVersionId = -1
                BudgetFile = Nothing
                ActivityItemFile.Text = FileNameWithPath
                ActivityItemProgress.Value += 1
                ActivityDisplay.Show()

                If Path.GetExtension(FileNameWithPath).ToUpper.StartsWith(".XLS") Then

                    If File.Exists(FileNameWithPath) Then
                        ' A workbook that cannot be ensured closed is reported with the same
                        ' cannot-open message as one that fails to open.
                        If oExcel.EnsureWorkbookClosed(FileNameWithPath) Then

                            If oExcel.WorkbookOpen(FileNameWithPath, False) Then

                                FileName = Path.GetFileName(FileNameWithPath)
                                ' The property is read by file name without its path; a workbook
                                ' lacking it is counted as not being a budget workbook.
                                If oExcel.WorkbookPropertiesGetValue(FileName, "GvbmBookGuid", BudgetFileGuid) Then

                                    BudgetFile = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(BudgetFileGuid)

                                    If BudgetFile Is Nothing Then
                                        MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                                    " (" & oAgora.Translate("@FILE_NOTINCONN") & ")")
                                        ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                                        ImportFailure.Value += 1
                                    Else

                                        Dim isOkToInsert As Boolean = True

                                        VbsUser = Connection.Filter.CurrentUser

                                        ' The organisation version guid comes from the BudgetFile
                                        ' record with the same file guid and is used both to find
                                        ' the user and to save the workbook.
                                        BudgetOrganizationVersionGuid = Connection.Database.TableHandlers.BudgetFile.FindByFileGuid(BudgetFileGuid).Guid
                                        BudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(VbsUser.UserId, BudgetOrganizationVersionGuid)

                                        ' Super users skip the check; other users need a
                                        ' BudgetUser row whose Permissions has the WorkbookImport
                                        ' bit set, since a bitwise And of 0 means the bit is
                                        ' clear.
                                        If Not oAgora.User.ProfileGrantsAccessTo(VbsUser.UserName, _
                                                          csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                                            If BudgetUser Is Nothing Then
                                                MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_IGNOR") & _
                                                                            " (" & oAgora.Translate("@USER_NOACBUD") & ")")
                                                ' Permission refusals go to DispatchIgnoredSecurity
                                                ' rather than ReceiveFailure, so the report counts
                                                ' them separately.
                                                ImportFailure = MessageCollector.FindCounter("DispatchIgnoredSecurity")
                                                ImportFailure.Value += 1
                                                isOkToInsert = False
                                            Else
                                                If (BudgetUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookImport) = 0 Then
                                                    MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_IGNOR") & _
                                                                            " (" & oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                                                    ImportFailure = MessageCollector.FindCounter("DispatchIgnoredSecurity")
                                                    ImportFailure.Value += 1
                                                    isOkToInsert = False
                                                End If
                                            End If
                                        End If

                                        If isOkToInsert Then
                                            ' Takes the path from Excel's active workbook, so it
                                            ' relies on WorkbookOpen having made the just-opened
                                            ' file active.
                                            CheckSuccess = oExcel.SaveWorkbookToDatabaseSingle(Connection, CType(oExcel.Application, Excel._Application).ActiveWorkbook.FullName, _
                                                            BudgetFileGuid, BudgetOrganizationVersionGuid)
                                            If CheckSuccess Then
                                                Try
                                                    ' Any exception while updating the record is counted
                                                    ' as a database save failure, and FileMovedToSaved
                                                    ' stays False, so the source file is kept.
                                                    BudgetFile.File.DateReceived = Connection.GetDateTime
                                                    BudgetFile.File.DateValidated = DateTimeDefault
                                                    ' The workbook image is copied from the
                                                    ' BudgetWorkbook record just written by the save,
                                                    ' found by the file guid.
                                                    BudgetFile.Workbook.FileImage = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(BudgetFile.File.FileGuid).FileImage
                                                    Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(BudgetFile, VbmAuditMessageStyle.Received, False, Nothing)
                                                    MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_SCCS"))
                                                    ImportSuccess = MessageCollector.FindCounter("ReceiveSuccess")
                                                    ImportSuccess.Value += 1
                                                    ' The only place that marks a file for deletion, and
                                                    ' only after both the save and the record update
                                                    ' succeed.
                                                    FileMovedToSaved = True
                                                Catch ReceiveException
                                                    MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                                                " (" & oAgora.Translate("@DB_ERRSAVE") & ")")
                                                    ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                                                    ImportFailure.Value += 1
                                                End Try
                                            Else
                                                MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                                            " (" & oAgora.Translate("@DB_ERRSAVE") & ")")
                                                ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                                                ImportFailure.Value += 1
                                            End If
                                        End If
                                    End If
                                Else
                                    MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                                " (" & oAgora.Translate("@WB_NOTBUD") & ")")
                                    ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                                    ImportFailure.Value += 1
                                End If

                                Try
                                    ' Setting Saved before Close(False) discards any changes
                                    ' without a prompt; this runs for every workbook that opened,
                                    ' whatever the outcome, and errors are only logged.
                                    CType(oExcel.Application, Excel._Application).ActiveWorkbook.Saved = True
                                    CType(oExcel.Application, Excel._Application).ActiveWorkbook.Close(False)
                                    GC.Collect()
                                Catch FileDeleteException
                                    oNeedle.Debug.Diagnostic(FileDeleteException.Message)
                                End Try
                            Else
                                MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                           " (" & oAgora.Translate("@FILE_OPENCANT") & ")")
                                ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                                ImportFailure.Value += 1
                            End If
                        Else
                            MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                       " (" & oAgora.Translate("@FILE_OPENCANT") & ")")
                            ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                            ImportFailure.Value += 1
                        End If
                    Else
                        MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                   " (" & oAgora.Translate("@DOES_NOT_EXIST", New String() {"@FILE"}) & ")")
                        ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                        ImportFailure.Value += 1
                    End If
                Else
                    MessageCollector.AddMessage(FileNameWithPath & " " & oAgora.Translate("@RECEIVE_FAIL") & _
                                                       " (" & oAgora.Translate("@FILE_NOTEXCEL") & ")")
                    ImportFailure = MessageCollector.FindCounter("ReceiveFailure")
                    ImportFailure.Value += 1
                End If
                If FileMovedToSaved Then
                    Try
                        ' A failed delete is silently ignored, so the file stays on disk but is
                        ' still counted as received.
                        File.Delete(FileNameWithPath)
                    Catch
                    End Try
                End If
            Next FileIndex
            ActivityDisplay.Close()

            ActivityData = Nothing
            GC.Collect()
            ' The empty entry separates the per-file lines from the three totals below.
            MessageCollector.AddMessage("")
            MessageCollector.AddMessage(oAgora.Translate("@WB_NUMREC", New String() {MessageCollector.FindCounter("ReceiveSuccess").Value.ToString}))
            MessageCollector.AddMessage(oAgora.Translate("@WB_NUMRECFAIL", New String() {MessageCollector.FindCounter("ReceiveFailure").Value.ToString}))
            MessageCollector.AddMessage(oAgora.Translate("@WB_NUMIGNORSEC", New String() {MessageCollector.FindCounter("DispatchIgnoredSecurity").Value.ToString}))
            ' The report window keeps its placement under a key that includes the connection
            ' index.
            WindowMetrics = New WindowMetricDetail("SYTAREL", "wmReceiveFromFSReport" & Connection.AlchemyConnectionIndex.ToString)
            MessageCollector.Report(oAgora.Translate("@RECEIVE_REPORT"), WindowMetrics, AddressOf HelpClick)
        Finally
            ' Deletes every system message, not just the one added above, and runs even when the
            ' loop throws; the function then reaches its end without a Return and yields False.
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try

    End Function

    Public Function ExtractExcelFileNamesFromData(ByVal Data As System.Windows.Forms.IDataObject) As ArrayList
        Dim ExcelFileNames As ArrayList
        Dim FilesToCheck As String()
        Dim FileIndex As Integer

        ' Only file-drop data is considered; other formats give Nothing.
        If Not Data.GetDataPresent(DataFormats.FileDrop) Then
            Return Nothing
        End If
        FilesToCheck = CType(Data.GetData(DataFormats.FileDrop), String())
        If FilesToCheck Is Nothing Then
            Return Nothing
        End If
        ExcelFileNames = New ArrayList
        For FileIndex = 0 To FilesToCheck.Length - 1
            ' Matching is case-insensitive on four exact endings, so "Budget.XLSX" is kept while
            ' "notes.csv" and "a.xlsfoo" are dropped.
            If FilesToCheck(FileIndex).ToUpper.EndsWith(".XLS") Or _
                FilesToCheck(FileIndex).ToUpper.EndsWith(".XLSX") Or _
                FilesToCheck(FileIndex).ToUpper.EndsWith(".XLSM") Or _
                FilesToCheck(FileIndex).ToUpper.EndsWith(".XLSB") Then
                ExcelFileNames.Add(FilesToCheck(FileIndex))
            End If
        Next FileIndex
        ' Returns Nothing rather than an empty list, so callers only need to test for Nothing.
        If ExcelFileNames.Count = 0 Then
            Return Nothing
        End If
        Return ExcelFileNames
    End Function

    ''' <summary>
    ''' Handler given to the report for its help action, opening the receive-from-file-system topic.
    ''' </summary>
    Private Sub HelpClick(ByVal sender As Object, ByVal e As EventArgs)
        oAgora.HelpDisplay("SYTAREL:ReceiveFileSystem")
    End Sub
End Module

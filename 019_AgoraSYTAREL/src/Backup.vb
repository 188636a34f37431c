' A modal dialog that backs up one tree connection into a single compressed file that the user
' picks. The chosen name is kept per connection between sessions. On OK the name is checked first.
' DataProcess then writes a version marker file and one XML document into a timestamped folder
' under the temp path, and each table handler persists into that document through
' DataProcessHelper. The folder's files are then moved into a zip archive at the chosen path.
' Window metrics and the remembered name are saved only when the backup succeeds.
Imports ADODB
Imports System.Xml

Imports Agora.Needle
Imports FarPoint.Win.Spread

Public Class Backup

    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
    End Sub

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData, fixed for the form's lifetime; the Connection
    ''' property reads through it on every use.
    ''' </summary>
    Private _ConnectionIndex As Int32

    Private _WindowMetrics As WindowMetricDetail

    Private Shared _Instance As Backup

    Private ErrorProvider As New System.Windows.Forms.ErrorProvider

    ''' <summary>
    ''' Holds exactly one entry after RestoreDefaultValues: the remembered file name. The
    ''' TextChanged handler keeps it in step with the text box.
    ''' </summary>
    Private _DefaultValues As New ArrayList

    Private StatusBarData As GenericStatusBarData
    Private frmStatus As GenericStatusBar

    ''' <summary>
    ''' Builds a new form on every call and overwrites the shared instance field, so the field
    ''' refers to the most recently created dialog.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Int32) As Backup
        _Instance = New Backup(ConnectionIndex)
        Return _Instance
    End Function

    Public Sub Abort()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tells the connection's backup controller the dialog has gone before disposing, so the
    ''' controller can drop its reference.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Connection.FormControllers.Backup.FormClosed()
        Me.Dispose()
    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call InitialiseForm()
        Call Synchronise()

    End Sub

    ''' <summary>
    ''' RestoreDefaultValues must run before the text box is filled, because the next step reads
    ''' index 0 of the list it builds.
    ''' </summary>
    Private Sub InitialiseForm()

        Call SytarelMain.oAgora.FormTranslate(Me)

        Call InitialiseErrorProvider()

        Call RestoreDefaultValues()

        Me.txtFileName.Text = CType(_DefaultValues(0), String)

        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

    End Sub

    Private Sub Synchronise()
        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Backup", IconManager.IconStyle.Standard)
        Me.Text = SytarelMain.oAgora.Translate("@BACKUP") & " [" & Connection.Text & "]"
    End Sub

    ''' <summary>
    ''' Pins the height to the minimum height so the user can only widen the dialog; a maximised
    ''' window is left alone.
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then Exit Sub

        If Me.Height <> Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height

    End Sub

    ''' <summary>
    ''' The picked name is kept only if it has an extension and that extension is .gbf in any letter
    ''' case; any other choice is silently ignored.
    ''' </summary>
    Private Sub cmdAssistFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistFileName.Click

        Dim oFSH As New System.Windows.Forms.SaveFileDialog
        oFSH.Filter = SytarelMain.oAgora.Translate("@FILE_FILTER1", New String() {("@FILE_BACKUP"), "gbf"})
        oFSH.RestoreDirectory = True
        oFSH.AddExtension = True
        oFSH.FileName = Me.txtFileName.Text
        oFSH.OverwritePrompt = True
        If oFSH.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not IO.Path.HasExtension(oFSH.FileName) Then Exit Sub
            If IO.Path.GetExtension(oFSH.FileName).ToUpper <> ".GBF" Then Exit Sub
            txtFileName.Text = oFSH.FileName
            Call ValidateFileName()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The shared check runs only after ValidateForm has set or cleared the error on the file name.
    ''' If DataProcess fails the form stays open, and no defaults or metrics are saved.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Call ValidateForm()

        If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider, SytarelMain.ProjectDisplayName, False, True) Then Exit Sub

        'Run The Backup
        If Not DataProcess() Then Exit Sub


        Call PersistDefaultValues()

        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        Me.Close()

    End Sub

#Region "Error Handling"
    Private Sub InitialiseErrorProvider()
        With ErrorProvider
            .BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(Me.txtFileName, System.Windows.Forms.ErrorIconAlignment.MiddleRight)
            ' The negative padding draws the error icon inside the right edge of the text box.
            .SetIconPadding(Me.txtFileName, -18)
        End With
    End Sub

#Region "Validating"
    Private Sub txtFileName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFileName.Validating
        Call ValidateFileName()

    End Sub
    Private Sub ValidateForm()
        Call ValidateFileName()

    End Sub
    ''' <summary>
    ''' Appends .gbf when the extension differs. It then accepts only names whose directory, a
    ''' separator and the file name rebuild exactly to Path.GetFullPath. For example, C:\b\x.gbf is
    ''' accepted, but a bare x.gbf becomes \x.gbf against the full path built from the current
    ''' folder, and fails. Any exception while rebuilding leaves the name invalid.
    ''' </summary>
    Private Sub ValidateFileName()
        Try
            If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(Me.txtFileName, Me.lblFileName.Text, Me.ErrorProvider) Then Exit Sub

            If (txtFileName.Text <> "") Then
                ' Changing the text here fires TextChanged, so the remembered default gets the
                ' extended name too.
                If IO.Path.GetExtension(txtFileName.Text).ToUpper <> ".GBF" Then txtFileName.Text = txtFileName.Text & ".gbf"
                Dim bValidFilename As Boolean = False
                Dim sNormalisedFileName As String
                Try
                    'Make sure file name is valid
                    sNormalisedFileName = IO.Path.GetDirectoryName(txtFileName.Text)
                    If Not sNormalisedFileName.EndsWith(IO.Path.DirectorySeparatorChar) Then sNormalisedFileName = sNormalisedFileName & IO.Path.DirectorySeparatorChar
                    sNormalisedFileName = sNormalisedFileName & IO.Path.GetFileName(txtFileName.Text)
                    If IO.Path.GetFullPath(txtFileName.Text) = sNormalisedFileName Then bValidFilename = True
                Catch vEx As Exception
                End Try
                If Not bValidFilename Then
                    ErrorProvider.SetError(txtFileName, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@FILENAME", txtFileName.Text}))
                    Exit Sub
                End If
            End If

            ' Clears the error only when the name is present and passed the rebuild check.
            ErrorProvider.SetError(txtFileName, "")

        Catch vex As Exception

            ErrorProvider.SetError(txtFileName, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@FILENAME", txtFileName.Text}) & vbCrLf & vex.Message)

        End Try
    End Sub

#End Region
#End Region


    ''' <summary>
    ''' The stored value is keyed by the connection's AlchemyConnectionIndex, so each connection
    ''' remembers its own name. It is split on line feeds and only the first piece is used.
    ''' </summary>
    Private Sub RestoreDefaultValues()
        Dim sDefaults As String = SytarelMain.oAgora.Client.GetValue("SYTAREL", "wmBackupDefaults" & Connection.AlchemyConnectionIndex.ToString)
        If sDefaults <> "" Then
            Dim values() As String
            Try
                values = sDefaults.Split(vbLf)
                _DefaultValues.Add(values(0))

            Catch
            End Try
        End If
' Pads the list until it holds exactly one entry, so index 0 exists even when nothing was stored
' or reading it failed.
NoDefault:
        If _DefaultValues.Count <> 1 Then
            _DefaultValues.Add("")
            GoTo NoDefault
        End If
    End Sub

    ''' <summary>
    ''' A failure to store the value is only logged, so a backup that already succeeded is never
    ''' reported as failed.
    ''' </summary>
    Private Sub PersistDefaultValues()
        Dim str As New System.Text.StringBuilder
        For n As Int32 = 0 To _DefaultValues.Count - 1
            str.Append(CType(_DefaultValues(n), String))
        Next
        Try
            SytarelMain.oAgora.Client.SetValue("SYTAREL", "wmBackupDefaults" & Connection.AlchemyConnectionIndex.ToString, str.ToString)
        Catch ex As Exception
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        Me._DefaultValues(0) = Me.txtFileName.Text
    End Sub

    ''' <summary>
    ''' Returns True only after the archive is written. Every failure is caught, jumps to
    ''' HandlerError and returns False.
    ''' </summary>
    Private Function DataProcess() As Boolean

        Dim ErrorMessage As String
        Dim TempName As String
        Dim ZipName As String
        Dim ShouldCompress As Boolean = True

        Try

            Dim sWorkingFolder As String

            Dim VersionFile() As Byte

            Dim oVbmMessage As VbmSystemMessageItem
            oVbmMessage = New VbmSystemMessageItem(VbmSystemMessageStyle.BackupInProgress)
            ' This in-progress system message is removed again in the Finally block, whichever way
            ' the method exits.
            Connection.Database.TableHandlers.SystemMessage.Add(oVbmMessage)

            Dim bNetworkName As Boolean = Me.txtFileName.Text.StartsWith("\\")

            ' Doubled separators are collapsed because GetDirectoryName of a root path already
            ' ends in one. For example, C:\x.gbf gives C:\ + \ + x.xml, which becomes C:\x.xml.
            TempName = Replace(IO.Path.GetDirectoryName(Me.txtFileName.Text) & IO.Path.DirectorySeparatorChar & IO.Path.GetFileNameWithoutExtension(Me.txtFileName.Text) & ".xml", IO.Path.DirectorySeparatorChar & IO.Path.DirectorySeparatorChar, IO.Path.DirectorySeparatorChar)
            ZipName = Replace(IO.Path.GetDirectoryName(Me.txtFileName.Text) & IO.Path.DirectorySeparatorChar & IO.Path.GetFileNameWithoutExtension(Me.txtFileName.Text) & ".gbf", IO.Path.DirectorySeparatorChar & IO.Path.DirectorySeparatorChar, IO.Path.DirectorySeparatorChar)
            ' The folder is named from the current time, so separate backups each get their own
            ' working folder.
            sWorkingFolder = IO.Path.GetTempPath & "Renverex\SYTAREL\" & SytarelMain.oNeedle.GetSerialisedString(Now)
            IO.Directory.CreateDirectory(sWorkingFolder)
            '------------------
            ReDim VersionFile(0) : VersionFile(0) = 1
            SytarelMain.oNeedle.ByteArrayToFile(VersionFile, sWorkingFolder & IO.Path.DirectorySeparatorChar & "VerIns.dat")
            '-----------------------------------------------------------------------------------

            '-----------------------------------------------------------------------------------
            'Build the Status Bar
            '-----------------------------------------------------------------------------------
            If bNetworkName Then
                ' The collapse above also turns a UNC prefix \\ into \, so one backslash is put
                ' back. For example, \\srv\s\x.gbf becomes \srv\s\x.gbf, then \\srv\s\x.gbf again.
                TempName = "\" & TempName
                ZipName = "\" & ZipName
            End If

            StatusBarData = New GenericStatusBarData(SytarelMain.oAgora.Translate("@BACKUP_INPROG"))

            Dim Label As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Label))
            Dim Bar As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Bar))

            frmStatus = New GenericStatusBar
            frmStatus.AddStatusBarData(StatusBarData)
            ' Handing the status form to GEM lets its own persist step report through the same
            ' window.
            Connection.GEM.Active.frmStatus = frmStatus

            Dim oXMLW As XmlTextWriter = Nothing ' - make sure it gets closed in the case of an error - to enable the file to be deleted
            Try

                ' The document is written as UTF-16 inside the working folder, not at the user's
                ' path, so it ends up in the archive with the marker file.
                oXMLW = New XmlTextWriter(sWorkingFolder & IO.Path.DirectorySeparatorChar & "Backup.xml", System.Text.Encoding.Unicode)
                oXMLW.WriteStartDocument()
                oXMLW.Formatting = Formatting.Indented
                oXMLW.WriteComment("SYTAREL Backup file")

                oXMLW.WriteStartElement("Backup")
                oXMLW.WriteAttributeString("BackupVersion", SytarelMain.BackupVersionCurrentlySupported.ToString)
                oXMLW.WriteAttributeString("VisionVersion", SytarelMain.oAgora.Direct.System.AssemblyDetailsGet.Version)
                ' The timestamp comes from the connection, not the local clock, as a 14-digit
                ' yyyyMMddHHmmss string.
                oXMLW.WriteAttributeString("GenerationDate", Connection.GetDateTime.ToString("yyyyMMddHHmmss"))
                oXMLW.WriteAttributeString("ProductCode", Connection.FentenoProductCode)
                oXMLW.WriteAttributeString("DatabaseType", CStr(SytarelMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine()))

                ' Matches the number of DataProcessHelper calls below: 13 before
                ' ConnectionPrimarySet and 10 after it. Each call adds one step.
                Bar.Maximum = 23
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.System)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.Profile)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.Budget)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.BudgetGroup)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.BudgetFile)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.BudgetWorkbook)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.FileStatus)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.BudgetSetupFile)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.Contact)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.User)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.BudgetUser)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.ProfileExtend)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.GEM)

                ' The ten handlers after this call run only once it has returned. ConnectionFix
                ' runs only after the document is complete, so an exception in any handler skips
                ' both.
                SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()

                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.Auditing)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.WorkbookTransferValues)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.Notes)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.UserDefinedFields)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.UserDefinedFieldsValues)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.UserDefinedFieldsFentenoItemMap)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.StoredFile)
                DataProcessHelper(Label, Bar, oXMLW, sWorkingFolder, Connection.Database.TableHandlers.Templates)

                ' Closes the Backup root element opened above; every handler's output sits inside
                ' it.
                oXMLW.WriteEndElement()
                oXMLW.WriteEndDocument()

                SytarelMain.oAgora.Fenteno.ConnectionFix(Connection.Object)

            Catch UAex As UnauthorizedAccessException
                ErrorMessage = UAex.Message
                GoTo HandlerError
            Catch IOex As System.IO.IOException
                ErrorMessage = IOex.Message
                GoTo HandlerError
            Catch ex As Exception
                ErrorMessage = ex.Message
                GoTo HandlerError
            End Try

            'Release the file handle
            If oXMLW Is Nothing Then
            Else
                Try
                    oXMLW.Close()
                Catch UAex As UnauthorizedAccessException
                    ErrorMessage = UAex.Message
                    GoTo HandlerError
                Catch IOex As System.IO.IOException
                    ErrorMessage = IOex.Message
                    GoTo HandlerError
                Catch ex As Exception
                    ErrorMessage = ex.Message
                    GoTo HandlerError
                End Try
            End If

            '-----------------------------------------------------------------------------------
            'Compress
            '-----------------------------------------------------------------------------------
            frmStatus.Close()
            StatusBarData = Nothing

            If Not ShouldCompress Then Return False
            Dim oZipOut As Xceed.Zip.ZipArchive
            Dim oWriteFile As Xceed.FileSystem.DiskFile
            Dim oReadFolder As Xceed.FileSystem.DiskFolder
            Try
                ' File.Delete does not throw when the file is absent, so an existing backup with
                ' this name is replaced and a new one is simply created.
                IO.File.Delete(ZipName)
                oWriteFile = New Xceed.FileSystem.DiskFile(ZipName)
                oZipOut = New Xceed.Zip.ZipArchive(oWriteFile)

                oZipOut.DefaultEncryptionPassword = "<ZIP_PASSWORD>"

                oReadFolder = New Xceed.FileSystem.DiskFolder(sWorkingFolder)
                ' The archive is written from the files moved out of the working folder.
                oReadFolder.MoveFilesTo(oZipOut, True, True)
            Catch IOex As IO.IOException
                ErrorMessage = IOex.Message
                GoTo HandlerError
            Catch ex As Exception
                ErrorMessage = ex.Message
                GoTo HandlerError
            End Try
            ' Deletes without the recursive flag, which relies on the move above having emptied
            ' the folder.
            IO.Directory.Delete(sWorkingFolder)

            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Information, Nothing)

            Return True

' Reached only through GoTo from the catch blocks. The writer is closed again, with errors
' ignored, so that the recursive delete can remove Backup.xml.
HandlerError:
            If ErrorMessage <> "" Then
                frmStatus.Close()
                StatusBarData = Nothing
                SytarelMain.SafeMessage(ErrorMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
                ' When the message is empty the function still returns its default value, False.
                DataProcess = False
            End If
            Try
                oXMLW.Close()
            Catch ex As Exception
            End Try
            Try
                IO.Directory.Delete(sWorkingFolder, True)
            Catch ex As Exception
            End Try

        Finally

            ' Removes all system messages through the handler, including the in-progress message
            ' added at the start.
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()

        End Try

    End Function

    ''' <summary>
    ''' Shows the handler's name and advances the bar before persisting, so the label names the
    ''' table being written while it runs. Showing the status form on every call is harmless once it
    ''' is visible.
    ''' </summary>
    Private Sub DataProcessHelper(ByVal Label As GenericStatusBarDataItem, ByVal Bar As GenericStatusBarDataItem, ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String, ByVal o As IBackupAndRestoreable)

        Label.Text = o.BackupAndRestoreName
        Bar.Value += 1
        frmStatus.Show()
        o.Persist(Writer, WorkingFolder)

    End Sub

End Class

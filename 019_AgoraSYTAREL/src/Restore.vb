' This dialog restores one tree connection's database from a .gbf backup archive. The user picks
' or types a file name, and validation checks that it is a rooted, normalised path to an existing
' file, appending .gbf when the extension differs. On OK, DataProcess unpacks the archive into a
' temporary folder and picks the XML file to read. It then wipes the tables inside a transaction
' and streams the XML, handing each recognised element to the matching table handler's Restore. It
' commits only when the reader finished without an exception and no handler failed. The last file
' name is kept in _DefaultValues and is written to client settings, with the window metrics, only
' after a successful restore.
Imports System.ComponentModel
Imports Agora.Needle
Imports System.Xml

Partial Public Class Restore
  Inherits System.Windows.Forms.Form

#Region "Class Level Declarations"

  ''' <summary>
  ''' The dialog for one product connection of the tree.
  ''' </summary>
  Public Sub New(ByVal ConnectionIndex As Integer)
      InitializeComponent()
      ' The index is kept rather than the connection object, because the Connection property looks
      ' the item up again on every access.
      _ConnectionIndex = ConnectionIndex
  End Sub

  ''' <summary>
  ''' Index into SytarelMain.ConnectionData. Every use of Connection resolves through it.
  ''' </summary>
  Private _ConnectionIndex As Integer
  ''' <summary>
  ''' Handed to both LoadToForm at start-up and SaveFromForm after a successful restore.
  ''' </summary>
  Private _WindowMetrics As Agora.Needle.WindowMetricDetail
  Private ErrorProvider As New ErrorProvider
  ''' <summary>
  ''' After RestoreDefaultValues this list holds exactly one entry, the file name. InitialiseForm
  ''' reads index 0 and TextChanged overwrites it.
  ''' </summary>
  Private _DefaultValues As New ArrayList
  ''' <summary>
  ''' Built in DataProcess for the progress window and set back to Nothing once the XML has been
  ''' read.
  ''' </summary>
  Private StatusBarData As Agora.Needle.GenericStatusBarData
  Private frmStatus As Agora.Needle.GenericStatusBar

  ''' <summary>
  ''' GetForm replaces this with a fresh dialog on every call, and Form_Closed clears it.
  ''' </summary>
  Private Shared _Instance As Restore

  Private _IsAborting As Boolean

#End Region

#Region "Form Properties and Methods"

  ''' <summary>
  ''' A new dialog is created on every call. Any instance held from an earlier call is simply
  ''' overwritten in _Instance.
  ''' </summary>
  Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As Restore

    _Instance = New Restore(ConnectionIndex)
    Return _Instance

  End Function

  ''' <summary>
  ''' Closing through Me.Close means Form_Closed still runs, so the controller is told even when the
  ''' dialog is aborted from outside.
  ''' </summary>
  Public Sub Abort()

    _IsAborting = True
    Me.Close()

  End Sub

  ''' <summary>
  ''' Runs for Cancel, for a successful OK and for Abort alike. It reports the close to the
  ''' connection's Restore controller, drops the shared reference and disposes the form.
  ''' </summary>
  Private Sub Form_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    Connection.FormControllers.Restore.FormClosed()
    _Instance = Nothing
    Me.Dispose()

  End Sub

  ''' <summary>
  ''' Read fresh from SytarelMain.ConnectionData each time, so the dialog always works on whatever
  ''' item currently sits at _ConnectionIndex.
  ''' </summary>
  Private ReadOnly Property Connection() As TreeItemConnection
    Get
      Return SytarelMain.ConnectionData(_ConnectionIndex)
    End Get
  End Property

#End Region

#Region "Form Life-Cycle Methods"

  Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' InitialiseForm must run first: it fills the file name box and applies window metrics before
    ' Synchronise sets the icon and caption.
    InitialiseForm()
    Synchronise()

  End Sub

  Private Sub InitialiseForm()

    SytarelMain.oAgora.FormTranslate(Me)
    InitialiseErrorProvider()
    ' This must come before the next line. Assigning txtFileName.Text raises TextChanged, which
    ' writes _DefaultValues(0), and that entry has to exist by then.
    RestoreDefaultValues()
    Me.txtFileName.Text = CType(_DefaultValues.Item(0), String)
    SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

  End Sub

  Private Sub Synchronise()

    Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Restore", IconManager.IconStyle.Size24x24)
    ' The caption is the translated label followed by the connection's text in square brackets.
    Me.Text = SytarelMain.oAgora.Translate("@FILENAME") & " [" & Me.Connection.Text & "]"

  End Sub

  ''' <summary>
  ''' Outside the maximised state the height is pinned to MinimumSize.Height, so the user can only
  ''' resize the width.
  ''' </summary>
  Private Sub Form_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    If Me.WindowState <> System.Windows.Forms.FormWindowState.Maximized Then

      If Me.Height <> Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height

    End If

  End Sub

  Private Sub cmdAssistFileName_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles cmdAssistFileName.Click

    Dim ofdAssistant As New OpenFileDialog

    With ofdAssistant

      ' The filter comes from a translation template filled with a description key and the gbf
      ' extension.
      .Filter = SytarelMain.oAgora.Translate("@FILE_FILTER1", New String() {"@FILE_BACKUP", "gbf"})
      .Multiselect = False
      .RestoreDirectory = True
      .CheckFileExists = True
      .AddExtension = True
      ' The picker opens on the current text so an earlier choice is preselected.
      .FileName = Me.txtFileName.Text

      If .ShowDialog = Windows.Forms.DialogResult.OK Then

        ' A chosen file without a .gbf extension (case-insensitive) is silently ignored and the
        ' text box keeps its old value.
        If Not System.IO.Path.HasExtension(.FileName) Then Exit Sub

        If Not System.IO.Path.GetExtension(.FileName).ToUpper = ".GBF" Then Exit Sub

        Me.txtFileName.Text = .FileName
        ' Validating at once refreshes the error icon without waiting for focus to leave the box.
        ValidateFileName()

      End If

    End With

  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    Me.Close()

  End Sub

  Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

    ' ValidateForm first sets the error provider state, then ValidateFormForContinue's result
    ' decides whether to go on.
    ValidateForm()

    If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, _
                                                           Me.ErrorProvider, _
                                                           SytarelMain.ProjectDisplayName, False, True) Then Exit Sub

    If Not DataProcess() Then

      ' Called again after a failed restore so that an error DataProcess placed on the file name
      ' box, such as a corrupt archive, gets reported. The dialog stays open.
      SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, _
                                                             Me.ErrorProvider, _
                                                             SytarelMain.ProjectDisplayName, False, True)
      Exit Sub

    End If

    ' Defaults and window metrics are saved only on success, so a failed attempt does not
    ' overwrite the stored file name.
    PersistDefaultValues()
    SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
    Me.Close()

  End Sub

#End Region

#Region "Error Provider Methods & Events"

  Private Sub InitialiseErrorProvider()

    With Me.ErrorProvider

      .BlinkStyle = ErrorBlinkStyle.NeverBlink
      .SetIconAlignment(Me.txtFileName, ErrorIconAlignment.MiddleRight)
      ' A negative padding of 18 pulls the icon left from the box's right edge, so it sits over
      ' the end of the text box.
      .SetIconPadding(Me.txtFileName, -18)

    End With

  End Sub

  ''' <summary>
  ''' e.Cancel is never set, so focus can always leave the box. The outcome shows only through the
  ''' error provider.
  ''' </summary>
  Private Sub txtFileName_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtFileName.Validating
    ValidateFileName()
  End Sub

#End Region

#Region "Form Level Validation"

  Private Sub ValidateForm()

    ValidateFileName()

  End Sub

  ''' <summary>
  ''' An earlier check failing returns at once and leaves the error provider as that check left it.
  ''' The error is cleared only when every check passes.
  ''' </summary>
  Private Sub ValidateFileName()

    Try

      If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(Me.txtFileName, _
                                                              Me.lblFileName.Text, _
                                                              Me.ErrorProvider) Then Exit Sub

      If Not Me.txtFileName.Text = "" Then

        ' For example, "C:\Data\plan" becomes "C:\Data\plan.gbf" and "C:\Data\plan.bak" becomes
        ' "C:\Data\plan.bak.gbf". Changing Text raises TextChanged, so the stored default follows.
        If Not System.IO.Path.GetExtension(Me.txtFileName.Text).ToUpper = ".GBF" Then
          Me.txtFileName.Text = Me.txtFileName.Text & ".gbf"
        End If

        Dim blnValid As Boolean = False

        Try

          ' The directory, one separator and the file name are rebuilt and compared with
          ' GetFullPath. Only a rooted, already normalised path matches. "backup.gbf" gives
          ' "\backup.gbf" against a path under the current directory, and "C:\a\..\b.gbf" stays as
          ' typed while GetFullPath gives "C:\b.gbf", so both are rejected.
          Dim strFilepath As String = System.IO.Path.GetDirectoryName(Me.txtFileName.Text)

          If Not strFilepath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            strFilepath = strFilepath & System.IO.Path.DirectorySeparatorChar
          End If

          strFilepath &= System.IO.Path.GetFileName(Me.txtFileName.Text)

          If System.IO.Path.GetFullPath(Me.txtFileName.Text) <> strFilepath Then Exit Try
          ' Even a well-formed path fails here unless the file is actually on disk.
          If Not System.IO.File.Exists(Me.txtFileName.Text) Then Exit Try

          blnValid = True

        Catch exError As Exception

        End Try

        If Not blnValid Then

          Me.ErrorProvider.SetError(Me.txtFileName, _
                                    SytarelMain.oAgora.Translate("@INVALID_GEN", _
                                                             New String() {"@FILENAME", _
                                                                           Me.txtFileName.Text}))
          Exit Sub

        End If


      End If

      Me.ErrorProvider.SetError(Me.txtFileName, "")

    Catch exError As Exception

      ' Unexpected failures show the same invalid file name text with the exception message on a
      ' new line.
      Me.ErrorProvider.SetError(Me.txtFileName, _
                                SytarelMain.oAgora.Translate("@INVALID_GEN", _
                                                         New String() {"@FILENAME", _
                                                                       Me.txtFileName.Text}) & vbNewLine & exError.Message)

    End Try


  End Sub

#End Region

#Region "Standard Form Events"

  Private Sub RestoreDefaultValues()

    Dim strDefaults As String
    ' The setting key is "wmBackupDefaults" plus the connection's AlchemyConnectionIndex, so each
    ' connection remembers its own file name.
    strDefaults = SytarelMain.oAgora.Client.GetValue("SYTAREL", "wmBackupDefaults" & Me.Connection.AlchemyConnectionIndex.ToString)

    If strDefaults = "" Then

    Else
      Try

        Dim strArray() As String

        ' Only the first line-feed-separated part is kept. A stored "C:\b.gbf" followed by a line
        ' feed and more text yields "C:\b.gbf".
        strArray = strDefaults.Split(vbLf)
        _DefaultValues.Add(strArray(0))

      Catch

      End Try

    End If

    ' The list starts empty and gains at most one entry above, so this pads it to exactly one. An
    ' empty setting yields a single "".
    Do While _DefaultValues.Count <> 1
      _DefaultValues.Add("")
    Loop

  End Sub

  Private Sub PersistDefaultValues()

    Dim StringBuilder As New System.Text.StringBuilder

    For intCount As Integer = 0 To _DefaultValues.Count - 1
      ' The entries are joined with no separator. With the single entry, the stored value is just
      ' the file name, which RestoreDefaultValues reads back as the first line.
      StringBuilder.Append(CType(_DefaultValues.Item(intCount), String))
    Next

    Try

      SytarelMain.oAgora.Client.SetValue("SYTAREL", "wmBackupDefaults" & Me.Connection.AlchemyConnectionIndex.ToString, StringBuilder.ToString)

    Catch exError As Exception

      ' A failure to save is only logged as a diagnostic. The restore has already succeeded by
      ' this point.
      SytarelMain.oNeedle.Debug.Diagnostic(exError.Message)

    End Try

  End Sub

  Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
    ' Runs for typing and for programmatic changes from the picker and ValidateFileName, so index
    ' 0 always mirrors the box.
    _DefaultValues(0) = Me.txtFileName.Text
  End Sub

#End Region

#Region "Data Process"

  ''' <summary>
  ''' Works in two phases. The first phase only unpacks the archive; any failure there marks the
  ''' file as corrupt and returns False before the database is touched. The second phase wipes and
  ''' reloads the tables under a transaction, with a Finally block that always cleans up.
  ''' </summary>
  Private Function DataProcess() As Boolean


    Dim blnResult As Boolean = True
    Dim strPath As String = ""
    Dim strZipFilePath As String
    Dim strTempDir As String

    Try

      ' Collapsing doubled separators would also shrink a UNC prefix, so the lost backslash is put
      ' back below. "\\srv\share\x.gbf" becomes "\srv\share\x.gbf" after Replace and
      ' "\\srv\share\x.gbf" again after the prefix.
      Dim blnRemoteNetworkPath As Boolean = Me.txtFileName.Text.StartsWith("\\")

      strZipFilePath = Replace(System.IO.Path.GetDirectoryName(Me.txtFileName.Text) & _
                                System.IO.Path.DirectorySeparatorChar & _
                                System.IO.Path.GetFileNameWithoutExtension(Me.txtFileName.Text) & ".gbf", _
                               System.IO.Path.DirectorySeparatorChar & _
                                System.IO.Path.DirectorySeparatorChar, _
                                System.IO.Path.DirectorySeparatorChar)

      If blnRemoteNetworkPath Then strZipFilePath = "\" & strZipFilePath

      ' A serialised timestamp of Now under the system temp path gives each run its own extraction
      ' folder.
      strTempDir = System.IO.Path.GetTempPath() & "Renverex\SYTAREL\" & SytarelMain.oNeedle.GetSerialisedString(Now)
      Dim zFile As New Xceed.Zip.ZipArchive(New Xceed.FileSystem.DiskFile(strZipFilePath))
      zFile.DefaultDecryptionPassword = "<backup-decryption-password>"
      zFile.CopyFilesTo(New Xceed.FileSystem.DiskFolder(strTempDir), True, True)

      Dim blnSingleFile As Boolean = False

      ' When the archive holds exactly one file, counted recursively, that file is read whatever
      ' its name. Otherwise a top-level "Backup.xml" in the temp folder is expected.
      If zFile.GetFiles(True).Length = 1 Then

        Dim zF As Xceed.FileSystem.AbstractFile = Nothing

        For Each zF In zFile.GetFiles(True)

          strPath = strTempDir & System.IO.Path.DirectorySeparatorChar & zF.Name

          blnSingleFile = True

          Exit For

        Next

      Else

        strPath = strTempDir & System.IO.Path.DirectorySeparatorChar & "Backup.xml"

      End If

    Catch exError As Exception

      Me.ErrorProvider.SetError(Me.txtFileName, SytarelMain.oAgora.Translate("@CURRUPT_FILE"))
      Return False

    End Try

    Try

      Dim intBackupMode As Integer
      Dim blnRestoreFailed As Boolean

      SytarelMain.oAgora.Debug.Log("SYTAREL Restore Start")

      ' The Restore controller is passed to CloseAll. This runs before the progress flag and
      ' system message are set, and before the tables are wiped.
      Connection.FormControllers.CloseAll(Connection.FormControllers.Restore)

      Connection.IsRestoreInProgress = True
      Dim objMessage As New VbmSystemMessageItem(VbmSystemMessageStyle.RestoreInProgress)
      ' Both the progress flag and this system message are undone in the Finally block, whatever
      ' the outcome.
      Connection.Database.TableHandlers.SystemMessage.Add(objMessage)

      ' The wipe runs inside the transaction, so a failed wipe is rolled back before returning.
      ' The Finally block still clears the progress flag and the system messages.
      SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
      SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

      If Not Connection.Database.WipeTables(True) Then

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

      End If

      StatusBarData = New Agora.Needle.GenericStatusBarData(SytarelMain.oAgora.Translate("@RESTORE_INPROG"))

      With StatusBarData

        ' The message item shows the name of the current XML element, and the progress item counts
        ' recognised elements.
        Dim objStatusItemMessage As Agora.Needle.GenericStatusBarDataItem = .AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Message))
        Dim objStatusItemProgress As Agora.Needle.GenericStatusBarDataItem = .AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))

        frmStatus = New Agora.Needle.GenericStatusBar
        frmStatus.AddStatusBarData(StatusBarData)
        Connection.GEM.Active.frmStatus = frmStatus
        SytarelMain.MessageCollector = New MessageCollector
        SytarelMain.MessageCollector.AddCounter("WarningCount")

        Connection.GEM.InitialiseRestore()
        SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()

        With objStatusItemProgress

          ' 23 is the number of table cases in the Select below, GEM included.
          .Maximum = 23
          'set this number to the number of tables dealt with below

        End With

        Dim strFentenoCode As String = ""

        Dim xmlReader As XmlTextReader = New XmlTextReader(strPath)
        ' Clearing the resolver stops the reader from fetching external resources that the backup
        ' document refers to.
        xmlReader.XmlResolver = Nothing

        Try

          While xmlReader.Read()

            Select Case xmlReader.NodeType

              Case XmlNodeType.Element

                objStatusItemMessage.Text = xmlReader.Name
                ' Each element adds one step here, and Case Else takes it back, so only recognised
                ' elements move the bar.
                objStatusItemProgress.Value += 1
                frmStatus.Show()
                Select Case xmlReader.Name

                  Case "Backup"

                    ' Attributes are read by position: index 0 is the backup version and index 3
                    ' the product code. A version or product mismatch only adds a warning and
                    ' bumps WarningCount; the restore continues.
                    intBackupMode = CType(xmlReader.GetAttribute(0), Integer)

                    If intBackupMode <> SytarelMain.BackupVersionCurrentlySupported Then
                      SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@BACKUP_WRNOLD"))
                      SytarelMain.MessageCollector.FindCounter("WarningCount").Value += 1
                    End If

                    strFentenoCode = xmlReader.GetAttribute(3)

                    If strFentenoCode <> Connection.FentenoCode Then
                      SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@BACKUP_WRNPRDD", New String() {strFentenoCode}))
                      SytarelMain.MessageCollector.FindCounter("WarningCount").Value += 1
                    End If

                  ' These cases are runtime values, so VB compares them in order and the first
                  ' matching name wins. Each handler receives the reader positioned on its
                  ' element, the backup mode from the Backup element and the temp folder holding
                  ' the extracted files.
                  Case Connection.Database.TableHandlers.System.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.System.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      ' The first handler that returns False stops reading. The rollback happens
                      ' after the reader is closed.
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.Profile.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.Profile.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.Budget.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.Budget.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.BudgetGroup.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.BudgetGroup.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.BudgetFile.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.BudgetFile.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.BudgetWorkbook.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.BudgetWorkbook.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.FileStatus.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.FileStatus.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.BudgetSetupFile.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.BudgetSetupFile.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.Contact.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.Contact.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.User.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.User.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.BudgetUser.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.BudgetUser.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.ProfileExtend.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.ProfileExtend.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.GEM.BackupAndRestoreName
                    ' RestoreProduct gets the product code taken from the Backup element. It is
                    ' still empty if that element has not been read yet.
                    Connection.GEM.RestoreProduct = strFentenoCode
                    If Not Connection.GEM.Restore(xmlReader, intBackupMode, strTempDir) Then
                      ' The primary connection is selected again after the GEM restore on both
                      ' branches, as it is after InitialiseRestore.
                      SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                      blnRestoreFailed = True
                      Exit While
                    Else
                      SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                    End If


                  Case Connection.Database.TableHandlers.Auditing.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.Auditing.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.WorkbookTransferValues.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.WorkbookTransferValues.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.Notes.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.Notes.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.UserDefinedFields.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.UserDefinedFields.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.UserDefinedFieldsValues.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.UserDefinedFieldsValues.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.UserDefinedFieldsFentenoItemMap.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.UserDefinedFieldsFentenoItemMap.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.StoredFile.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.StoredFile.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If
                  Case Connection.Database.TableHandlers.Templates.BackupAndRestoreName
                    If Not Connection.Database.TableHandlers.Templates.Restore(xmlReader, intBackupMode, strTempDir) Then
                      blnRestoreFailed = True
                      Exit While
                    End If

                  ' Names no case matches, including child elements the loop reaches itself, undo
                  ' their progress step.
                  Case Else

                    With objStatusItemProgress
                      .Value -= 1
                    End With

                End Select

            End Select

          End While

        Catch exError As Exception

          ' An exception while reading is only logged as a warning. blnResult False then sends the
          ' code down the rollback path with the failure message.
          SytarelMain.oAgora.Debug.Warning(exError.Message)
          blnResult = False

        End Try

        xmlReader.Close()
        frmStatus.Close()

        StatusBarData = Nothing

      End With

      Try

        ' The XML file is deleted separately from the folder clean-up in Finally. A failed delete
        ' is only logged.
        System.IO.File.Delete(strPath)

      Catch exError As Exception

        SytarelMain.oNeedle.Debug.Diagnostic(exError.Message)

      End Try

      ' There are three outcomes: a reader exception rolls back with a failure message, a handler
      ' failure rolls back with an abort message, and a clean run commits.
      If blnResult Then

        If blnRestoreFailed Then

          ' The GEM work is rolled back before the primary connection's transaction, mirroring the
          ' commit order below.
          Connection.GEM.Active.ProcessCompleteRollback()
          SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
          SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
          SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Nothing)
          Return False

        Else

          Connection.GEM.Active.ProcessCompleteCommit()
          SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
          SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
          ' After the commit, the connection's filter is re-evaluated and the connection is reset.
          Connection.Filter.Evaluate()
          Connection.Reset(False)

          ' The warning report appears only when at least one warning was counted. A blank line
          ' and a translated count line follow the collected messages, and the report's window
          ' metrics are keyed per connection.
          If SytarelMain.MessageCollector.FindCounter("WarningCount").Value <> 0 Then
            SytarelMain.MessageCollector.AddMessage("")
            SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WARN_NUMREP", New String() {SytarelMain.MessageCollector.FindCounter("WarningCount").Value.ToString}))
            Dim wmMessageReport As New WindowMetricDetail("SYTAREL", "wmRestoreReport" & Connection.AlchemyConnectionIndex.ToString)
            SytarelMain.MessageCollector.Report(SytarelMain.oAgora.Translate("@RESTORE_REPORT"), wmMessageReport, AddressOf HelpClick)
          End If
          SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Information, Nothing)
          ' ConnectionFix runs only on the success path, after the user has dismissed the finished
          ' message.
          SytarelMain.oAgora.Fenteno.ConnectionFix(Connection.Object)
          Return True
        End If

      Else

        Connection.GEM.Active.ProcessCompleteRollback()
        SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_FAIL"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
        Return False

      End If

    Finally

      ' Runs on every exit from the second phase, including the early return after a failed wipe.
      ' It removes the extraction folder, resets any pending cut by recolouring the cut node black
      ' and clearing the cut fields, deletes all system messages and clears the progress flag.
      If strTempDir <> "" AndAlso System.IO.Directory.Exists(strTempDir) Then System.IO.Directory.Delete(strTempDir, True)
      If Not SytarelMain.CutConsoleTreeItem Is Nothing Then If Not SytarelMain.CutConsoleTreeItem.Extender Is Nothing Then CType(SytarelMain.CutConsoleTreeItem.Extender, System.Windows.Forms.TreeNode).ForeColor = Drawing.Color.Black
      SytarelMain.CutObject = Nothing
      SytarelMain.CutConsoleTreeItem = Nothing
      SytarelMain.CutConnectionIndex = -1

      Connection.Database.TableHandlers.SystemMessage.DeleteAll()

      Connection.GEM.Active.frmStatus = Nothing
      Connection.IsRestoreInProgress = False
      SytarelMain.oAgora.Debug.Log("SYTAREL Restore Finish")
      GC.Collect()

    End Try

  End Function

  ''' <summary>
  ''' Passed as the help callback of the warning report and opens the restore help topic.
  ''' </summary>
  Private Sub HelpClick(ByVal sender As Object, ByVal e As EventArgs)

    SytarelMain.oAgora.HelpDisplay("SYTAREL:Restore")

  End Sub


#End Region

End Class

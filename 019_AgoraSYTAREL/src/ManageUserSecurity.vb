' Manages the security permissions of product users for one tree connection. The form loads the
' user list from the engine, tags each row with the user's stored permission mask and a conflict
' flag, and shows the combined masks of the selected rows in the settings panel. When the
' selection changes, the form closes or Apply is clicked, the panel's masks are checked for
' dependent permissions and written to every selected user. After that the list is rebuilt and the
' selection is restored. The splitter and column widths are saved per connection index between
' sessions.
Option Strict On
Option Explicit On

Imports Agora.Needle
Imports Agora.Engine

Partial Public Class ManageUserSecurity
    Inherits System.Windows.Forms.Form

    '=========================================================================
    ' SHARED METHODS
    '=========================================================================
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As ManageUserSecurity
        ' Builds a new form on every call and overwrites the shared reference; Form_Closed clears
        ' it again.
        _Instance = New ManageUserSecurity(ConnectionIndex)
        Return _Instance
    End Function

    '=========================================================================
    ' METHODS
    '=========================================================================
    Public Sub Abort()
        ' The flag makes ManageUserSecurity_FormClosing skip the unsaved-changes prompt, so an
        ' abort never writes permissions.
        _IsAborting = True
        Me.Close()
    End Sub

    '=========================================================================
    ' EVENTS
    '=========================================================================
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Layout is saved here, before Dispose, while the splitter and list columns still hold
        ' their values. Then the controller is notified and the shared instance is released.
        Me.Finish()
        Connection.FormControllers.UserSecurityManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

#Region "   PRIVATE"

    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Every later data access goes through this index (see Connection), so it must be set
        ' before the form loads.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer
    Private _WindowMetrics As WindowMetricDetail

    Private Shared _Instance As ManageUserSecurity
    Private _IsAborting As Boolean
    ''' <summary>
    ''' Panel masks captured when the selection last changed; SaveChangesCheck compares the current
    ''' panel against them to detect unsaved edits.
    ''' </summary>
    Private LastPermission As SecurityPermission

    ''' <summary>
    ''' Rows selected when the panel was last loaded; ApplyPermissions writes to these rows, not to
    ''' the live selection.
    ''' </summary>
    Private LastSelectedUsers As List(Of ListViewItem)
    ''' <summary>
    ''' True while SynchroniseUsers rebuilds the list, so the selection events it raises do not
    ''' trigger a save prompt.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    Private _UserList As List(Of csDtoUserItem)

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Looked up on each access rather than cached, so it always reflects the current entry
            ' in ConnectionData for this index.
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub Finish()
        Me.PersistDefaultValues()
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' If the display cannot be brought up to date, the form closes through Abort, which skips
        ' the save prompt. Otherwise a normal close lets FormClosing offer to save.
        If Not Connection.EnsureDisplayIsUpToDate() Then
            Me.Abort()
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        oAgora.HelpDisplay("SYTAREL:UsersManager")
    End Sub

    Private Sub ManageUserSecurity_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Any close except an abort first offers to apply edited permissions to the previously
        ' selected users.
        If Not Me._IsAborting Then Me.SaveChangesCheck()
    End Sub

    Private Sub ManageUserSecurity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Once the list is populated, focus goes to it so keyboard selection works at once.
        Me.InitialiseForm()
        lvUsers.Focus()
    End Sub

    Private Sub InitialiseForm()
        ' Translation runs first, before any text is built. The user list is loaded before the
        ' stored column widths are applied, and window metrics are applied last.
        oAgora.FormTranslate(Me)
        Me.InitialiseUsers()
        Me.RestoreDefaultValues()

        ' Apply-to-all always starts unchecked, whatever state it was left in.
        Me.chkApplyToAll.Checked = False

        Me.Synchronise()
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub

    Private Sub Synchronise()
        Me.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Manage Users")
        Me.Text = oAgora.Translate("@BGT_USERS") & " [" & Me.Connection.Text & "]"
    End Sub

    Private Sub InitialiseUsers()
        Try
            ' A failure while fetching or listing is only logged, and the status form is closed on
            ' both paths; the list then stays as it was.
            oConsole.StatusForm.Message = oAgora.Translate("@USER_RETREIVE")
            Me._UserList = oAgora.User.ListGet(csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_ACCESS)
            Me.SynchroniseUsers()
        Catch ex As System.Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try
        oConsole.StatusForm.Close()
    End Sub

    Private Sub SynchroniseUsers()
        Try
            ' Set before Items.Clear, because clearing and reselecting raise SelectedIndexChanged;
            ' the Finally block resets it even if loading throws.
            Me._IsIgnoreEvents = True
            oConsole.StatusForm.Message = oAgora.Translate("@USER_RETRPERM")
            Dim BudgetUser As VbmBudgetUser = Nothing
            Dim lvItem As ListViewItem
            Dim User As VbmUser
            Dim UserDetail As UserDetail
            Dim Item As csDtoUserItem
            Dim Index As Integer
            With Me.lvUsers
                .Items.Clear() ' Repopulate the list from scratch
                .ShowItemToolTips = True
                For Index = 0 To _UserList.Count - 1
                    Item = _UserList(Index)
                    lvItem = .Items.Add(Item.Code)
                    lvItem.SubItems.Add(Item.Description)
                    lvItem.SubItems.Add(Item.Profile.Code)

                    ' Each engine user is matched to a database record by code and licensee
                    ' number. When none is found, the row gets no Tag, no state icon and no
                    ' tooltip, and is later read as a UserDetail with mask 0 and no conflict.
                    User = Me.Connection.Database.TableHandlers.User.FindByNameAndSiteId(Item.Code, oAgora.Direct.System.SerialisationDetailsGet().LicenseeNo)
                    If Not User Is Nothing Then
                        UserDetail = New UserDetail(User.Permissions, Me.Connection.Database.TableHandlers.BudgetUser.IsUserPermissionsConflict(User.UserId, User.Permissions, ""))
                        lvItem.Tag = UserDetail
                        If UserDetail.HasConflictingPermissions Then
                            ' State image 0 marks a user whose stored permissions conflict, and
                            ' image 1 marks one without a conflict.
                            lvItem.StateImageIndex = 0
                            lvItem.ToolTipText = oAgora.Translate("@USER_CONFLICT4")
                        Else
                            lvItem.StateImageIndex = 1
                            lvItem.ToolTipText = oAgora.Translate("@USER_ADDALREDY")
                        End If
                    End If
                Next
                ' Selecting the first row raises SelectedIndexChanged, which loads that user's
                ' mask into the panel.
                If .Items.Count > 0 Then .Items(0).Selected = True
            End With
            oConsole.StatusForm.Close()
        Finally
            Me._IsIgnoreEvents = False
        End Try
    End Sub

    Private Sub lvUsers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsers.Resize
        ' The third column takes the width the first two leave, less 22 pixels. For example, a
        ' 500-wide list with columns of 100 and 150 gives 500 - 100 - 150 - 22 = 228.
        lvUsers.Columns(2).Width = lvUsers.Width - lvUsers.Columns(0).Width - lvUsers.Columns(1).Width - 22
    End Sub

    Private Sub RestoreDefaultValues()
        ' The key ends in the connection's index, so each connection keeps its own layout.
        Dim DefaultString As String = oAgora.Client.GetValue("SYTAREL", "wmManageUsersDefaults" & Me.Connection.AlchemyConnectionIndex.ToString)
        Dim DefaultValues() As String
        If DefaultString = "" Then
            Exit Sub
        Else
            Try
                ' PersistDefaultValues writes four values, each followed by a line feed, so the
                ' split gives five parts with an empty last one. Only the first four are read.
                DefaultValues = DefaultString.Split(ControlChars.Lf)
                Me.splVertical.SplitPosition = CInt(DefaultValues(0))
                Me.lvUsers.Columns(0).Width = CInt(DefaultValues(1))
                Me.lvUsers.Columns(1).Width = CInt(DefaultValues(2))
                Me.lvUsers.Columns(2).Width = CInt(DefaultValues(3))
            Catch
                ' Ignore any parameter errors - just accepts the defaults
            End Try
        End If
    End Sub

    Private Sub PersistDefaultValues()
        Dim Builder As New System.Text.StringBuilder
        ' The order here (splitter, then columns 0, 1 and 2) must match the indexes read back in
        ' RestoreDefaultValues.
        Builder.Append(Me.splVertical.SplitPosition.ToString)
        Builder.Append(ControlChars.Lf)
        Builder.Append(Me.lvUsers.Columns(0).Width.ToString)
        Builder.Append(ControlChars.Lf)
        Builder.Append(Me.lvUsers.Columns(1).Width.ToString)
        Builder.Append(ControlChars.Lf)
        Builder.Append(Me.lvUsers.Columns(2).Width.ToString)
        Builder.Append(ControlChars.Lf)
        Try
            oAgora.Client.SetValue("SYTAREL", "wmManageUsersDefaults" & Me.Connection.AlchemyConnectionIndex.ToString, Builder.ToString)
        Catch ex As System.Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks five pairs of dependent bits in MaskNormal and asks the user how to resolve each
    ''' broken pair. Yes sets the missing bit and No clears the dependent bit, and in both cases
    ''' that bit is also added to MaskGrey. Returns True only when the user cancels, which tells the
    ''' caller to stop. An exception is reported and then counts as not cancelled.
    ''' </summary>
    Private Function ValidateUserPermissions(ByVal VbmUser As VbmUser, ByVal UserDetail As UserDetail, ByRef MaskNormal As Integer, ByRef MaskGrey As Integer) As Boolean
        Dim IsAbort As Boolean
        Dim IsViewMod As Boolean
        Dim IsViewFileStatus As Boolean
        Dim IsViewFileMod As Boolean
        Dim IsLoadConfirm As Boolean
        Dim IsViewTransSent As Boolean
        Dim IsViewTransConfirm As Boolean
        Dim IsViewFileSent As Boolean
        Dim IsViewFileConfirm As Boolean
        Dim IsViewDispatched As Boolean
        Dim IsViewReceived As Boolean
        Dim Heading As String
        Try
            ' All flags are read from the mask as it was passed in, so a bit added by one prompt's
            ' Yes is not seen by later checks.
            IsViewMod = ((MaskNormal And 1) <> 0)
            IsViewFileStatus = ((MaskNormal And 8) <> 0)
            IsViewFileMod = ((MaskNormal And 128) <> 0)
            IsViewTransSent = ((MaskNormal And 8192) <> 0)
            IsViewFileSent = ((MaskNormal And 8388608) <> 0)
            IsLoadConfirm = ((MaskNormal And 1024) <> 0)
            IsViewTransConfirm = ((MaskNormal And 2097152) <> 0)
            IsViewDispatched = ((MaskNormal And 4096) <> 0)
            IsViewFileConfirm = ((MaskNormal And 4194304) <> 0)
            IsViewReceived = ((MaskNormal And 2048) <> 0)

            Heading = "Security Update " & oNeedle.String.TagText(VbmUser.UserName & oNeedle.String.TagText(VbmUser.SiteId, "(", ")"), "[", "]")

            ' Worked case: MaskNormal = 8 without bit 1. No gives MaskNormal 0 and adds 8 to
            ' MaskGrey. Yes gives MaskNormal 9 and adds 1 to MaskGrey.
            If IsViewFileStatus And Not IsViewMod Then
                Select Case SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_DEPND", "@CHANGE_VERSION", "@BGT_MOD"), _
                    Heading, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                    Case DialogResult.Cancel : Return True
                    Case DialogResult.No
                        ' The subtraction is safe because this branch runs only when bit 8 is set;
                        ' the same guard holds for each later -= in this method.
                        MaskNormal -= 8
                        MaskGrey = MaskGrey Or 8
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 1
                        MaskGrey = MaskGrey Or 1
                End Select
            End If

            If IsViewTransSent And Not IsViewFileMod Then
                Select Case SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_DEPND", "@WB_STATUSCHG", "@BGT_FILEMOD"), _
                    Heading, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                    Case DialogResult.Cancel : Return True
                    Case DialogResult.No
                        MaskNormal -= 8192
                        MaskGrey = MaskGrey Or 8192
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 128
                        MaskGrey = MaskGrey Or 128
                End Select
            End If

            If IsLoadConfirm And Not IsViewFileSent Then
                Select Case SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_CLEAR", "@WB_TRANSFER", "@TRANSFER_MAN2"), _
                    Heading, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                    Case DialogResult.Cancel : Return True
                    Case DialogResult.No
                        MaskNormal -= 1024
                        MaskGrey = MaskGrey Or 1024
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 8388608
                        MaskGrey = MaskGrey Or 8388608
                End Select
            End If

            If IsViewDispatched And Not IsViewTransConfirm Then
                Select Case SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_CLEAR", "@WB_DISPATCH", "@DISPATCH_MAN"), _
                    Heading, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                    Case DialogResult.Cancel : Return True
                    Case DialogResult.No
                        MaskNormal -= 4096
                        MaskGrey = MaskGrey Or 4096
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 2097152
                        MaskGrey = MaskGrey Or 2097152
                End Select
            End If

            If IsViewReceived And Not IsViewFileConfirm Then
                Select Case SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_CLEAR", "@WB_RECEIVE", "@RECEIVE_MAN"), _
                    Heading, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                    Case DialogResult.Cancel : Return True
                    Case DialogResult.No
                        MaskNormal -= 2048
                        MaskGrey = MaskGrey Or 2048
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 4194304
                        MaskGrey = MaskGrey Or 4194304
                End Select
            End If
        Catch ex As Exception
            SytarelMain.SafeMessage(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
        End Try
        Return False
    End Function

    ' Process each user and adjust permissions
    Private Sub ApplyPermissions(Optional ByVal IgnoreSelections As Boolean = False)
        Dim ModelUpdated As Boolean
        Dim lvItem As ListViewItem
        Dim Index As Integer
        Dim PermissionsSet As Integer
        Dim PermissionsNoSet As Integer
        Dim CurrentUser As ArrayList
        Dim UserDetail As UserDetail
        Dim User As VbmUser
        Dim ConflictingUserCount As Integer
        Dim Report As System.Text.StringBuilder
        Dim IndexConflict As Integer
        Dim TextViewer As TextViewer
        Dim WindowMetrics As WindowMetricDetail
        Dim PermissionMaskSet As Integer
        Dim PermissionMaskNoSet As Integer
        Dim IndexList As Integer
        Dim IndexItem As Integer
        Dim Temp As ArrayList

        ' With no remembered selection there is nothing to write, so the user is warned and
        ' nothing changes.
        If Me.LastSelectedUsers.Count = 0 Then
            Call SytarelMain.SafeMessage(oAgora.Translate("@ONEMUSTSEL%", "@USER"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
            Exit Sub
        End If

        Dim Deselections As New ArrayList

        ' In apply-to-all mode, budget user records are also updated later, so users whose stored
        ' permissions conflict are first listed in a report and the user must confirm.
        If chkApplyToAll.Checked Then
            Report = New System.Text.StringBuilder
            Report.Append(SytarelMain.oAgora.Translate("@USER_PERMCONF2"))
            Report.Append(ControlChars.CrLf)
            Report.Append(ControlChars.CrLf)
            Report.Append(SytarelMain.oAgora.Translate("@USER_NAME"))
            Report.Append(ControlChars.CrLf)
            ' A 31-character underline under the heading; the report uses a fixed-width font so it
            ' lines up.
            Report.Append(New String("_"c, 31))
            Report.Append(ControlChars.CrLf)
            Report.Append(ControlChars.CrLf)

            For IndexConflict = 0 To Me.LastSelectedUsers.Count - 1
                lvItem = Me.LastSelectedUsers(IndexConflict)
                UserDetail = CType(lvItem.Tag, UserDetail)
                If UserDetail.HasConflictingPermissions Then
                    ConflictingUserCount += 1
                    Report.Append(lvItem.Text & ControlChars.CrLf)
                End If
            Next

            If ConflictingUserCount <> 0 Then
                WindowMetrics = New WindowMetricDetail("SYTAREL", "wmManageUserReportCPerms" & Me.Connection.AlchemyConnectionIndex.ToString)
                TextViewer = New TextViewer(WindowMetrics, False)
                AddHandler TextViewer.cmdHelp.Click, AddressOf HelpClick
                TextViewer.txtMessage.Text = Report.ToString
                TextViewer.txtMessage.Select(0, 0)
                TextViewer.txtMessage.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                TextViewer.Text = oAgora.Translate("@REPORT_CONFLIC")
                TextViewer.chkWrapText.Checked = True
                TextViewer.FormIcon = oNeedle.ResourceManager.IconGet(IconHashTable, "Users")
                TextViewer.ShowDialog()
                ' The font is read back before the viewer is disposed so that the Font object
                ' created above can be released too.
                Dim ReportFont As System.Drawing.Font = TextViewer.txtMessage.Font
                TextViewer.Dispose()
                ReportFont.Dispose()
                If SafeMessage(oAgora.Translate("@CONTINUE_RUSUR"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) = DialogResult.No Then
                    SafeMessage(oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                    Exit Sub
                End If
            End If
        End If

        ' The panel's masks are captured once, before any user is processed.
        SecuritySettings.PermissionMaskGetFromControl(Me.pnlSettings, PermissionMaskSet, PermissionMaskNoSet) ' Store the starting values to redo later
        For IndexList = 0 To Me.LastSelectedUsers.Count - 1 ' Step through the users and apply the permissions

            ' Each pass reloads those captured masks into the panel and reads them back, so every
            ' user starts from the same values and one user's prompt answers do not carry over to
            ' the next.
            SecuritySettings.PermissionMaskApplyToControl(Me.pnlSettings, PermissionMaskSet, PermissionMaskNoSet)
            PermissionsSet = 0 : PermissionsNoSet = 0
            lvItem = Me.LastSelectedUsers(IndexList)
            UserDetail = CType(lvItem.Tag, UserDetail)
            ' The database record is created if it is missing, so rows that had no Tag still get a
            ' user to update.
            User = Connection.Database.TableHandlers.User.EnsureUserExists(lvItem.Text, SytarelMain.User.SiteId)
            SecuritySettings.PermissionMaskGetFromControl(Me.pnlSettings, PermissionsSet, PermissionsNoSet)

            ' A cancel stops processing at this user; users earlier in the loop have already been
            ' updated and stay updated.
            If Me.ValidateUserPermissions(User, UserDetail, PermissionsSet, PermissionsNoSet) _
                Then Call SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing) : Exit Sub

            Connection.Database.TableHandlers.User.SafeUpdate(User, PermissionsSet, PermissionsNoSet)

            If chkApplyToAll.Checked Then
                Connection.Database.TableHandlers.BudgetUser.Update(User.UserId, User.Permissions)
            End If

            ' Updating the connection's current filter user changes the model in use, so the
            ' connection is reset once after the loop.
            If User.UserName = Connection.Filter.CurrentUser.UserName And User.SiteId = Connection.Filter.CurrentUser.SiteId Then
                ModelUpdated = True
            End If

        Next

        If ModelUpdated Then
            Connection.Reset(False)
        End If

        ' Only the row codes are used later. The rows are copied out because SynchroniseUsers
        ' clears the list, and the items in LastSelectedUsers no longer belong to it afterwards.
        Temp = New ArrayList
        ' Store the details of the selected users
        For IndexList = 0 To Me.LastSelectedUsers.Count - 1
            lvItem = Me.LastSelectedUsers(IndexList)
            UserDetail = CType(lvItem.Tag, UserDetail)
            CurrentUser = New ArrayList
            CurrentUser.Add(lvItem.Text)
            CurrentUser.Add(lvItem.SubItems(1).Text)
            CurrentUser.Add(lvItem.SubItems(2).Text)
            CurrentUser.Add(UserDetail)
            Temp.Add(CurrentUser)
        Next

        Me.SynchroniseUsers() ' Reload the users list to the screen

        If Not IgnoreSelections Then ' Find the users in the list and reselect them
            Me.lvUsers.SelectedItems.Clear()
            For IndexItem = 0 To Temp.Count - 1
                CurrentUser = CType(Temp(IndexItem), ArrayList)
                ' Rows are matched by code text; a user no longer in the rebuilt list is skipped.
                Index = Me.FindIndexOfUserInListView(CType(CurrentUser(0), String))
                If Index <> -1 Then
                    Me.lvUsers.Items(Index).Selected = True
                End If
            Next
        End If

        Me.lvUsers.Refresh()
        Me.Activate()
        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, Nothing)
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Me.ApplyPermissions()
    End Sub

    ''' <summary>
    ''' Linear search by the first column's text; it returns the first matching index or -1 when
    ''' none matches.
    ''' </summary>
    Private Function FindIndexOfUserInListView(ByVal UserName As String) As Integer
        Dim lvItemIndex As Integer
        For lvItemIndex = 0 To Me.lvUsers.Items.Count - 1
            If Me.lvUsers.Items(lvItemIndex).Text = UserName Then Return lvItemIndex
        Next lvItemIndex
        Return -1
    End Function

    Private Sub SaveChangesCheck()
        ' Skipped while the list is being rebuilt, because the selection events raised then are
        ' not user edits.
        If Me._IsIgnoreEvents Then Exit Sub
        Dim Permission As SecurityPermission
        ' The panel is compared with LastPermission on both masks; any difference counts as an
        ' unsaved edit for the users in LastSelectedUsers.
        SecuritySettings.PermissionMaskGetFromControl(pnlSettings, Permission.MaskNormal, Permission.MaskGrey)
        If Permission.IsEqual(Me.LastPermission) = False Then
            If SafeMessage(oAgora.Translate("@SAVECHANGES", "@PERMISSIONS"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) = DialogResult.Yes Then
                Me.ApplyPermissions(True)
            End If
        End If
    End Sub

    Private Sub lvUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsers.SelectedIndexChanged
        Dim Index As Integer
        Dim PermissionSet As Integer
        Dim PermissionNoSet As Integer
        If Me.lvUsers.SelectedItems.Count < 1 Then Exit Sub
        ' This runs before LastSelectedUsers is replaced, so any pending edits are applied to the
        ' previously selected users.
        Me.SaveChangesCheck()

        Me.LastSelectedUsers.Clear()
        For Index = 0 To Me.lvUsers.SelectedItems.Count - 1
            Me.LastSelectedUsers.Add(Me.lvUsers.SelectedItems.Item(Index))
        Next Index

        Dim UserDetail As UserDetail = CType(Me.lvUsers.SelectedItems(0).Tag, UserDetail)
        ' The first row seeds both masks, and each further row is ANDed into the first mask and
        ' ORed into the second. For example, users with 9 and 1 give 1 (bits every user holds) and
        ' 9 (bits any user holds).
        PermissionNoSet = UserDetail.Permissions : PermissionSet = PermissionNoSet

        For lvItemIndex = 1 To Me.lvUsers.SelectedItems.Count - 1
            If Me.lvUsers.SelectedItems(lvItemIndex).Tag Is Nothing Then
                ' A row without a database record counts as mask 0, which clears every bit from
                ' the AND result.
                Index = 0
            Else
                UserDetail = CType(Me.lvUsers.SelectedItems(lvItemIndex).Tag, UserDetail)
                Index = UserDetail.Permissions
            End If
            PermissionNoSet = PermissionNoSet And Index
            PermissionSet = PermissionSet Or Index
        Next lvItemIndex

        SecuritySettings.PermissionMaskApplyToControl(Me.pnlSettings, PermissionNoSet, PermissionSet)
        ' The baseline is zeroed and then read back from the panel after it has been loaded, so
        ' later comparisons use the panel's own reading of these masks.
        Me.LastPermission.MaskNormal = 0 : Me.LastPermission.MaskGrey = 0
        SecuritySettings.PermissionMaskGetFromControl(Me.pnlSettings, Me.LastPermission.MaskNormal, Me.LastPermission.MaskGrey)
    End Sub

    ''' <summary>
    ''' A pair of panel masks as read from the settings panel; IsEqual requires both fields to
    ''' match.
    ''' </summary>
    Private Structure SecurityPermission
        Public MaskNormal As Integer
        Public MaskGrey As Integer

        Public Function IsEqual(ByVal p As SecurityPermission) As Boolean
            If Me.MaskNormal <> p.MaskNormal Then Return False
            If Me.MaskGrey <> p.MaskGrey Then Return False
            Return True
        End Function
    End Structure

    ''' <summary>
    ''' Per-row snapshot taken when the list is loaded: the stored permission mask and whether the
    ''' database reported a conflict for it.
    ''' </summary>
    Private Structure UserDetail
        Public Permissions As Integer
        Public HasConflictingPermissions As Boolean
        Public Sub New(ByVal Permissions As Integer, ByVal HasConflictingPermissions As Boolean)
            Me.Permissions = Permissions
            Me.HasConflictingPermissions = HasConflictingPermissions
        End Sub
    End Structure

#End Region

End Class

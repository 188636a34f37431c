' Shows a budget workbook file as a console tree node. It follows the same lifecycle as the
' stored-file node: the caption comes from the BudgetFile record, the icon from the file's state,
' and Expand runs only once. The icon combines a left index chosen by file status with a
' no-children index chosen by processing status. Double-click checks edit permission before
' opening the workbook in Excel. The information view lists only the fields that hold values, and
' printing hands off to the workbook helper's own UpdateQueue together with the node's path.
Imports Agora.Console
Imports Agora.Debugging
Imports Agora.Needle
Imports Agora.Engine
Imports System
Imports System.Drawing

Public Class TreeItemFileWorkbook
    Inherits TreeItemBase
    Implements IDoubleClickable
    Implements IConsoleUpdateable
    Implements IBudgetReportDocumentPrintable

    ''' <summary>
    ''' Set by the first Expand call. Once it is True, later calls return True at once and do no
    ''' logging.
    ''' </summary>
    Private _IsInitialised As Boolean

    Public Sub New(ByVal Guid As String, ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, Guid, TreeItemStyle.Workbook)

        ' An empty Guid gives a "..." caption and skips the icon, the context menu and cut
        ' registration. A Guid with no matching file gives "??".
        If Guid = "" Then
            Text = "..."
        Else
            Dim oFile As VbmBudgetFileItem = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)

            If oFile Is Nothing Then
                Text = "??"
            Else
                Text = oFile.Name
            End If
        End If

        UpdateIconIndex()

        If Guid <> "" Then
            ' Failure to get the connection's context menu is swallowed, and the node is left
            ' without one.
            Try
                ContextMenuStrip = Connection.ConnectionContextMenuStrip
            Catch
            End Try

            ' If this workbook is the object currently cut, SytarelMain.CutConsoleTreeItem is
            ' pointed at this newly built node.
            If SytarelMain.CutObject.Guid <> "" Then
                If SytarelMain.CutObject.Guid = Guid Then
                    SytarelMain.CutConsoleTreeItem = Me
                End If
            End If
        End If
    End Sub

    Public Overrides Function Expand(ByRef IsRefreshRequired As Boolean, ByVal ExpandedGuids() As String) As Boolean
        If _IsInitialised = True Then Return True
        ' The Start and End log entries bracket only the first, working expansion.
        SytarelMain.oAgora.Debug.Log("WorkbookTreeItem", "Expand Start")

        ' Removes at most the first child; the node is then marked expanded and the caller is told
        ' to refresh.
        If ChildCount() <> 0 Then
            ChildRemove(ChildGet(0))
        End If

        _IsInitialised = True
        IsExpanded = True
        IsRefreshRequired = True

        SytarelMain.oAgora.Debug.Log("WorkbookTreeItem", "Expand End")

        Return True

    End Function

    ''' <summary>
    ''' Runs a new lookup on each read and can return Nothing when no workbook record matches Guid.
    ''' </summary>
    Public ReadOnly Property Item() As VbmBudgetFileItemHelperWorkbook
        Get
            Item = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)
        End Get
    End Property

    Public Sub DoubleClick() Implements IDoubleClickable.DoubleClick

        If Not Connection.EnsureDisplayIsUpToDate() Then Exit Sub
        Dim oUser As VbmUser = Connection.Filter.CurrentUser
        Dim oUserPermissions As VbmBudgetUser

        ' Users whose profile grants the generic super-user access skip the per-file permission
        ' check entirely.
        If Not SytarelMain.oAgora.User.ProfileGrantsAccessTo(oUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
            ' Permissions are looked up by the current user's id together with the Guid of the
            ' workbook's own file record.
            oUserPermissions = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(oUser.UserId, Item.File.Guid)
            ' A bitwise And with the WorkbookEdit flag. Any nonzero result counts as permission,
            ' so the user is not asked.
            If oUserPermissions.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit Then
                '   permission is allowed, don't query
            Else
                ' Without the flag the user is asked a yes/no question. Yes falls through to the
                ' open below, and any other answer exits.
                If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ACCESS_EDITNO"), "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                Else
                    Exit Sub
                End If
            End If
        End If

        ' Reached only after the display check passes and the permission rules allow the open.
        Item.OpenInExcel(Connection, "")

    End Sub

    Public Overrides Sub UpdateIconIndex()

        If Guid = "" Then Exit Sub

        Dim oFileItem As VbmBudgetFileItem = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)
        ' Exits, leaving the current icons unchanged, when there is no file or the file is named
        ' "...".
        If oFileItem Is Nothing OrElse oFileItem.Name = "..." Then Exit Sub

        ' The no-children index starts at -1, so a processing status missing from the Select below
        ' keeps -1.
        Icon.IconIndexNoChildren = -1
        Icon.IconIndexExpanded = -1
        Icon.IconIndexExpandedNot = -1

        ' A FileStatusGuid of "2" puts the completed-workbook icon in the left slot. Any other
        ' value, including an empty string, gives the plain workbook icon.
        If oFileItem.FileStatusGuid = "2" Then
            Icon.IconIndexLeft = New Integer() {SytarelMain.ConsoleTreeItemIconIndex.WorkbookComplete}
        Else
            Icon.IconIndexLeft = New Integer() {SytarelMain.ConsoleTreeItemIconIndex.Workbook}
        End If

        ' Each listed processing status maps to its own no-children icon.
        Select Case oFileItem.ProcessingStatus

            Case VbmBudgetFileProcessingStatus.NotReady
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.ProcessingStatusNotReady

            Case VbmBudgetFileProcessingStatus.Ready
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.ProcessingStatusReady

            Case VbmBudgetFileProcessingStatus.Failed
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.ProcessingStatusFailed

            Case VbmBudgetFileProcessingStatus.Validated
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.ProcessingStatusValidated

            Case VbmBudgetFileProcessingStatus.Transferred
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.ProcessingStatusTransferred

        End Select
    End Sub

    Public Sub UpdateInformation(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateInformation
        Dim oFile As VbmBudgetFileItemHelperWorkbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)
        Dim oLvi As System.Windows.Forms.ListViewItem

        ' The view is cleared first, so a Guid with no workbook record leaves it empty.
        lv.Items.Clear()

        If oFile Is Nothing Then Exit Sub

        oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@XLBM_BOOK_NAME"))
        oLvi.SubItems.Add(oFile.File.Name)

        ' Each related record (profile, group, status, contact) adds rows only when its Guid
        ' resolves to a record.
        Dim oProfile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(oFile.File.ProfileGuid)
        If oProfile IsNot Nothing Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_PROFNAME1"))
            oLvi.SubItems.Add(oProfile.Name)
        End If

        Dim oBudgetGroup As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oFile.File.BudgetGroupGuid)
        If oBudgetGroup IsNot Nothing Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_CCNAME"))
            oLvi.SubItems.Add(oBudgetGroup.Name)
        End If

        Dim oFileStatus As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByGuid(oFile.File.FileStatusGuid)
        If oFileStatus IsNot Nothing Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_STATUS"))
            ' The status name is itself passed through Translate as a key, so the value shown is
            ' the translated text.
            oLvi.SubItems.Add(SytarelMain.oAgora.Translate(oFileStatus.Name))
        End If

        Dim oContact As VbmContact = Connection.Database.TableHandlers.Contact.FindByGuid(oFile.File.ContactGuid)
        If oContact IsNot Nothing Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@CONTACT_NAME"))
            oLvi.SubItems.Add(oContact.Name)
            ' A found contact always adds two rows, name and email, even when the email is empty.
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@CONTACT_EMAIL"))
            oLvi.SubItems.Add(oContact.Email)
        End If

        ' A date equal to SytarelMain.DateTimeDefault counts as not set, and its row is left out.
        ' Set dates use DateTime.ToString.
        If oFile.File.DateDue <> SytarelMain.DateTimeDefault Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_DUEDATE"))
            oLvi.SubItems.Add(oFile.File.DateDue.ToString)
        End If

        If oFile.File.DateDispatched <> SytarelMain.DateTimeDefault Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@DISPATCH_DATE"))
            oLvi.SubItems.Add(oFile.File.DateDispatched.ToString)
        End If

        If oFile.File.DateReceived <> SytarelMain.DateTimeDefault Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_DATERECD"))
            oLvi.SubItems.Add(oFile.File.DateReceived.ToString)
        End If

        If oFile.File.DateValidated <> SytarelMain.DateTimeDefault Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_LASTVALID"))
            oLvi.SubItems.Add(oFile.File.DateValidated.ToString)
        End If

        If oFile.File.DateTransferred <> SytarelMain.DateTimeDefault Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_LASTTFER"))
            oLvi.SubItems.Add(oFile.File.DateTransferred.ToString)
        End If

        ' The dispatch path row appears only when the path is not an empty string.
        If oFile.File.DispatchPath <> "" Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@DISPATCH%", "@FILEPATH"))
            oLvi.SubItems.Add(oFile.File.DispatchPath)
        End If

        ' The rough-book, transfer-type and on-delete rows appear only for a group whose
        ' IsAdjustmentGroup is True.
        If oBudgetGroup IsNot Nothing AndAlso oBudgetGroup.IsAdjustmentGroup Then
            ' This row is added only when IsRoughBook is True, so its value always reads True.
            If oFile.Workbook.IsRoughBook Then
                oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@ROUGH_BOOK"))
                oLvi.SubItems.Add(oFile.Workbook.IsRoughBook.ToString)

            End If

            ' The label row is added before the Select. A transfer style outside the two cases
            ' leaves the row with a label and no value.
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_TFERTYPE"))
            Select Case oFile.Workbook.TransferAsStyle

                Case VbmWorkbookTransferAsStyle.ComputeMovement
                    oLvi.SubItems.Add(SytarelMain.oAgora.Translate("@BGT_COMPMVMT"))

                Case VbmWorkbookTransferAsStyle.WriteAsTransactions
                    oLvi.SubItems.Add(SytarelMain.oAgora.Translate("@BGT_ASIS"))

            End Select


            ' As with the transfer type, a delete action outside the two cases leaves this row
            ' with no value text.
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_ONDELETE"))
            Select Case oFile.Workbook.DeleteAction

                Case VbmWorkbookDeleteAction.DeleteLedgerData
                    oLvi.SubItems.Add(SytarelMain.oAgora.Translate("@BGT_DELETEDATA"))

                Case VbmWorkbookDeleteAction.PreserveLedgerData
                    oLvi.SubItems.Add(SytarelMain.oAgora.Translate("@BGT_DATAKEEP"))

            End Select
        End If
    End Sub

    Public Sub UpdateAuditReport(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateAuditReport
        ' The audit report is keyed by Item.File.Guid, the Guid of the workbook's file record.
        Connection.Database.TableHandlers.Auditing.BuildAuditReport(Item.File.Guid, lv)
    End Sub

    Public Sub UpdateQueue(ByRef LineQueue As System.Collections.Generic.Queue(Of BudgetReportPrintCommand), ByVal IncludeDescendants As Boolean, ByVal IncludeHistory As Boolean, ByVal IncludeNotes As Boolean) Implements Agora.SYTAREL.IBudgetReportDocumentPrintable.UpdateQueue
        Dim oItem As VbmBudgetFileItemHelperWorkbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)
        Dim sPath As String

        ' The Extender's path takes priority, and the connection's full-path lookup is used only
        ' when the node has no Extender.
        If Extender Is Nothing Then
            sPath = Connection.BudgetObjectFullPathGet(Guid)
        Else
            sPath = Extender.FullPath
        End If
        ' All print lines for the workbook come from the helper. The three Include flags are
        ' passed through unchanged.
        oItem.UpdateQueue(Connection, sPath, LineQueue, IncludeDescendants, IncludeHistory, IncludeNotes)
    End Sub
End Class

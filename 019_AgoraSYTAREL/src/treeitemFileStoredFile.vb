' Shows a stored budget file as a console tree node. The constructor looks up the BudgetFile
' record by Guid to set the caption, then picks an icon from the stored file's type. Expand does
' its work only once per instance, guarded by _IsInitialised. Double-click, the information list,
' the audit list and the print queue each look the Guid up again on every call, so they show the
' database as it is at that moment.
Imports Agora.Console
Imports Agora.Needle
Imports System

Public Class TreeItemFileStoredFile
    Inherits TreeItemBase
    Implements IDoubleClickable
    Implements IConsoleUpdateable
    Implements IBudgetReportDocumentPrintable

    ''' <summary>
    ''' Set by the first Expand call. Once it is True, later Expand calls return True at once and
    ''' leave the children and the refresh flag alone.
    ''' </summary>
    Private _IsInitialised As Boolean

    Public Sub New(ByVal Guid As String, ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, Guid, TreeItemStyle.StoredFile)

        ' An empty Guid gives a "..." caption. Such a node keeps its default icon because
        ' UpdateIconIndex exits early, and it gets no context menu and no cut registration.
        If Guid = "" Then
            Text = "..."
        Else
            Dim oFile As VbmBudgetFileItem = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)

            ' A Guid with no matching BudgetFile record still builds a node, captioned "??".
            If oFile Is Nothing Then
                Text = "??"
            Else
                Text = oFile.Name
            End If
        End If

        UpdateIconIndex()

        If Guid <> "" Then
            ' Any exception raised while fetching the connection's context menu is swallowed, and
            ' the node is left without a menu.
            Try
                ContextMenuStrip = Connection.ConnectionContextMenuStrip
            Catch
            End Try

            ' If this Guid is the object currently cut, the new node becomes
            ' SytarelMain.CutConsoleTreeItem. The cut marker then refers to the node now in the
            ' tree.
            If SytarelMain.CutObject.Guid <> "" Then
                If SytarelMain.CutObject.Guid = Guid Then
                    SytarelMain.CutConsoleTreeItem = Me
                End If
            End If
        End If
    End Sub

    Public Overrides Function Expand(ByRef IsRefreshRequired As Boolean, ByVal ExpandedGuids() As String) As Boolean
        If _IsInitialised = True Then Return True


        ' Removes at most the child at index 0; any further children stay.
        If ChildCount() <> 0 Then
            ChildRemove(ChildGet(0))
        End If

        _IsInitialised = True
        IsExpanded = True
        ' ByRef output that tells the caller to redraw the tree after this first expansion.
        IsRefreshRequired = True

        Return True

    End Function

    ''' <summary>
    ''' Runs a new lookup on every read and returns Nothing when no stored-file record matches Guid.
    ''' </summary>
    Public ReadOnly Property Item() As VbmBudgetFileItemHelperStoredFile
        Get
            Item = Connection.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(Guid)
        End Get
    End Property

    Public Sub DoubleClick() Implements IDoubleClickable.DoubleClick

        If Not Connection.EnsureDisplayIsUpToDate() Then Exit Sub
        Dim oUser As VbmUser = Connection.Filter.CurrentUser
        ' Reached only when EnsureDisplayIsUpToDate returns True. The open goes through the helper
        ' record fetched by Item at this moment.
        Item.Open(Connection)

    End Sub

    Public Overrides Sub UpdateIconIndex()

        If Guid = "" Then Exit Sub

        Dim oItem As VbmBudgetFileItemHelperStoredFile = Connection.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(Guid)

        If oItem Is Nothing Then Exit Sub

        ' A file named "..." keeps whatever icon indices it already had.
        If oItem.File.Name = "..." Then Exit Sub

        ' All three indices are reset to -1 first. A file type that is neither Doc nor Ice
        ' therefore ends with -1 in every slot.
        Icon.IconIndexNoChildren = -1
        Icon.IconIndexExpanded = -1
        Icon.IconIndexExpandedNot = -1

        Select Case oItem.StoredFile.FileType

            Case VbmStoredFileStyle.Doc
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.OtherFileDoc

            Case VbmStoredFileStyle.Ice
                Icon.IconIndexNoChildren = SytarelMain.ConsoleTreeItemIconIndex.OtherFileIce

        End Select
    End Sub

    Public Sub UpdateInformation(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateInformation
        Dim oFile As VbmBudgetFileItem = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)
        Dim oLvi As New System.Windows.Forms.ListViewItem

        ' The list is cleared before the null check, so a Guid with no file leaves the view empty.
        lv.Items.Clear()

        If oFile Is Nothing Then Exit Sub

        oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@FILE_STORE_NAM"))
        oLvi.SubItems.Add(oFile.Name)

        ' The group row is added only when the file's BudgetGroupGuid resolves to a group record.
        Dim oConsoleCostCtr As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oFile.BudgetGroupGuid)
        If oConsoleCostCtr IsNot Nothing Then
            oLvi = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_CCNAME"))
            oLvi.SubItems.Add(oConsoleCostCtr.Name)
        End If

    End Sub

    Public Sub UpdateAuditReport(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateAuditReport

        Connection.Database.TableHandlers.Auditing.BuildAuditReport(Guid, lv)

    End Sub

    Public Sub UpdateQueue(ByRef LineQueue As System.Collections.Generic.Queue(Of BudgetReportPrintCommand), ByVal IncludeDescendants As Boolean, ByVal IncludeHistory As Boolean, ByVal IncludeNotes As Boolean) Implements Agora.SYTAREL.IBudgetReportDocumentPrintable.UpdateQueue
        Dim oFile As VbmBudgetFileItem = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)
        ' The first print line is the file name, set under a heading in the engine's current font
        ' at 11 points, bold and underlined.
        LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@XLBM_BOOK_NAME"), oFile.Name, New System.Drawing.Font(SytarelMain.oAgora.Direct.LocalClient.Engine.Language.CurrentFont, 11, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)))
        ' The path comes from Extender when the node has one, and otherwise from the connection's
        ' full-path lookup of the Guid.
        If Extender Is Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_PATH"), Connection.BudgetObjectFullPathGet(Guid), True))
        Else
            LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_PATH"), Extender.FullPath, True))
        End If
        Dim oBudgetGroup As VbmBudgetGroupItem
        oBudgetGroup = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oFile.BudgetGroupGuid)
        ' The group line is skipped when BudgetGroupGuid matches no group.
        If Not oBudgetGroup Is Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_CCNAME"), oBudgetGroup.Name, True))
        End If
    End Sub
End Class

' Shows one budget group as a lazily filled node in the console tree and supplies its details to a
' list view, an audit view and a printed report. The constructor resolves the group's name and
' icon and adds one placeholder child, so the node can be opened before any children are loaded.
' Expand removes that placeholder and calls SynchroniseChildrenFromDatabase, which rebuilds the
' child subgroups, workbooks and stored files from the database and re-expands those named in a
' saved list. GetExpandedChildrenGuids produces that list by walking the expanded descendants.
' Every group detail is read again from the database on each call through Item or FindByGuid, not
' cached.
Imports Agora.Engine
Imports Agora.Gateway
Imports Agora.Common.XLSharp
Imports Agora.Needle.NeedleItemImpedence

Public Class TreeItemGroup
    Inherits TreeItemBase
    Implements IConsoleUpdateable
    Implements IBudgetReportDocumentPrintable

    ''' <summary>
    ''' Set once by the first Expand call and never reset here, so later Expand calls return at once
    ''' and leave the children as they are.
    ''' </summary>
    Private _IsInitialised As Boolean

    ''' <summary>
    ''' Root Constructor
    ''' </summary>
    ''' <param name="Guid">Guid of the Group to be represented.</param>
    ''' <param name="ConnectionIndex">Connection ID</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Guid As String, ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, Guid, TreeItemStyle.Group)
        If Guid = "" Then
            Me.Text = "..."
        Else
            Dim oGroup As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
            If oGroup Is Nothing Then
                Me.Text = "??"
            Else
                Me.Text = oGroup.Name
            End If
        End If
        ' Clears the open, closed and childless icons, leaving only the left icon below to mark
        ' the node.
        Me.Icon.IconIndexNoChildren = -1
        Me.Icon.IconIndexExpanded = -1
        Me.Icon.IconIndexExpandedNot = -1
        If Guid <> "" AndAlso Item IsNot Nothing Then
            If Item.IsAdjustmentGroup Then
                Me.Icon.IconIndexLeft = {ConsoleTreeItemIconIndex.BudgetGroupAdjustment}
            Else
                Me.Icon.IconIndexLeft = {ConsoleTreeItemIconIndex.BudgetGroup}
            End If
        End If
        Dim [oF] As New VbmBudgetFileItemHelperWorkbook
        [oF].File.Name = "..."
        ' A single empty-Guid workbook child lets the tree show an expand control before the real
        ' children are loaded; Expand removes it as child 0.
        MyBase.ChildAdd(New TreeItemFileWorkbook("", ConnectionIndex))

        Me.IsExpanded = False

        If Guid <> "" Then
            Try
                ' Any failure while assigning the connection's context menu is swallowed, so the
                ' node is still built without a menu.
                Me.ContextMenuStrip = Connection.ConnectionContextMenuStrip
            Catch
            End Try
            ' When this group is the object currently marked as cut, the new node is registered as
            ' the cut tree item, which keeps the cut marker after the tree is rebuilt.
            If CutObject.Guid <> "" Then
                If CutObject.Guid = Guid Then
                    CutConsoleTreeItem = Me
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Always returns True and sets IsRefreshRequired to True only on the first call. Nested calls
    ''' from SynchroniseChildrenFromDatabase pass a literal, so their refresh flag is not seen by
    ''' the caller.
    ''' </summary>
    Public Overrides Function Expand(ByRef IsRefreshRequired As Boolean, ByVal ExpandedGuids() As String) As Boolean
        If _IsInitialised Then Return True
        oAgora.Debug.Log("BudgetGroupTreeItem", "Expand Start")
        ' Child 0 is the placeholder added by the constructor. SynchroniseChildrenFromDatabase
        ' also clears all children before it adds new ones.
        Me.ChildRemove(Me.ChildGet(0))
        SynchroniseChildrenFromDatabase(True, ExpandedGuids)
        _IsInitialised = True
        Me.IsExpanded = True
        IsRefreshRequired = True
        oAgora.Debug.Log("BudgetGroupTreeItem", "Expand End")
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when no child is expanded, not an empty array. Each expanded subgroup's Guid
    ''' is followed by the Guids of its own expanded descendants, so a depth-first list is built
    ''' from the whole subtree. Stored-file children fail both casts and are skipped.
    ''' </summary>
    Public Function GetExpandedChildrenGuids() As String()
        Dim [oN] As TreeItemGroup
        Dim [oF] As TreeItemFileWorkbook
        Dim sExp() As String = Nothing
        Dim isSuccessful As Boolean
        For n = 0 To Me.ChildCount - 1
            isSuccessful = False
            Try
                ' A child that is not a TreeItemGroup makes this cast throw, so isSuccessful stays
                ' False and the workbook cast below is tried instead.
                [oN] = Me.ChildGet(n)
                If [oN].Extender.IsExpanded Then
                    If sExp Is Nothing Then
                        ' The array grows by one slot for each expanded child, and the new Guid
                        ' goes into the last slot.
                        ReDim sExp(0)
                    Else
                        ReDim Preserve sExp(sExp.Length)
                    End If
                    sExp(sExp.Length - 1) = [oN].Item.Guid
                    Dim sChildren() As String = [oN].GetExpandedChildrenGuids
                    sExp = oNeedle.ObjectTool.AppendArray(sExp, sChildren)
                End If
                isSuccessful = True
            Catch ex As Exception
            End Try
            If Not isSuccessful Then
                Try
                    [oF] = Me.ChildGet(n)
                    If [oF].Extender.IsExpanded Then
                        If sExp Is Nothing Then
                            ReDim sExp(0)
                        Else
                            ReDim Preserve sExp(sExp.Length)
                        End If
                        ' For a workbook the Guid recorded is that of its file, matching the file
                        ' Guid used to create workbook children during synchronisation.
                        sExp(sExp.Length - 1) = [oF].Item.File.Guid
                    End If
                    isSuccessful = True
                Catch ex As Exception
                End Try
            End If
        Next
        Return sExp
    End Function

    ''' <summary>
    ''' Item must resolve, because its Guid is used for all three lookups; each Item access is a
    ''' separate database lookup. Children are added in a fixed order: visible subgroups first, then
    ''' workbooks, then stored files, each kept only if Connection.Filter.IsGuidVisible accepts it.
    ''' IsShowMessage is not read here.
    ''' </summary>
    Public Sub SynchroniseChildrenFromDatabase(Optional ByVal IsShowMessage As Boolean = False, Optional ByVal ExpandedGuids() As String = Nothing)
        oAgora.Debug.Log("Budget Group SynchroniseChildrenFromDatabase", "Start")

        Dim isOK As Boolean

        Me.ChildClear()

        Dim oneGroups As List(Of VbmBudgetGroupItem) = Connection.Database.TableHandlers.BudgetGroup.FindListSecureByParentGuidForDisplay(Item.Guid)
        Dim oneWorkbooks As List(Of VbmBudgetFileItemHelperWorkbook) = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindListSecureByParentGuidForDisplay(Item.Guid)
        Dim oneStoredFiles As List(Of VbmBudgetFileItemHelperStoredFile) = Connection.Database.TableHandlers.BudgetFileStoredFile.FindListSecureByParentGuidForDisplay(Item.Guid)

        Dim tiir As TreeItemGroup
        Dim tifw As TreeItemFileWorkbook
        Dim tifsf As TreeItemFileStoredFile

        For idx As Integer = 0 To oneGroups.Count - 1
            tiir = New TreeItemGroup(oneGroups(idx).Guid, ConnectionIndex)
            isOK = True
            ' A hidden subgroup is neither added nor expanded, so any expanded descendants listed
            ' under it are also skipped.
            If isOK Then isOK = Connection.Filter.IsGuidVisible(tiir.Guid)
            If isOK Then
                Me.ChildAdd(tiir)
                If ExpandedGuids IsNot Nothing Then
                    ' Array.BinarySearch needs ExpandedGuids sorted in default string order, and
                    ' an unsorted array can miss matches. A match expands that subgroup and,
                    ' through Expand, goes on down its own children with the same list.
                    If Array.BinarySearch(ExpandedGuids, tiir.Guid) >= 0 Then
                        tiir.Expand(False, ExpandedGuids)
                    End If
                End If
            End If
        Next

        For idx As Integer = 0 To oneWorkbooks.Count - 1
            tifw = New TreeItemFileWorkbook(oneWorkbooks(idx).File.Guid, ConnectionIndex)
            isOK = True
            If isOK Then isOK = Connection.Filter.IsGuidVisible(tifw.Guid)
            If isOK Then
                Me.ChildAdd(tifw)
            End If
        Next

        For idx As Integer = 0 To oneStoredFiles.Count - 1
            tifsf = New TreeItemFileStoredFile(oneStoredFiles(idx).File.Guid, ConnectionIndex)
            isOK = True
            If isOK Then isOK = Connection.Filter.IsGuidVisible(tifsf.Guid)
            If isOK Then
                Me.ChildAdd(tifsf)
            End If
        Next

        oAgora.Debug.Log("Budget Group SynchroniseChildrenFromDatabase", "End")
    End Sub

    ''' <summary>
    ''' Each access runs a new FindByGuid, so the result is Nothing once the group is no longer
    ''' found.
    ''' </summary>
    Public ReadOnly Property Item() As VbmBudgetGroupItem
        Get
            Return Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Me.Guid)
        End Get
    End Property

    ''' <summary>
    ''' Fills the list view with label and value rows, where the first sub item is the value. Rows
    ''' for the profile, parent, contact, due date and dispatch path appear only when the reference
    ''' resolves or the value is set.
    ''' </summary>
    Public Sub UpdateInformation(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateInformation
        ' A missing group leaves the list empty.
        Dim oneGroup As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
        Dim oLvi As New System.Windows.Forms.ListViewItem

        lv.Items.Clear()
        If oneGroup Is Nothing Then Return

        oLvi = lv.Items.Add(oAgora.Translate("@BGT_CCNAME"))
        oLvi.SubItems.Add(oneGroup.Name)

        Dim GroupProfile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(oneGroup.ProfileGuid)
        If GroupProfile IsNot Nothing Then
            oLvi = lv.Items.Add(oAgora.Translate("@BGT_PROFNAME1"))
            oLvi.SubItems.Add(GroupProfile.Name)
        End If

        ' The parent row is labelled by parent type: a budget parent uses the budget-name label,
        ' and a group parent reuses the group-name label. Other parent types add no row.
        Select Case oneGroup.ParentType
            Case VbmBudgetGroupParentType.Budget
                Dim GroupParent As VbmBudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(oneGroup.ParentGuid)
                If GroupParent IsNot Nothing Then
                    oLvi = lv.Items.Add(oAgora.Translate("@BGT_NAME"))
                    oLvi.SubItems.Add(GroupParent.Name)
                End If
            Case VbmBudgetGroupParentType.Group
                Dim GroupParent As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oneGroup.ParentGuid)
                If GroupParent IsNot Nothing Then
                    oLvi = lv.Items.Add(oAgora.Translate("@BGT_CCNAME"))
                    oLvi.SubItems.Add(GroupParent.Name)
                End If
        End Select

        Dim GroupContact As VbmContact = Connection.Database.TableHandlers.Contact.FindByGuid(oneGroup.ContactGuid)
        If GroupContact IsNot Nothing Then
            oLvi = lv.Items.Add(oAgora.Translate("@CONTACT_NAME"))
            oLvi.SubItems.Add(GroupContact.Name)
            oLvi = lv.Items.Add(oAgora.Translate("@CONTACT_EMAIL"))
            oLvi.SubItems.Add(GroupContact.Email)
        End If

        ' DateTimeDefault marks a due date that was never set, so no row is shown for it.
        If oneGroup.DateDue <> DateTimeDefault Then
            oLvi = lv.Items.Add(oAgora.Translate("@BGT_DUEDATE"))
            oLvi.SubItems.Add(oneGroup.DateDue.ToString)
        End If

        If oneGroup.DispatchPath <> "" Then
            oLvi = lv.Items.Add(oAgora.Translate("@DISPATCH_FPDEF"))
            oLvi.SubItems.Add(oneGroup.DispatchPath)
        End If
    End Sub

    ''' <summary>
    ''' The whole audit list is delegated to the auditing table handler, using this group's Guid.
    ''' </summary>
    Public Sub UpdateAuditReport(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateAuditReport
        Connection.Database.TableHandlers.Auditing.BuildAuditReport(Me.Guid, lv)
    End Sub

    ' Print
    Public Sub UpdateQueue(ByRef LineQueue As System.Collections.Generic.Queue(Of BudgetReportPrintCommand), ByVal IncludeDescendants As Boolean, ByVal IncludeHistory As Boolean, ByVal IncludeNotes As Boolean) Implements IBudgetReportDocumentPrintable.UpdateQueue
        Dim oneGroup As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Me.Guid)

        ' Only the heading line gets its own font, 11-point bold and underlined in the current
        ' language font; the other lines pass True instead.
        LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_CCNAME"), oneGroup.Name, New System.Drawing.Font(oAgora.Direct.LocalClient.Engine.Language.CurrentFont(), 11, System.Drawing.FontStyle.Underline Or System.Drawing.FontStyle.Bold)))
        If Extender Is Nothing Then
            ' A node without an Extender has no tree path of its own, so the connection works out
            ' the full path from the Guid.
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_PATH"), Connection.BudgetObjectFullPathGet(Me.Guid), True))
        Else
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_PATH"), Me.Extender.FullPath, True))
        End If

        Dim GroupProfile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(oneGroup.ProfileGuid)
        If GroupProfile IsNot Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_PROFNAME1"), GroupProfile.Name, True))
        End If

        Select Case oneGroup.ParentType
            Case VbmBudgetGroupParentType.Budget
                Dim GroupParent As VbmBudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(oneGroup.ParentGuid)
                If GroupParent IsNot Nothing Then
                    LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_NAME"), GroupParent.Name, True))
                End If
            Case VbmBudgetGroupParentType.Group
                Dim GroupParent As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oneGroup.ParentGuid)
                If GroupParent IsNot Nothing Then
                    LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_CCNAME"), GroupParent.Name, True))
                End If
        End Select

        Dim GroupContact As VbmContact = Connection.Database.TableHandlers.Contact.FindByGuid(oneGroup.ContactGuid)
        If GroupContact IsNot Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@CONTACT_NAME"), GroupContact.Name, True))
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@CONTACT_EMAIL"), GroupContact.Email, True))
        End If

        If oneGroup.DateDue <> DateTimeDefault Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_DUEDATE"), oneGroup.DateDue.ToString, True))
        End If

        If oneGroup.DispatchPath <> "" Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@DISPATCH_FPDEF"), oneGroup.DispatchPath, True))
        End If

        If IncludeHistory Then
            Connection.Database.TableHandlers.Auditing.UpdateQueue(LineQueue, Me.Guid)
        End If
        If IncludeDescendants Then
            ' Children must be loaded before they are walked; Expand does nothing again if it has
            ' already run.
            If Not IsExpanded Then Expand(False, Nothing)
            Dim subLineQueue As New System.Collections.Generic.Queue(Of BudgetReportPrintCommand)
            ' Workbooks and stored files are written straight away, each after a page break, and
            ' subgroup output is held back. With children G1, W1 and S1 the order is: details,
            ' break, W1, break, S1, break, G1.
            For C As Integer = 0 To Me.ChildCount - 1
                Select Case CType(Me.ChildGet(C), TreeItemBase).Style
                    Case TreeItemStyle.Group
                        CType(Me.ChildGet(C), IBudgetReportDocumentPrintable).UpdateQueue(subLineQueue, IncludeDescendants, IncludeHistory, IncludeNotes)
                    Case TreeItemStyle.Workbook, TreeItemStyle.StoredFile
                        LineQueue.Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.PageBreak))
                        CType(Me.ChildGet(C), IBudgetReportDocumentPrintable).UpdateQueue(LineQueue, IncludeDescendants, IncludeHistory, IncludeNotes)
                    Case Else
                        ' An unknown child style stops the whole method: later children are not
                        ' processed and any held subgroup lines are dropped.
                        oAgora.Debug.Warning("Unhandled Child Style", CType(Me.ChildGet(C), TreeItemBase).Style.ToString, C)
                        Exit Sub
                End Select
            Next
            ' One page break goes between the files and the block of subgroup output, and none is
            ' added when no subgroup wrote anything.
            If subLineQueue.Count <> 0 Then LineQueue.Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.PageBreak))
            ' The loop bound is fixed from Count at the start, so each Dequeue runs once per held
            ' line and empties subLineQueue in order.
            For l As Integer = 0 To subLineQueue.Count - 1
                LineQueue.Enqueue(subLineQueue.Dequeue)
            Next
        End If
    End Sub

End Class

' Shows one budget record as a console tree node and fills the list view and print report for it.
' The constructor sets the node text and adds a placeholder child, so the node can be expanded
' before any children are loaded. The first Expand replaces that placeholder with the budget's
' groups through SynchroniseChildrenFromDatabase, and _IsInitialised makes later calls return at
' once. GetExpandedChildrenGuids and the ExpandedGuids parameter work as a pair: they record which
' groups are open and reopen them after a rebuild. UpdateQueue writes this budget's lines to the
' report and then, if asked, expands the node and lets each child add its own.
Option Explicit On

Imports Agora.Engine
Imports Agora.Console

Public Class TreeItemBudget
    Inherits TreeItemBase
    Implements IConsoleUpdateable
    Implements IBudgetReportDocumentPrintable

    '=================================================================================================
    Public Sub New(ByVal Guid As String, ByVal ConnectionIndex As Integer)
        ' An empty Guid marks a placeholder node: it shows "...", has no context menu and is never
        ' registered as the cut item. A Guid with no matching record shows "??".
        MyBase.New(ConnectionIndex, Guid, TreeItemStyle.Budget)
        If Guid = "" Then
            Text = "..."
        Else
            Dim oBudget As VbmBudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(Guid)
            If oBudget Is Nothing Then
                Text = "??"
            Else
                Text = oBudget.Name
            End If
        End If

        Icon.IconIndexNoChildren = -1
        Icon.IconIndexExpanded = -1
        Icon.IconIndexExpandedNot = -1
        ' Only the left icon gets a real index. The other three icon slots are set to -1.
        Icon.IconIndexLeft = New Integer() {SytarelMain.ConsoleTreeItemIconIndex.Budget}

        'damit das Expandieren immer funktioniert wird ein Fake als erstes Child angezeigt
        Dim oParent As New VbmBudgetGroupItem
        oParent.Name = "..."
        ' This placeholder group with an empty Guid is what makes the node expandable. Expand
        ' removes child 0 on the assumption that it is still this placeholder.
        MyBase.ChildAdd(New TreeItemGroup("", ConnectionIndex))
        MyBase.IsExpanded = False

        'Bei Rightclick kann sich der Benutzer das Kontext-Menu anzeigen lassen
        If Guid = "" Then Exit Sub
        Try
            ' If the context menu cannot be read, the exception is swallowed and the node simply
            ' has no context menu.
            Me.ContextMenuStrip = Me.Connection.ConnectionContextMenuStrip
        Catch
            'nop
        End Try

        'Falls das Objekt bereits geschnitten wurde, diesen ConsoleTreeItem entsprechend bezeichnen
        If SytarelMain.CutObject.Guid <> "" AndAlso SytarelMain.CutObject.Guid = Guid Then
            ' A newly built node for the cut Guid replaces whatever node
            ' SytarelMain.CutConsoleTreeItem held before.
            SytarelMain.CutConsoleTreeItem = Me
        End If
    End Sub

    '=================================================================================================
    'Wird von Console aufgerufen um das TWinTreeItem manuell zu expandieren.
    'IsRefreshRequired muss korrekt zurückgegeben werden. Bei True wird der Baum neu gebuilded
    Public Overrides Function Expand(ByRef IsRefreshRequired As Boolean, ExpandedGuids() As String) As Boolean
        'Start Exand, start or stop doing something
        If _IsInitialised = True Then Return True

        ' A second Expand returns True without touching IsRefreshRequired, so the caller keeps
        ' whatever value it passed in.
        SytarelMain.oAgora.Debug.Log("BudgetTreeItem", "Expand Start")

        'Erstelle alle Child Items aus der Datenbank
        MyBase.ChildRemove(MyBase.ChildGet(0))
        ' The sync clears all children again before loading, and it passes ExpandedGuids on so
        ' that groups that were open before are reopened.
        SynchroniseChildrenFromDatabase(True, ExpandedGuids)

        'Das Item ist nun initialisiert, und sollte sich nicht mehr expandieren müssen.
        _IsInitialised = True
        IsExpanded = True
        ' Setting IsRefreshRequired to True tells the console to rebuild the tree so the new
        ' children appear.
        IsRefreshRequired = True             'Die Oberfläche sollte neu gebuildet werden.

        'Das TWinTreeItem ist nun expanded
        SytarelMain.oAgora.Debug.Log("BudgetTreeItem", "Expand End")
        Return True
    End Function

    '=================================================================================================
    Public Function GetExpandedChildrenGuids() As String()
        ' Walks the children depth first and lists each expanded child before that child's own
        ' expanded descendants. Example: child A is expanded and contains an expanded A1, and
        ' child B is closed; the result is {A, A1}. Returns Nothing when no child is expanded.
        ' Each child is assigned to a TreeItemGroup variable, so every child is expected to be a
        ' group.
        Dim oChild As TreeItemGroup
        Dim sGuids As String()                            'Use to hold the guids
        Dim sChildGuids As String()                       'Use to hold the guids from the children
        Dim iIndex As Integer

        sGuids = Nothing                                  'No guids by default
        For iIndex = 0 To ChildCount() - 1
            oChild = ChildGet(iIndex)                     'Get a child
            If oChild.Extender.IsExpanded = True Then     'If the user has expanded this child
                If sGuids Is Nothing = True Then          'Add current child to list
                    ReDim sGuids(0)                       'Allocate guids
                Else
                    ReDim Preserve sGuids(UBound(sGuids) + 1)
                End If
                sGuids(UBound(sGuids)) = oChild.Guid      'Insert into first free spot 
                sChildGuids = oChild.GetExpandedChildrenGuids()
                sGuids = SytarelMain.oNeedle.ObjectTool.AppendArray(sGuids, sChildGuids) 'Add child children guids, if any
            End If
        Next iIndex
        Return sGuids                                     'Return whatever was found
    End Function

    '=================================================================================================
    Public Sub SynchroniseChildrenFromDatabase(Optional ByVal IsShowMessage As Boolean = False, Optional ByVal ExpandedGuids() As String = Nothing)
        ' Rebuilds the child list from scratch, so any child node objects from before are
        ' discarded. Item re-reads the budget from the database, and only groups that pass
        ' Connection.Filter are added.
        Dim bDoAdd As Boolean
        Dim oList As List(Of VbmBudgetGroupItem)
        Dim oChild As TreeItemGroup
        Dim iIndex As Integer
        SytarelMain.oAgora.Debug.Log("Budget SynchroniseChildrenFromDatabase", "Start")

        'Clear iChildren
        MyBase.ChildClear()

        'Insert the children
        oList = Connection.Database.TableHandlers.BudgetGroup.FindListSecureByParentGuidForDisplay(Item.Guid)

        For iIndex = 0 To oList.Count - 1
            oChild = New TreeItemGroup(oList(iIndex).Guid, ConnectionIndex)
            bDoAdd = True                                 'Reset flag
            If bDoAdd = True Then bDoAdd = Connection.Filter(oChild.Guid)      'Apply filter
            If bDoAdd = True Then
                MyBase.ChildAdd(oChild)
                If ExpandedGuids Is Nothing = False Then
                    ' Array.BinarySearch only finds entries reliably when ExpandedGuids is sorted
                    ' under the default string comparison. In an unsorted array, a Guid that is
                    ' present can be reported as missing.
                    If Array.BinarySearch(ExpandedGuids, oChild.Guid) >= 0 Then
                        ' The literal False is passed to a ByRef parameter, so the child's refresh
                        ' flag goes into a temporary and is thrown away.
                        Call oChild.Expand(False, ExpandedGuids)
                    End If
                End If
            End If
        Next iIndex

        'End Sync
        SytarelMain.oAgora.Debug.Log("Budget SynchroniseChildrenFromDatabase", "End")
    End Sub

    '=================================================================================================
    Public ReadOnly Property Item As VbmBudgetItem
        Get
            ' The budget is looked up again on every access, with no caching, and the result is
            ' Nothing when no record has this Guid.
            Return Connection.Database.TableHandlers.Budget.FindByGuid(Guid)
        End Get
    End Property

    '=================================================================================================
    Public Sub UpdateInformation(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateInformation
        Dim oBudget As VbmBudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(Me.Guid)

        ' The list view is cleared and refilled on each call. Each row has the translated label in
        ' the first column and the value in a subitem.
        lv.Items.Clear()

        Dim oLvIt As System.Windows.Forms.ListViewItem = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_NAME"))
        oLvIt.SubItems.Add(oBudget.Name)

        oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_VERSION"))
        oLvIt.SubItems.Add(oBudget.Version.ToString)

        Dim oProfile As VbmProfileItem = MyBase.Connection.Database.TableHandlers.Profile.FindByGuid(oBudget.ProfileGuid)
        ' The profile row appears only when a profile record exists for the budget's ProfileGuid.
        ' The contact rows below follow the same rule.
        If oProfile Is Nothing = False Then
            oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_PROFNAME1"))
            oLvIt.SubItems.Add(oProfile.Name)
        End If

        Dim oContact As VbmContact = MyBase.Connection.Database.TableHandlers.Contact.FindByGuid(oBudget.ContactGuid)
        If oContact Is Nothing = False Then
            oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@CONTACT_NAME"))
            oLvIt.SubItems.Add(oContact.Name)
            oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@CONTACT_EMAIL"))
            oLvIt.SubItems.Add(oContact.Email)
        End If

        ' The due date row is left out while the date still equals SytarelMain.DateTimeDefault.
        If oBudget.DateDue <> SytarelMain.DateTimeDefault Then
            oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_DUEDATE"))
            oLvIt.SubItems.Add(oBudget.DateDue.ToString)
        End If

        oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@BGT_AUDITING"))
        oLvIt.SubItems.Add(oBudget.IsAudit.ToString)

        ' The dispatch path row is shown only when a path is set.
        If oBudget.DispatchPath <> "" then
            oLvIt = lv.Items.Add(SytarelMain.oAgora.Translate("@DISPATCH_FPDEF"))
            oLvIt.SubItems.Add(oBudget.DispatchPath)
        End If
    End Sub

    '=================================================================================================
    Public Sub UpdateAuditReport(ByRef lv As System.Windows.Forms.ListView) Implements IConsoleUpdateable.UpdateAuditReport
        ' The audit rows for this budget's Guid come entirely from the auditing table handler.
        Connection.Database.TableHandlers.Auditing.BuildAuditReport(Guid, lv)
    End Sub

    ''======================================================================================
    Public Sub UpdateQueue(ByRef LineQueue As Queue(Of BudgetReportPrintCommand), ByVal IncludeDescendants As Boolean, ByVal IncludeHistory As Boolean, ByVal IncludeNotes As Boolean) Implements IBudgetReportDocumentPrintable.UpdateQueue
        Dim oBudget As VbmBudgetItem

        'Project
        oBudget = Connection.Database.TableHandlers.Budget.FindByGuid(Me.GUID)
        ' The budget name is the heading line, written in the language's current font at 11
        ' points, bold and underlined. The lines after it add the tree path, which the list view
        ' does not show. Otherwise they follow the same optional-row rules as UpdateInformation.
        LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_NAME"), oBudget.Name, New Font(SytarelMain.oAgora.Direct.LocalClient.Engine.Language.CurrentFont, 11, FontStyle.Bold Or FontStyle.Underline)))
        LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_PATH"), Extender.FullPath, True))
        LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_VERSION"), oBudget.Version.ToString, True))

        Dim oProfile As VbmProfileItem = MyBase.Connection.Database.TableHandlers.Profile.FindByGuid(oBudget.ProfileGuid)
        If oProfile Is Nothing = False Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_PROFNAME1"), oProfile.Name, True))
        End If

        Dim oContact As VbmContact = MyBase.Connection.Database.TableHandlers.Contact.FindByGuid(oBudget.ContactGuid)
        If oContact Is Nothing = False Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@CONTACT_NAME"), oContact.Name, True))
            LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@CONTACT_EMAIL"), oContact.Email, True))
        End If
        If oBudget.DateDue <> SytarelMain.DateTimeDefault Then LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_DUEDATE"), oBudget.DateDue.ToString, True))
        LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_AUDITING"), oBudget.IsAudit.ToString, True))

        If oBudget.DispatchPath <> "" Then LineQueue.Enqueue(New BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@DISPATCH_FPDEF"), oBudget.DispatchPath, True))

        'Öffnet seine History
        If IncludeHistory = True Then
            ' When history is wanted, the audit lines are written after the budget details and
            ' before any children.
            Connection.Database.TableHandlers.Auditing.UpdateQueue(LineQueue, Guid)
        End If

        'Recource in den Childrens
        If IncludeDescendants = True Then
            ' Expanding loads the children if they are not loaded yet, so the report can walk
            ' them. Expand returns at once if the node was loaded before.
            If IsExpanded = False Then Me.Expand(False, Nothing)

            Dim iIndex As Integer
            For iIndex = 0 To ChildCount() - 1
                ' Each group, workbook or stored-file child starts on a new page and then writes
                ' itself and its own descendants, so such children must implement
                ' IBudgetReportDocumentPrintable. A child of any other style logs a warning and
                ' ends the whole method, so the children after it are left out of the report.
                Select Case (TryCast(ChildGet(iIndex), TreeItemBase)).Style
                    Case TreeItemStyle.Group, TreeItemStyle.Workbook, TreeItemStyle.StoredFile
                        LineQueue.Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.PageBreak))
                        DirectCast(ChildGet(iIndex), IBudgetReportDocumentPrintable).UpdateQueue(LineQueue, IncludeDescendants, IncludeHistory, IncludeNotes)
                    Case Else
                        SytarelMain.oAgora.Debug.Warning("Unhandled Child Style", New String() {DirectCast(ChildGet(iIndex), TreeItemBase).Style.ToString, iIndex})
                        Exit Sub
                End Select
            Next
        End If
    End Sub


    '=================================================================================================
    Private _IsInitialised As Boolean              'Bestimmt, ob die Child-Liste des Items bereits aus der Datenbank geladen wurden.
End Class

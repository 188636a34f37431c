#Region " Imports "

Option Strict On


Imports Agora.Console

#End Region

''' <summary>
''' Collapses the node that is currently selected in the console tree.
''' </summary>
Public Class CommandItemCollapseAll
    Inherits Command

#Region " Properties "

    ''' <summary>
    ''' Translated once, when the command is built. Synchronise marks the access key C in this text
    ''' to form the caption.
    ''' </summary>
    Private _Text As String = oAgora.Translate("@BGT_COLLDESC &-")
    Private Const _AccessKey As Char = "C"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    ''' <summary>
    ''' No icon is assigned here, unlike Cut, Delete or Paste, which set IconHashTable and IconName.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    ''' <summary>
    ''' Resolved on every access from the stored index, so the command never keeps a connection
    ''' object of its own.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    Public Overrides Function Execute() As Boolean

        ' Each Execute in this file starts with this check. A False result ends the command before
        ' the tree is touched.
        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oItem As ConsoleTreeItem = Nothing
        ' The empty Finally does not handle errors. Only a Nothing result is dealt with, on the
        ' next check.
        Try
            oItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Finally
        End Try

        ' With nothing selected, the command reports failure and collapses nothing.
        If oItem Is Nothing Then Return False

        ' The tree item's Extender must be set, or the call throws. Passing False also
        ' collapses every descendant, so expanding the node again shows only its first level.
        oItem.Extender.Collapse(False)

        Return True

    End Function

#End Region

End Class


''' <summary>
''' Opens the structure duplication form, but only when a budget item is selected.
''' </summary>
Public Class CommandItemCopyStructure
    Inherits Command

#Region " Properties "

    Private _Text As String = oAgora.Translate("@BUDGET_STRTDUP")
    ''' <summary>
    ''' S is also the access key of CommandItemNewStoredFile.
    ''' </summary>
    Private Const _AccessKey As Char = "S"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oItem As ConsoleTreeItem = Nothing
        ' Filled only through the cast below, which decides whether the form opens at all.
        Dim oBudgetItem As VbmBudgetItem

        Try
            oItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Finally
        End Try

        If oItem Is Nothing Then Return False

        ' The cast also acts as the type check. Any selection that is not a TreeItemBudget lands
        ' in the Catch and asks the user to select a budget item. The item itself is not handed to
        ' the form; the form receives only the connection.
        Try
            oBudgetItem = CType(oItem, TreeItemBudget).Item
        Catch
            ' The string array supplies the argument that Translate places into the message. The
            ' user gets an information box, and the command returns False.
            SafeMessage(oAgora.Translate("@SELECT_PLS2%", New String() {"@BUDGET_ITEM"}), , , MessageBoxIcon.Information)
            Return False
        End Try

        ' The form receives the connection before it is shown modally, so it opens with that
        ' connection's data.
        Dim frmDupStructure As New frmDuplicateBudgetStructure
        frmDupStructure.InitialiseFormData(Connection)
        frmDupStructure.ShowDialog()

        Return True

    End Function

#End Region

End Class

Public Class CommandItemCut
    Inherits Command

#Region " Properties "

    Private _Text As String = oAgora.Translate("@CUT")
    ''' <summary>
    ''' C is also the access key of CommandItemCollapseAll.
    ''' </summary>
    Private Const _AccessKey As Char = "C"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        ' The icon comes from the shared table that SytarelMain holds, looked up by the name
        ' "Cut".
        IconHashTable = SytarelMain.IconHashTable : IconName = "Cut"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    ''' <summary>
    ''' Marks the selected budget, group, workbook or stored file for a later Paste: its node turns
    ''' grey and a node cut before turns black again.
    ''' </summary>
    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        ' This lookup has no Try or Nothing check. TypeOf on Nothing is False in VB, so an empty
        ' selection ends at the next line with False.
        Dim oItem As ConsoleTreeItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        ' Only these four item kinds can be cut. Connections and any other tree item are refused.
        If Not (TypeOf oItem Is TreeItemBudget OrElse TypeOf oItem Is TreeItemGroup OrElse TypeOf oItem Is TreeItemFileWorkbook OrElse TypeOf oItem Is TreeItemFileStoredFile) Then Return False

        ' Only one item is held as cut at a time. The earlier cut node turns black again before
        ' the new one is recorded. Its Extender must be a TreeNode, or the cast throws.
        If CutConsoleTreeItem IsNot Nothing AndAlso CutConsoleTreeItem.Extender IsNot Nothing Then CType(CutConsoleTreeItem.Extender, TreeNode).ForeColor = Color.Black
        ' CutObject, CutConnectionIndex and CutConsoleTreeItem are shared with CommandItemPaste.
        ' They are set together so that Paste reads the cut item, its connection and its node as
        ' one set.
        CutObject = New SytarelBudgetObject(oItem)
        CutConnectionIndex = _ConnectionIndex
        CutConsoleTreeItem = oItem
        ' Grey marks the pending cut in the tree until Paste clears the cut state and resets the
        ' connection's display.
        If oItem.Extender IsNot Nothing Then CType(oItem.Extender, TreeNode).ForeColor = Color.Gray

        Return True

    End Function

#End Region

End Class

''' <summary>
''' Deletes the selected tree item through the helper that matches its type.
''' </summary>
Public Class CommandItemDelete
    Inherits Command

#Region " Properties "

    Private _Text As String = oAgora.Translate("@DELETE")
    ''' <summary>
    ''' Translated text with access key D, applied in Synchronise.
    ''' </summary>
    Private Const _AccessKey As Char = "D"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Delete"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oItem As ConsoleTreeItem = Nothing
        Try
            oItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Finally
        End Try

        If oItem Is Nothing Then Return False

        ' Each helper gets the connection and the item's Guid. The group, workbook and stored-file
        ' helpers also get True as a third argument, and the budget helper does not.
        If TypeOf oItem Is TreeItemBudget Then
            BudgetHelper.Delete(Connection, CType(oItem, TreeItemBudget).Guid)

        ElseIf TypeOf oItem Is TreeItemGroup Then
            BudgetGroupHelper.Delete(Connection, CType(oItem, TreeItemGroup).Guid, True)

        ElseIf TypeOf oItem Is TreeItemFileWorkbook Then
            WorkbookHelper.Delete(Connection, CType(oItem, TreeItemFileWorkbook).Guid, True)

        ElseIf TypeOf oItem Is TreeItemFileStoredFile Then
            StoredFileHelper.Delete(Connection, CType(oItem, TreeItemFileStoredFile).Guid, True)

        ElseIf TypeOf oItem Is TreeItemConnection Then

            ' Connections are not deleted from here. The error message is shown, yet the command
            ' returns True.
            SafeMessage(oAgora.Translate("@DELETE_BYOTHER"), , , MessageBoxIcon.Error)
            Return True

        Else
            ' Any other item kind is logged with its type name, and the command returns False.
            oAgora.Debug.Warning("Unhandled type", oItem.GetType.ToString)
            Return False
        End If

        ' Reached after any of the four helpers. Their outcome is not read here, so True is
        ' returned either way.
        Return True

    End Function

#End Region

End Class

Public Class CommandItemExpandAll
    Inherits Command

#Region " Properties "

    Private _Text As String = oAgora.Translate("@EXPAND_DES")
    ''' <summary>
    ''' The access key here is a lower-case x, while the other commands in this file use capitals.
    ''' </summary>
    Private Const _AccessKey As Char = "x"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        ' No icon is assigned to this command.
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oItem As ConsoleTreeItem = Nothing
        Try
            oItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Finally
        End Try

        ' With nothing selected, the command returns False before it touches the Extender.
        If oItem Is Nothing Then Return False

        ' ExpandAll opens every descendant level, not just the selected node.
        oItem.Extender.ExpandAll()

        Return True

    End Function

#End Region

End Class


''' <summary>
''' Opens the workbook utility manager in LinkFormulas mode. It does not look at the tree selection.
''' </summary>
Public Class CommandItemLinkXlFormulas
    Inherits Command


    Private _Text As String = oAgora.Translate("@BGT_LINKXLB")
    Private Const _AccessKey As Char = "L"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Manage Workbook Utilities"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        ' This command needs only an up-to-date connection. No selection or user check follows.
        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        ' The empty argument leaves that parameter at its default. Only the style, the connection
        ' and the LinkFormulas mode are passed.
        Connection.FormControllers.Show(FormControllerShowStyle.WorkbookUtilityManager, Connection, , WorkbookUtilityStyle.LinkFormulas)

        Return True

    End Function

End Class


Public Class CommandItemNewBudget
    Inherits Command


    Private _Text As String = oAgora.Translate("@BGT_BUDGET")
    Private Const _AccessKey As Char = "B"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Manage Budgets"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        ' The manager opens only after the display check and the no-user confirmation below.
        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        ' When no users are defined, the user is asked whether to go on. No returns False and
        ' opens nothing; Yes continues as normal.
        Dim oUsers As List(Of VbmUser) = Connection.Database.TableHandlers.User.FindList
        If oUsers.Count = 0 Then
            ' The project's display name is passed as the message argument. Only a No answer stops
            ' here, and any other result goes on to the manager.
            If SafeMessage(oAgora.Translate("@SEC_USERNO%?", New String() {SytarelMain.ProjectDisplayName}), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
        End If

        ' Unlike the group, workbook and stored-file commands, this one passes no selection data
        ' to the manager.
        Connection.FormControllers.Show(FormControllerShowStyle.BudgetManager, Connection, , , True)

        Return True

    End Function

End Class


Public Class CommandItemNewBudgetGroup
    Inherits Command


    ''' <summary>
    ''' The access key is G, applied to the translated text in Synchronise.
    ''' </summary>
    Private _Text As String = oAgora.Translate("@BGT_CCENTRE")
    Private Const _AccessKey As Char = "G"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Manage Budget Groups"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        ' The user list is fetched only to count it, as in CommandItemNewBudget. An empty list
        ' asks the user to confirm.
        Dim oUsers As List(Of VbmUser) = Connection.Database.TableHandlers.User.FindList
        If oUsers.Count = 0 Then
            If SafeMessage(oAgora.Translate("@SEC_USERNO%?", New String() {SytarelMain.ProjectDisplayName}), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
        End If

        ' The selection is not checked for Nothing here. A selected budget or group passes its
        ' style and Guid to the group manager. Any other item leaves the style as Invalid and
        ' passes no Guid.
        Dim oItem As ConsoleTreeItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        ' For example, a selected workbook leaves the style as Invalid and the Guid as "". A
        ' selected group sends Group with that group's Guid.
        Dim oBudgetObjectStyle As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid
        Dim sGuid As String = ""

        If TypeOf oItem Is TreeItemBudget Then
            oBudgetObjectStyle = VbmBudgetObjectStyle.Budget
            sGuid = DirectCast(oItem, TreeItemBudget).Guid
        ElseIf TypeOf oItem Is TreeItemGroup Then
            oBudgetObjectStyle = VbmBudgetObjectStyle.Group
            sGuid = DirectCast(oItem, TreeItemGroup).Guid
        End If

        ' The style and the Guid take the sixth and seventh argument slots, after the same True
        ' that the other New commands pass.
        Connection.FormControllers.Show(FormControllerShowStyle.BudgetGroupManager, Connection, , , True, oBudgetObjectStyle, sGuid)

        Return True

    End Function

End Class


Public Class CommandItemNewBudgetWorkbook
    Inherits Command


    Private _Text As String = oAgora.Translate("@WORKBOOK")
    Private Const _AccessKey As Char = "W"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Manage Workbooks"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        ' Same display check as the other New commands. Nothing opens if it fails.
        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        ' Uses the same no-user confirmation as CommandItemNewBudget.
        Dim oUsers As List(Of VbmUser) = Connection.Database.TableHandlers.User.FindList
        If oUsers.Count = 0 Then
            If SafeMessage(oAgora.Translate("@SEC_USERNO%?", New String() {SytarelMain.ProjectDisplayName}), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
        End If

        ' No Nothing check is needed for the test below, because TypeOf on Nothing is False and
        ' sGuid then stays "".
        Dim oItem As ConsoleTreeItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Dim sGuid As String = ""

        ' Only a selected group supplies a Guid. Selecting a budget or any other item passes none.
        If TypeOf oItem Is TreeItemGroup Then
            sGuid = DirectCast(oItem, TreeItemGroup).Guid
        End If

        ' The style slot is left empty here, so the workbook manager receives only the group Guid,
        ' if there is one.
        Connection.FormControllers.Show(FormControllerShowStyle.WorkbookManager, Connection, , , True, , sGuid)

        Return True

    End Function

End Class


Public Class CommandItemNewStoredFile
    Inherits Command


    Private _Text As String = oAgora.Translate("@FILE_STORE")
    ''' <summary>
    ''' S is also the access key of CommandItemCopyStructure.
    ''' </summary>
    Private Const _AccessKey As Char = "S"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        ' No icon is assigned to this command.
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        ' The same no-user confirmation as the other New commands, asked before the selection is
        ' read.
        Dim oUsers As List(Of VbmUser) = Connection.Database.TableHandlers.User.FindList
        If oUsers.Count = 0 Then
            If SafeMessage(oAgora.Translate("@SEC_USERNO%?", New String() {SytarelMain.ProjectDisplayName}), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
        End If

        Dim oItem As ConsoleTreeItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Dim sGuid As String = ""

        ' As with the workbook command, only a selected group supplies a Guid to the stored-file
        ' form.
        If TypeOf oItem Is TreeItemGroup Then
            sGuid = DirectCast(oItem, TreeItemGroup).Guid
        End If

        ' The group Guid goes in the same seventh slot the workbook command uses. The style slot
        ' is again left empty.
        Connection.FormControllers.Show(FormControllerShowStyle.StoredFile, Connection, , , True, , sGuid)

        Return True

    End Function

End Class


Public Class CommandItemPaste
    Inherits Command

#Region " Properties "

    Private _Text As String = oAgora.Translate("@PASTE")
    ''' <summary>
    ''' Translated text with access key P, applied in Synchronise.
    ''' </summary>
    Private Const _AccessKey As Char = "P"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Paste"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    ''' <summary>
    ''' Puts the cut item in the place of the selected item of the same kind under the same
    ''' parent (the reorder that Cut prepares), or a cut group under the selected budget or group
    ''' of another parent, then clears the cut and redraws the tree. Anything else is refused.
    ''' </summary>
    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False
        ' A cut from another connection is refused. OrElse reads CutObject.Guid only when the
        ' indexes match. After a paste, CutConnectionIndex is -1, so a second paste stops at the
        ' index test before the cleared CutObject is read, as long as this command's index is not
        ' -1.
        If CutConnectionIndex <> _ConnectionIndex OrElse CutObject.Guid = "" Then Return False

        ' The selection is wrapped the same way Cut wrapped the cut item. An empty Guid, or
        ' pasting the item onto itself, ends the paste.
        Dim Target As New SytarelBudgetObject(oConsole.GetSelectedNode.ConsoleTreeItemGet)
        If Target.Guid = "" OrElse Target.Guid = CutObject.Guid Then Return False

        Dim IsDone As Boolean
        With Connection.Database.TableHandlers
            ' The case is the cut style only when style and parent both match. For example,
            ' cutting budget B1 and selecting budget B2 under the same parent reorders them.
            ' Cutting group G1 under budget A and selecting group G2 under budget B gives Invalid
            ' and leads to MoveGroup.
            Select Case If(Target.Style = CutObject.Style AndAlso Target.ParentGuid = CutObject.ParentGuid, CutObject.Style, VbmBudgetObjectStyle.Invalid)
                Case VbmBudgetObjectStyle.Invalid
                    ' A group pasted on a budget or a group of another parent moves under it.
                    If CutObject.Style <> VbmBudgetObjectStyle.Group OrElse Not (Target.Style = VbmBudgetObjectStyle.Budget OrElse Target.Style = VbmBudgetObjectStyle.Group) OrElse Target.Guid = CutObject.ParentGuid Then Return False
                    IsDone = MoveGroup(Target)
                Case VbmBudgetObjectStyle.Budget
                    ' Budget reordering takes no parent Guid, unlike the group and file reorders.
                    IsDone = .Budget.Reorder(CutObject.Guid, Target.Guid)
                Case VbmBudgetObjectStyle.Group
                    IsDone = .BudgetGroup.Reorder(CutObject.ParentGuid, CutObject.Guid, Target.Guid)
                Case VbmBudgetObjectStyle.Workbook
                    IsDone = .BudgetFile.Reorder(CutObject.ParentGuid, CutObject.Guid, Target.Guid, VbmBudgetFileType.Workbook)
                Case VbmBudgetObjectStyle.StoredFile
                    IsDone = .BudgetFile.Reorder(CutObject.ParentGuid, CutObject.Guid, Target.Guid, VbmBudgetFileType.StoredFile)
            End Select
        End With
        ' When the paste fails, the cut state stays as it was, so the node remains grey and the
        ' user can try another target.
        If Not IsDone Then Return False

        ' Clearing the shared cut state means a second Paste returns False at the connection-index
        ' check.
        CutObject = Nothing
        CutConnectionIndex = -1
        CutConsoleTreeItem = Nothing
        ' Reset runs only after a successful paste.
        Connection.Reset(False)
        Return True

    End Function

    ''' <summary>
    ''' Puts the cut group last under its new parent, as the group manager does on a change of
    ''' parent: the old parent's groups renumbered, the user-defined values moved with it when the
    ''' budget changes, and a synchronisation record written.
    ''' </summary>
    Private Function MoveGroup(ByVal Target As SytarelBudgetObject) As Boolean
        With Connection.Database.TableHandlers
            ' The group is read fresh from its table, so the move works on the stored row, not on
            ' the wrapper held in CutObject.
            Dim Item As VbmBudgetGroupItem = .BudgetGroup.FindByGuid(CutObject.Guid)
            Dim OldParentGuid As String = Item.ParentGuid
            ' This Guid is read before the parent changes, so it can be compared with the value
            ' Item(Connection) gives after the update.
            Dim OldBudgetGuid As String = Item(Connection).Guid
            Item.ParentGuid = Target.Guid
            Item.ParentType = If(Target.Style = VbmBudgetObjectStyle.Budget, VbmBudgetGroupParentType.Budget, VbmBudgetGroupParentType.Group)
            ' The group goes last under its new parent. For example, if the new parent's highest
            ' display index is 4, the moved group gets 5.
            Item.DisplayIndex = .BudgetGroup.GetMaxDisplayIndexByParentGuid(Item.ParentGuid) + 1
            ' The update, the renumbering, the value move and the synchronisation record all run
            ' in one transaction. A failed update or value move rolls all of them back.
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not .BudgetGroup.Update(Item) Then
                oAgora.Fenteno.ConnectionRollback(Connection.Object)
                Return False
            End If
            ' The old parent's remaining groups are renumbered inside the transaction. Its result
            ' is not read, so only the update and the value move can trigger a rollback.
            .BudgetGroup.OrderFix(OldParentGuid)
            ' The check runs after the update, so Item(Connection) reflects the new parent. A
            ' group moved to another parent within the same budget keeps its Guid, and AndAlso
            ' then skips the value move.
            If OldBudgetGuid <> Item(Connection).Guid AndAlso Not .UserDefinedFieldsBudgetItemValue.MoveToNewBudget(New SytarelBudgetObject(Item), Item(Connection).Guid) Then
                oAgora.Fenteno.ConnectionRollback(Connection.Object)
                Return False
            End If
            ' The record is written inside the transaction, before the commit, so it is saved only
            ' together with the move.
            Connection.WriteSynchronisationRecord()
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
        End With
        ' True only after the commit. Both failure paths return False after a rollback.
        Return True
    End Function

#End Region

End Class

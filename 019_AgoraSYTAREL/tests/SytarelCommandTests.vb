''' <summary>
''' SYTAREL's tree commands and automation tasks behind the gate, as the console runs them: the
''' application started (its Initialise), the connection expanded, the console's selected node.
''' </summary>
Partial Public Class SytarelSessionTests

    ''' <summary>
    ''' The application as the console starts it and a connection's first expand (its budgets, the
    ''' product's configuration with its defaults and its extension modules), with the console's
    ''' tree holding the connection and its selected node given by Selected.
    ''' </summary>
    Private Function Start(ByVal Application As VbmApplication, ByVal Console As Agora.Console.ConsoleDetail, ByVal Selected As Func(Of Agora.Console.ConsoleTreeItem)) As TreeItemConnection
        Application.ConsolePass(Console)
        SytarelMain.oNeedle = Needle
        SytarelMain.oAgora = Needle.Agora
        AddHandler Console._GenerateDefaultMenuStrip, Sub(ByRef Strip As MenuStrip) Strip = New MenuStrip
        Application.Initialise()
        AddHandler Console._GetSelectedNode, Sub(ByRef Node) Node = If(Selected() Is Nothing, Nothing, Selected().Extender)
        Dim Connection = Connect()
        Dim Configuration = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(FentenoConfiguration)), FentenoConfiguration)
        Dim DataField = GetType(FentenoConfiguration).GetField("Data", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        DataField.SetValue(Configuration, Activator.CreateInstance(DataField.FieldType, True))
        GetType(FentenoConfiguration).GetMethod("Initialise", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(Configuration, Nothing)
        GetType(TreeItemConnection).GetField("_FentenoConfiguration", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Connection, Configuration)
        SytarelMain.GEM(0) = New SytarelExtensionModuleFacade(0)
        SytarelMain.FormControllers(0) = New FormControllerHelper(0)
        Return Connection
    End Function

    Private Sub Expand(ByVal Connection As TreeItemConnection)
        Connection.Filter.Evaluate()
        Connection.SynchroniseChildrenFromDatabase()
        GetType(TreeItemConnection).GetField("_IsInitialised", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Connection, True)
        Dim Tree As New TreeView
        Tree.Nodes.Add(New Agora.Console.TreeNodeExtender(Connection))
    End Sub

    Private Function Budgets(ByVal Connection As TreeItemConnection) As List(Of TreeItemBudget)
        Return Enumerable.Range(0, Connection.ChildCount).Select(Function(i) CType(Connection.ChildGet(i), TreeItemBudget)).ToList
    End Function

    ''' <summary>
    ''' Cut on a budget, then Paste on another budget: the cut budget takes the target's place in
    ''' the stored order and the tree.
    ''' </summary>
    <Test()>
    Public Sub CutAndPasteMovesABudgetToTheTargetsPlace()
        Dim Selected As Agora.Console.ConsoleTreeItem = Nothing
        Dim Connection = Start(New VbmApplication, New Agora.Console.ConsoleDetail, Function() Selected)
        Dim Handlers = Connection.Database.TableHandlers
        For Each Name In {"Cut A", "Cut B", "Cut C"}
            Dim Budget As New VbmBudgetItem With {.Name = Name, .Version = 1, .DateDue = New Date(2029, 6, 30)}
            ' Numbered after the budgets stored before, 1 to n, as the budget manager keeps them.
            Budget.DisplayIndex = Handlers.Budget.FindListForManager.Count + 1
            Assert.That(Handlers.Budget.Add(Budget) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, Budget.Guid, Nothing), [Is].True)
        Next
        Expand(Connection)
        ' The budgets' stored order.
        Dim Order = Function() Budgets(Connection).Where(Function(b) b.Text.StartsWith("Cut ")).OrderBy(Function(b) Handlers.Budget.FindByGuid(b.Guid).DisplayIndex).Select(Function(b) b.Text).ToList

        Selected = Budgets(Connection).Single(Function(b) b.Text = "Cut A")
        Assert.That(New CommandItemCut(0).Execute, [Is].True)
        Selected = Budgets(Connection).Single(Function(b) b.Text = "Cut C")
        Assert.That(New CommandItemPaste(0).Execute, [Is].True)

        Assert.That(Order(), [Is].EqualTo({"Cut B", "Cut C", "Cut A"}))
        Assert.That(SytarelMain.CutObject.Guid, [Is].Null.Or.Empty)
    End Sub

    ''' <summary>
    ''' Backup (the command, then the dialog's OK): every table of the connection and the loaded
    ''' extension module written into the .gbf archive named.
    ''' </summary>
    <Test()>
    Public Sub BackupWritesTheArchive()
        Dim Connection = Start(New VbmApplication, New Agora.Console.ConsoleDetail, Function() Nothing)
        ' The logged-on user in SYTAREL's users, given every permission (Manage Users).
        Dim User = Connection.Database.TableHandlers.User.EnsureUserExists("ANNA", "")
        User.Permissions = 67108863
        Assert.That(Connection.Database.TableHandlers.User.Update(User), [Is].True)
        SytarelMain.User = User
        Dim Budget As New VbmBudgetItem With {.Name = "Kept", .Version = 1, .DateDue = New Date(2030, 6, 30), .DisplayIndex = Connection.Database.TableHandlers.Budget.FindListForManager.Count + 1}
        Assert.That(Connection.Database.TableHandlers.Budget.Add(Budget), [Is].True)
        Expand(Connection)
        Dim Archive = Path.Combine(Path.GetTempPath, "Renverex", "SYTAREL", "Budgets.gbf")

        Assert.That(New CommandBackup(Agora.Console.CommandScope.MenuSystem, 0).Execute, [Is].True)
        Dim Form = Connection.FormControllers.Backup.Form
        Dim Control = Function(Name As String) CType(GetType(Backup).GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Form), Control)
        Control("txtFileName").Text = Archive
        CType(Control("cmdOk"), Button).PerformClick()

        Assert.That(File.Exists(Archive), [Is].True)
        Assert.That(New FileInfo(Archive).Length, [Is].GreaterThan(0))
    End Sub

    ''' <summary>
    ''' Backup to an archive name that can't be written (access to it is denied): the backup fails
    ''' with its message and leaves the user's file of the same name with .xml beside it alone.
    ''' </summary>
    <Test()>
    Public Sub BackupThatCantWriteItsArchiveLeavesTheFileBesideIt()
        Dim Connection = Start(New VbmApplication, New Agora.Console.ConsoleDetail, Function() Nothing)
        Dim User = Connection.Database.TableHandlers.User.EnsureUserExists("ANNA", "")
        User.Permissions = 67108863
        Assert.That(Connection.Database.TableHandlers.User.Update(User), [Is].True)
        SytarelMain.User = User
        Expand(Connection)
        Dim Folder = Path.Combine(Path.GetTempPath, "Renverex", "SYTAREL", "Denied")
        ' A folder that stands where the archive would go.
        Directory.CreateDirectory(Path.Combine(Folder, "Budgets.gbf"))
        File.WriteAllText(Path.Combine(Folder, "Budgets.xml"), "mine")

        Assert.That(New CommandBackup(Agora.Console.CommandScope.MenuSystem, 0).Execute, [Is].True)
        Dim Form = Connection.FormControllers.Backup.Form
        Dim Control = Function(Name As String) CType(GetType(Backup).GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Form), Control)
        Control("txtFileName").Text = Path.Combine(Folder, "Budgets.gbf")
        CType(Control("cmdOk"), Button).PerformClick()

        Assert.That(File.ReadAllText(Path.Combine(Folder, "Budgets.xml")), [Is].EqualTo("mine"))
        CType(Control("cmdCancel"), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Automation task Validate with the Vision add-in (its stand-in) logged on in the Excel that
    ''' SYTAREL already holds: the budget is found and Excel is ready, and the generic extension
    ''' module's rule (no data-send definition allowed) refuses the validation, with no other
    ''' message.
    ''' </summary>
    <Test()>
    Public Sub AutomationValidateIsRefusedByTheGenericModule()
        Dim Application As New VbmApplication
        Dim Console As New Agora.Console.ConsoleDetail
        Dim Result As List(Of String) = Nothing
        AddHandler Console._AutomationTaskWriteErrorFile, Sub(Details) Result = Details
        Dim Connection = Start(Application, Console, Function() Nothing)
        Dim Budget As New VbmBudgetItem With {.Name = "Validated", .Version = 1, .DateDue = New Date(2031, 6, 30), .DisplayIndex = Connection.Database.TableHandlers.Budget.FindListForManager.Count + 1}
        Assert.That(Connection.Database.TableHandlers.Budget.Add(Budget) AndAlso Connection.Database.TableHandlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, Budget.Guid, Nothing), [Is].True)

        LsAgXLB.AddIn.Engine = Needle.Agora.Direct.LocalClient.Engine
        Dim AddInLoad As Action(Of Microsoft.Office.Interop.Excel.ApplicationClass) =
            Sub(Xl) Xl.Workbooks.Open(Path.Combine(TestContext.CurrentContext.TestDirectory, "LsAgXLB.xla"))
        AddHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, AddInLoad
        ' Excel already held, as a logon at the console's start leaves it.
        SytarelMain.oExcel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass With {.Visible = True}
        Dim Task As New Agora.Console.AutomationTaskFileForApplications With {
            .ApplicationDetail = New List(Of String) From {"Version|1", "UserName|ANNA", "Password|ANNAsecret1", "Language|0"},
            .TaskList = New List(Of List(Of String)) From {New List(Of String) From {"ConnectionCode|Vision", "TaskName|Validate", "ObjectGuid|" & Budget.Guid, "ObjectType|0"}}}
        Try
            Assert.That(Application.AutomationTaskDetailPass(Task), [Is].True)
        Finally
            RemoveHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, AddInLoad
        End Try
        Expand(Connection)

        Assert.That(Application.AutomationTaskProcess(), [Is].True)

        Assert.That(Result, [Is].EqualTo({"Failed", "Task 0 Failed"}))
    End Sub

    ''' <summary>
    ''' Copy structure on a budget (the command's dialog, then its OK): a new budget is added with
    ''' the source budget's groups.
    ''' </summary>
    <Test()>
    Public Sub CopyStructureAddsABudgetWithTheSourcesGroups()
        Dim Selected As Agora.Console.ConsoleTreeItem = Nothing
        Dim Connection = Start(New VbmApplication, New Agora.Console.ConsoleDetail, Function() Selected)
        Dim Handlers = Connection.Database.TableHandlers
        Dim Budget As New VbmBudgetItem With {.Name = "Source", .Version = 1, .DateDue = New Date(2032, 6, 30), .DisplayIndex = Handlers.Budget.FindListForManager.Count + 1}
        Assert.That(Handlers.Budget.Add(Budget) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, Budget.Guid, Nothing), [Is].True)
        Dim Group As New VbmBudgetGroupItem With {.Name = "Structure group", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget}
        Assert.That(Handlers.BudgetGroup.Add(Group) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Group, Group.Guid, Budget.Guid), [Is].True)
        Expand(Connection)
        Selected = Budgets(Connection).Single(Function(b) b.Guid = Budget.Guid)
        Dim Before = Handlers.Budget.FindListForManager.Select(Function(b) b.Guid).ToList

        ' The user confirms the dialog as it opens.
        Dim Confirm As EventHandler = Sub(s, e)
                                          Dim Dialog = System.Windows.Forms.Application.OpenForms.OfType(Of frmDuplicateBudgetStructure).FirstOrDefault
                                          If Dialog Is Nothing OrElse Not Dialog.Visible Then Return
                                          RemoveHandler System.Windows.Forms.Application.Idle, Confirm
                                          CType(GetType(frmDuplicateBudgetStructure).GetProperty("cmdOk", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Dialog), Button).PerformClick()
                                      End Sub
        AddHandler System.Windows.Forms.Application.Idle, Confirm
        Assert.That(New CommandItemCopyStructure(0).Execute, [Is].True)

        Dim Added = Handlers.Budget.FindListForManager.Where(Function(b) Not Before.Contains(b.Guid)).ToList
        Assert.That(Added.Count, [Is].EqualTo(1))
        Assert.That(Added(0).Name, Does.EndWith("Source"))
        Assert.That(Handlers.BudgetGroup.FindListByParentGuid(Added(0).Guid).Select(Function(g) g.Name), [Is].EqualTo({"Structure group"}))
    End Sub

    ''' <summary>
    ''' Cut on a group, then Paste on another budget: the group moves under that budget, after its
    ''' groups.
    ''' </summary>
    <Test()>
    Public Sub CutAndPasteMovesAGroupUnderAnotherBudget()
        Dim Selected As Agora.Console.ConsoleTreeItem = Nothing
        Dim Connection = Start(New VbmApplication, New Agora.Console.ConsoleDetail, Function() Selected)
        Dim Handlers = Connection.Database.TableHandlers
        Dim From As New VbmBudgetItem With {.Name = "Move from", .Version = 1, .DateDue = New Date(2033, 6, 30), .DisplayIndex = Handlers.Budget.FindListForManager.Count + 1}
        Assert.That(Handlers.Budget.Add(From) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, From.Guid, Nothing), [Is].True)
        Dim Into As New VbmBudgetItem With {.Name = "Move into", .Version = 1, .DateDue = New Date(2033, 6, 30), .DisplayIndex = Handlers.Budget.FindListForManager.Count + 1}
        Assert.That(Handlers.Budget.Add(Into) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, Into.Guid, Nothing), [Is].True)
        Dim Moved As New VbmBudgetGroupItem With {.Name = "Moved", .ParentGuid = From.Guid, .ParentType = VbmBudgetGroupParentType.Budget, .DisplayIndex = 1}
        Assert.That(Handlers.BudgetGroup.Add(Moved) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Group, Moved.Guid, From.Guid), [Is].True)
        Dim Staying As New VbmBudgetGroupItem With {.Name = "Staying", .ParentGuid = Into.Guid, .ParentType = VbmBudgetGroupParentType.Budget, .DisplayIndex = 1}
        Assert.That(Handlers.BudgetGroup.Add(Staying) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Group, Staying.Guid, Into.Guid), [Is].True)
        Expand(Connection)
        Dim Source = Budgets(Connection).Single(Function(b) b.Guid = From.Guid)
        Source.SynchroniseChildrenFromDatabase()
        Dim Tree As New TreeView
        Tree.Nodes.Add(New Agora.Console.TreeNodeExtender(Connection))

        Selected = Source.ChildGet(0)
        Assert.That(New CommandItemCut(0).Execute, [Is].True)
        Selected = Budgets(Connection).Single(Function(b) b.Guid = Into.Guid)
        Assert.That(New CommandItemPaste(0).Execute, [Is].True)

        Assert.That(Handlers.BudgetGroup.FindListByParentGuid(Into.Guid).OrderBy(Function(g) g.DisplayIndex).Select(Function(g) g.Name), [Is].EqualTo({"Staying", "Moved"}))
        Assert.That(Handlers.BudgetGroup.FindListByParentGuid(From.Guid), [Is].Empty)
    End Sub

End Class

Imports Agora.SYTAREL

''' <summary>
''' SYTAREL with the engine started against its server tables and sample product (017's
''' src/Database scripts) in a MariaDB database of its own, through ODBC (driver "MariaDB
''' Unicode"). The engine's development-key check stays closed: the fixture begins from the state a
''' passed check leaves (the engine's Main run, the application recorded, its SystemStart) and the
''' gateway's Fenteno objects as its session start builds them after that check, as Needle's
''' tests do; SYTAREL's Needle and Agora facades are the ones a logon leaves.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Partial Public Class SytarelSessionTests

    Inherits NeedleSession

    Protected Overrides ReadOnly Property DatabasePrefix As String
        Get
            Return "AGORA_SYTAREL_TEST_"
        End Get
    End Property

    ''' <summary>SYTAREL's own tables (019's src/Database/Sytarel.sql) in the product's database.</summary>
    <OneTimeSetUp()>
    Public Sub BudgetTablesCreate()
        SqlRun(SERVER & ";Database=" & DATABASE, Script("Sytarel.sql"))
        ' The sample product offers SYTAREL (its ProFlags), which the engine reads as the product's flag.
        Assert.That(Needle.Agora.Direct.LocalClient.Alchemy.Product.Find("Vision"), [Is].False)
        Assert.That(Needle.Agora.Direct.LocalClient.Alchemy.Product.Flags(Agora.Engine.csEngineConstants.LS_CONNECTION_FLAGS.IS_SYTAREL_SUPPORTED, "Vision"), [Is].True)
    End Sub

    ''' <summary>
    ''' The state a logon leaves (SYTAREL's user) and the once-off steps of a connection's first
    ''' expand: the product connection that TreeNodePopulate opens, the filter, the database
    ''' environment and its table handlers.
    ''' </summary>
    Private Function Connect() As TreeItemConnection
        SytarelMain.oNeedle = Needle
        SytarelMain.oAgora = Needle.Agora
        SytarelMain.ConsoleTreeItemIconIndex = New VbmTreeIconIndex
        SytarelMain.User = New VbmUser With {.UserName = "ANNA"}
        Dim Connection As New TreeItemConnection("Vision", "Vision", 0)
        SytarelMain.ConnectionData(0) = Connection
        Dim Con As New ADODB.Connection
        ' The product's connection string on this machine (its DSN-less form).
        Con.Open(SERVER & ";Database=" & DATABASE)
        SytarelMain.ConnectionObject(0) = Con
        SytarelMain.FilterComboMenu(0) = New Agora.Console.ConsoleMenuBarItemComboBox(New CommandFilterComboBoxDetail(0), New List(Of String))
        SytarelMain.FilterComboToolbar(0) = New Agora.Console.ConsoleMenuBarItemComboBox(New CommandFilterComboBoxDetail(0), New List(Of String))
        SytarelMain.FilterComboPopup(0) = New Agora.Console.ConsoleMenuBarItemComboBox(New CommandFilterComboBoxDetail(0), New List(Of String))
        SytarelMain.Filter(0) = New Filter(0)
        SytarelMain.Database(0) = New DatabaseHandlerEnvironment(0)
        SytarelMain.TableHandlers(0) = New DatabaseHandlerEnvironmentTableHandler(0)
        SytarelMain.TableHandlers(0).InitialiseTableHandlers()
        Return Connection
    End Function

    ''' <summary>
    ''' The console tree's product connections (VbmApplication.TreeNodePopulate): a product whose
    ''' settings flag SYTAREL is listed under the application.
    ''' </summary>
    <Test()>
    Public Sub FlaggedProductIsListedInTheTree()
        Dim Application As New VbmApplication
        SytarelMain.ConsoleTreeItemIconIndex = New VbmTreeIconIndex
        Application.ConsolePass(New Agora.Console.ConsoleDetail)
        Dim Root As New TreeItemConnection("Root", "", 9)
        Application.TreeNodePopulate(Root)
        Assert.That(Root.ChildCount, [Is].EqualTo(1))
        Assert.That(CType(Root.ChildGet(0), TreeItemConnection).FentenoProductCode, [Is].EqualTo("Vision"))
    End Sub

    ''' <summary>
    ''' Manage budgets (BudgetManager's add): the budget row, the system table's last-update
    ''' record, the synchronisation record and the audit entry are written in one transaction and
    ''' the budget reads back as the tree reads it.
    ''' </summary>
    <Test()>
    Public Sub BudgetIsCreated()
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim Budget As New VbmBudgetItem With {.Name = "Budget 2025", .Version = 1, .DateDue = New Date(2025, 6, 30)}
        Budget.DisplayIndex = Handlers.Budget.GetMaxDisplayIndex
        Assert.That(Handlers.Budget.Add(Budget), [Is].True)
        Dim Stored = Handlers.Budget.FindByGuid(Budget.Guid)
        Assert.That(Stored.Name, [Is].EqualTo("Budget 2025"))
        Assert.That(Stored.DateDue, [Is].EqualTo(New Date(2025, 6, 30)))
        Assert.That(Handlers.System.Find("LastDisplayChange"), [Is].Not.Null)
    End Sub

    ''' <summary>
    ''' Manage users' add: the user's audit entry says the user was created, as the audit report
    ''' shows it.
    ''' </summary>
    <Test()>
    Public Sub UserAddedIsAuditedAsCreated()
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim User As New VbmUser With {.UserName = "CARLA", .SiteId = "NORTH"}
        Assert.That(Handlers.User.Add(User), [Is].True)

        Dim Report As New ListView
        Handlers.Auditing.BuildAuditReport(User.UserId.ToString, Report)
        Assert.That(Report.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text), [Is].EqualTo({SytarelMain.oAgora.Translate("@CREATED")}))
    End Sub

    ''' <summary>
    ''' Manage budget groups and workbooks: a group under a budget and a workbook in the group
    ''' are written through the table handlers and read back as the tree reads them.
    ''' </summary>
    <Test()>
    Public Sub BudgetGroupAndWorkbookAreStored()
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim Budget As New VbmBudgetItem With {.Name = "Budget 2026", .Version = 1, .DateDue = New Date(2026, 6, 30)}
        Assert.That(Handlers.Budget.Add(Budget), [Is].True)
        Dim Group As New VbmBudgetGroupItem With {.Name = "Sales", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget}
        Assert.That(Handlers.BudgetGroup.Add(Group), [Is].True)
        Assert.That(Handlers.BudgetGroup.IsExistsName(Budget.Guid, "Sales"), [Is].True)
        Dim Workbook As New VbmBudgetFileItemHelperWorkbook
        Workbook.Workbook.Name = "North"
        Workbook.Workbook.FileImage = {1, 2, 3}
        Workbook.File.Name = "North"
        Workbook.File.BudgetGroupGuid = Group.Guid
        Assert.That(Handlers.BudgetFileWorkbookFile.Add(Workbook), [Is].True)

        Dim Stored = Handlers.BudgetFileWorkbookFile.FindListByParentGuid(Group.Guid)
        Assert.That(Stored.Select(Function(w) w.File.Name), [Is].EqualTo({"North"}))
        Assert.That(Stored(0).Workbook.Guid, [Is].EqualTo(Stored(0).File.FileGuid))

        ' A workbook whose file image the database refuses is not stored, nor left pending. The
        ' connection is closed (ending a transaction left open) and the check dropped before the
        ' asserts, so that a failure holds no lock on the table.
        SqlRun(SERVER & ";Database=" & DATABASE, "ALTER TABLE lasAG_GvbmWorkbook ADD CONSTRAINT Refused CHECK (Name <> 'Refused' OR LENGTH(FileImage) < 2)")
        Dim Refused As New VbmBudgetWorkbook With {.Name = "Refused", .FileImage = {1, 2, 3}}
        Dim Added = Handlers.BudgetWorkbook.Add(Refused)
        Dim Pending = Handlers.BudgetWorkbook.FindByGuid(Refused.Guid)
        Connection.Object.Close()
        SqlRun(SERVER & ";Database=" & DATABASE, "ALTER TABLE lasAG_GvbmWorkbook DROP CONSTRAINT Refused")
        Assert.That(Added, [Is].False)
        Assert.That(Pending, [Is].Null)
    End Sub

    ''' <summary>
    ''' A group reordered onto a target that is no longer among its budget's groups (moved to the
    ''' end) goes last under its budget, whatever groups other budgets hold.
    ''' </summary>
    <Test()>
    Public Sub GroupReorderedWithoutItsTargetGoesLastInItsBudget()
        Dim Handlers = Connect().Database.TableHandlers
        Dim Budget As New VbmBudgetItem With {.Name = "Reordered", .Version = 1, .DateDue = New Date(2035, 6, 30)}
        Dim Other As New VbmBudgetItem With {.Name = "Kept in order", .Version = 1, .DateDue = New Date(2035, 6, 30)}
        Assert.That(Handlers.Budget.Add(Budget) AndAlso Handlers.Budget.Add(Other), [Is].True)
        Dim First As New VbmBudgetGroupItem With {.Name = "First", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget, .DisplayIndex = 1}
        Dim Second As New VbmBudgetGroupItem With {.Name = "Second", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget, .DisplayIndex = 2}
        ' The other budget's group comes last in the table by Guid.
        Dim Elsewhere As New VbmBudgetGroupItem With {.Guid = "zzzzzzzzzzzz", .Name = "Elsewhere", .ParentGuid = Other.Guid, .ParentType = VbmBudgetGroupParentType.Budget, .DisplayIndex = 1}
        Assert.That(Handlers.BudgetGroup.Add(First) AndAlso Handlers.BudgetGroup.Add(Second) AndAlso Handlers.BudgetGroup.Add(Elsewhere), [Is].True)

        Assert.That(Handlers.BudgetGroup.Reorder(Budget.Guid, First.Guid, "GONE"), [Is].True)

        Assert.That(Handlers.BudgetGroup.FindListByParentGuid(Budget.Guid).OrderBy(Function(g) g.DisplayIndex).Select(Function(g) g.Name), [Is].EqualTo({"Second", "First"}))
    End Sub

    ''' <summary>
    ''' The schema upgrade from version 1 to 2 renumbers the budget files and writes the budget
    ''' file table's last-update record, so cached budget files are read again.
    ''' </summary>
    <Test()>
    Public Sub SchemaUpgradeFrom1To2MarksTheBudgetFilesUpdated()
        Dim Handlers = Connect().Database.TableHandlers
        SqlRun(SERVER & ";Database=" & DATABASE, "DELETE FROM lasAG_GvbmSystem WHERE Name='LastUpdateBudgetFile'")
        Assert.That(Handlers.BudgetFile.UpgradeSchemaFrom1To2ForData(), [Is].True)
        Assert.That(Handlers.System.Find("LastUpdateBudgetFile"), [Is].Not.Null)
    End Sub

    ''' <summary>
    ''' A group node for a group no longer in the database (shown as "??") is still built, and
    ''' its information pane stays empty.
    ''' </summary>
    <Test()>
    Public Sub GroupGoneFromTheDatabaseStillGetsItsTreeNode()
        Connect()
        Dim Node As New TreeItemGroup("GONE", 0)
        Assert.That(Node.Text, [Is].EqualTo("??"))
        Dim Information As New ListView
        Node.UpdateInformation(Information)
        Assert.That(Information.Items, [Is].Empty)
    End Sub

    ''' <summary>
    ''' Manage user defined fields (the add): the field is stored and the system table's
    ''' last-update record of the user defined fields is written.
    ''' </summary>
    <Test()>
    Public Sub UserDefinedFieldIsAddedUnderItsOwnLastUpdateRecord()
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim Field As New VbmUserDefinedField With {.UdfName = "Region", .UdfType = VbmUdfStyle.String}
        Assert.That(Handlers.UserDefinedFields.Add(Field), [Is].True)
        Assert.That(Handlers.UserDefinedFields.FindByGuid(Field.Guid).UdfName, [Is].EqualTo("Region"))
        Assert.That(Handlers.System.Find("LastUpdateUserDefinedField"), [Is].Not.Null)
    End Sub

    ''' <summary>
    ''' A product connection's extension modules (SytarelExtensionModuleFacade): the generic module
    ''' is loaded by its file name from SYTAREL's folder and made ready for the connection.
    ''' </summary>
    <Test()>
    Public Sub ExtensionModuleIsLoadedByFileName()
        SytarelMain.oNeedle = Needle
        SytarelMain.oAgora = Needle.Agora
        SytarelMain.ConsoleTreeItemIconIndex = New VbmTreeIconIndex
        Dim Connection As New TreeItemConnection("Vision", "Vision", 0)
        SytarelMain.ConnectionData(0) = Connection
        ' The product's configuration with its defaults (no module of the ledger's own required), as
        ' the connection loads it when the product keeps no configuration file.
        Dim Configuration = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(FentenoConfiguration)), FentenoConfiguration)
        Dim DataField = GetType(FentenoConfiguration).GetField("Data", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        DataField.SetValue(Configuration, Activator.CreateInstance(DataField.FieldType, True))
        GetType(FentenoConfiguration).GetMethod("Initialise", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(Configuration, Nothing)
        GetType(TreeItemConnection).GetField("_FentenoConfiguration", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Connection, Configuration)

        Dim Modules As New SytarelExtensionModuleFacade(0)

        Assert.That(Modules.Generic, [Is].Not.Null)
        Assert.That(Modules.Generic.GetType.FullName, [Is].EqualTo("Agora.SYTAREL.SytarelExtensionModule.SYTAREL.Processor"))
        Assert.That(Path.GetFileName(Modules.Generic.GetType.Assembly.Location), [Is].EqualTo("Agora.SYTAREL.SytarelExtensionModule.SYTAREL.dll"))
        Assert.That(Modules.Generic.ProductCode, [Is].EqualTo("Vision"))
        Assert.That(Modules.Fenteno, [Is].Null)
    End Sub

    ''' <summary>
    ''' Automation task RecalculateAll as the console hands it on (VbmApplication's task detail,
    ''' then its task run): SYTAREL starts Excel and logs on silently to its Vision add-in, opens
    ''' each workbook under the task's budget from its stored image, has the add-in recalculate
    ''' it, saves and closes it, and reports success in the task's result, a workbook whose image
    ''' can't be opened reported there as failed; the same task on a budget that doesn't exist fails.
    ''' </summary>
    <Test()>
    Public Sub AutomationRecalculateAllRecalculatesTheBudgetsWorkbooks()
        Dim Application As New VbmApplication
        Dim Console As New Agora.Console.ConsoleDetail
        Dim Result As List(Of String) = Nothing
        AddHandler Console._AutomationTaskWriteErrorFile, Sub(Details) Result = Details
        Application.ConsolePass(Console)
        ' The temporary folder that the application's Initialise makes for the workbooks it opens,
        ' and its mutex that the display check takes.
        Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "Renverex", "SYTAREL"))
        SytarelMain.MutexSytarelApplication = New Threading.Mutex

        ' A budget with a group and a blank workbook, made in an earlier session with its own Excel.
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim Budget As New VbmBudgetItem With {.Name = "Budget 2027", .Version = 1, .DateDue = New Date(2027, 6, 30)}
        Assert.That(Handlers.Budget.Add(Budget) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, Budget.Guid, Nothing), [Is].True)
        Dim Group As New VbmBudgetGroupItem With {.Name = "Costs", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget}
        Assert.That(Handlers.BudgetGroup.Add(Group) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Group, Group.Guid, Budget.Guid), [Is].True)
        Dim Workbook As New VbmBudgetFileItemHelperWorkbook
        SytarelMain.oExcel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass
        Workbook.Workbook.FileImage = SytarelMain.oExcel.GetBlankWorkbook
        SytarelMain.oExcel.Application = Nothing
        Workbook.Workbook.Name = "South.xlsx"
        Workbook.File.Name = "South.xlsx"
        Workbook.File.BudgetGroupGuid = Group.Guid
        Assert.That(Handlers.BudgetFileWorkbookFile.Add(Workbook) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Workbook, Workbook.File.Guid, Group.Guid), [Is].True)
        ' And a workbook whose stored image is no workbook, so that its open fails.
        Dim Broken As New VbmBudgetFileItemHelperWorkbook
        Broken.Workbook.FileImage = {1, 2, 3}
        Broken.File.Name = "West.xlsx"
        Broken.File.BudgetGroupGuid = Group.Guid
        Assert.That(Handlers.BudgetFileWorkbookFile.Add(Broken) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Workbook, Broken.File.Guid, Group.Guid), [Is].True)

        ' The Vision add-in that Excel loads at start-up (its stand-in, on this session's engine).
        Dim Excel As Microsoft.Office.Interop.Excel.ApplicationClass = Nothing
        LsAgXLB.AddIn.Engine = Needle.Agora.Direct.LocalClient.Engine
        Dim AddInLoad As Action(Of Microsoft.Office.Interop.Excel.ApplicationClass) =
            Sub(Xl)
                Excel = Xl
                Xl.Workbooks.Open(Path.Combine(TestContext.CurrentContext.TestDirectory, "LsAgXLB.xla"))
            End Sub
        AddHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, AddInLoad
        Dim Unknown = System.Guid.NewGuid.ToString
        Dim Task As New Agora.Console.AutomationTaskFileForApplications With {
            .ApplicationDetail = New List(Of String) From {"Version|1", "UserName|ANNA", "Password|ANNAsecret1", "Language|0"},
            .TaskList = New List(Of List(Of String)) From {New List(Of String) From {"ConnectionCode|Vision", "TaskName|RecalculateAll", "ObjectGuid|" & Budget.Guid, "ObjectType|0"},
                New List(Of String) From {"ConnectionCode|Vision", "TaskName|RecalculateAll", "ObjectGuid|" & Unknown, "ObjectType|0"}}}
        Try
            Assert.That(Application.AutomationTaskDetailPass(Task), [Is].True)
        Finally
            RemoveHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, AddInLoad
        End Try
        Assert.That(SytarelMain.oExcel.XL.UserName, [Is].EqualTo("ANNA"))
        Assert.That(SytarelMain.oExcel.XL.Password, [Is].EqualTo("secret1"))

        ' The connection's first expand as done: the filter evaluated, its children the budgets.
        Connection.Filter.Evaluate()
        Connection.SynchroniseChildrenFromDatabase()
        GetType(TreeItemConnection).GetField("_IsInitialised", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Connection, True)
        Dim OpenBooks = Excel.Workbooks.Count

        Assert.That(Application.AutomationTaskProcess(), [Is].True)

        Dim Failure = " -- Vision\Budget 2027\Costs\West.xlsx" & SytarelMain.oAgora.Translate("@WB_NOPROC") & " (" & SytarelMain.oAgora.Translate("@ERR_CRITCL_MSG") & ")."
        Assert.That(Result, [Is].EqualTo({"Failed", "Task 0 Succeeded", "South.xlsx (Vision\Budget 2027\Costs\South.xlsx)", "West.xlsx (Vision\Budget 2027\Costs\West.xlsx)", Failure, "Task 1 Failed", "Can't find object " & Unknown}), String.Join(" / ", Result))
        Assert.That(Excel.Workbooks.Count, [Is].EqualTo(OpenBooks))
    End Sub

    ''' <summary>
    ''' Logon's Excel step (ExcelHandler.LogOn, before the session start): SYTAREL starts Excel,
    ''' finds the Vision add-in among its COM add-ins and has it log on; the add-in's user is then
    ''' the one SYTAREL logs on with.
    ''' </summary>
    <Test()>
    Public Sub LogonStartsExcelAndLogsOnThroughTheVisionAddIn()
        Dim Application As New VbmApplication
        SytarelMain.oNeedle = Needle
        SytarelMain.oAgora = Needle.Agora
        ' The Vision add-in, installed: its logon macro is where the user logs on.
        Dim AddInUser = ""
        Dim AddInLoad As Action(Of Microsoft.Office.Interop.Excel.ApplicationClass) =
            Sub(Xl)
                Xl.COMAddIns.Add(New Microsoft.Office.Core.COMAddInClass(ExcelHandler.VisionAddInNameFull12) With {.Connect = True})
                Xl.Macros("LsAgXLB.Logon") = Function(a)
                                                 AddInUser = "ANNA"
                                                 Return Nothing
                                             End Function
                Xl.Macros("LsAgXLB.UserName") = Function(a) AddInUser
            End Sub
        AddHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, AddInLoad
        Try
            Assert.That(SytarelMain.oExcel.LogOn, [Is].EqualTo(Agora.Console.ConsoleApplicationLogonResult.Succeeded))
        Finally
            RemoveHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, AddInLoad
        End Try
        Assert.That(SytarelMain.oExcel.XL.UserName, [Is].EqualTo("ANNA"))
        Assert.That(SytarelMain.oExcel.Application.Visible, [Is].True)
    End Sub

    ''' <summary>
    ''' Budget report print: a budget's report lines (its details, then those of each group and
    ''' workbook below it, each on a page of its own) and the pages they print on.
    ''' </summary>
    <Test()>
    Public Sub BudgetReportPrintsTheBudgetAndEachDescendantOnItsOwnPage()
        ' The console that the application was passed.
        SytarelMain.oConsole = New Agora.Console.ConsoleDetail
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim Budget As New VbmBudgetItem With {.Name = "Budget 2028", .Version = 3, .DateDue = New Date(2028, 6, 30)}
        Assert.That(Handlers.Budget.Add(Budget) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, Budget.Guid, Nothing), [Is].True)
        Dim Group As New VbmBudgetGroupItem With {.Name = "Travel", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget}
        Assert.That(Handlers.BudgetGroup.Add(Group) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Group, Group.Guid, Budget.Guid), [Is].True)
        Dim Workbook As New VbmBudgetFileItemHelperWorkbook
        Workbook.Workbook.FileImage = {1, 2, 3}
        Workbook.File.Name = "West.xlsx"
        Workbook.File.BudgetGroupGuid = Group.Guid
        Assert.That(Handlers.BudgetFileWorkbookFile.Add(Workbook) AndAlso Handlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Workbook, Workbook.File.Guid, Group.Guid), [Is].True)
        Connection.Filter.Evaluate()
        Connection.SynchroniseChildrenFromDatabase()
        ' The report form's tree of the connection.
        Dim Tree As New TreeView
        Tree.Nodes.Add(New Agora.Console.TreeNodeExtender(Connection))
        Dim Item = Enumerable.Range(0, Connection.ChildCount).Select(Function(i) CType(Connection.ChildGet(i), TreeItemBudget)).Single(Function(b) b.Guid = Budget.Guid)

        Dim Lines As New Queue(Of BudgetReportPrintCommand)
        CType(Item, IBudgetReportDocumentPrintable).UpdateQueue(Lines, True, False, False)

        Dim Values = Lines.Where(Function(l) l.Style = BudgetReportDocumentLineStyle.Text2Column).Select(Function(l) l.Value).ToList
        Assert.That(Values, Has.Member("Budget 2028").And.Member("3").And.Member("Travel").And.Member("West.xlsx"))
        Assert.That(Values, Has.Member("Vision\Budget 2028"))
        Assert.That(New PagePrinter(Lines).PageCount, [Is].EqualTo(3))
    End Sub

    ''' <summary>
    ''' A profile from a backup that holds two super field values (the model has three) is
    ''' restored as Restore does it, with the third value blank.
    ''' </summary>
    <Test()>
    Public Sub ProfileFromABackupWithFewerSuperFieldsIsRestored()
        Dim Connection = Connect()
        Dim Reader As New System.Xml.XmlTextReader(New IO.StringReader("<Item><Guid /><Name>North</Name><SuperFieldCount>2</SuperFieldCount><SuperFieldValue>A</SuperFieldValue><SuperFieldValue>B</SuperFieldValue><TemplateGuid /><TransferName /></Item>"))
        Reader.ReadStartElement("Item")
        Dim Profile As New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)
        Profile.Restore(Reader, 2, "")
        Assert.That(Connection.Database.TableHandlers.Profile.Add(Profile), [Is].True)
        Assert.That(Connection.Database.TableHandlers.Profile.FindByGuid(Profile.Guid).SuperFieldValue, [Is].EqualTo({"A", "B", ""}))
    End Sub

    ''' <summary>
    ''' A profile's extension module settings stored with a gap in their item indexes are read
    ''' with each item at its stored index.
    ''' </summary>
    <Test()>
    Public Sub ProfileExtensionDetailWithAGapInItsIndexesIsRead()
        Dim Connection = Connect()
        SqlRun(SERVER & ";Database=" & DATABASE, "INSERT INTO lasAG_GvbmProfileExtend VALUES ('GAPPED', 'Vision', 0, 'Ledger', 'L1', 'LK', 0, 1), ('GAPPED', 'Vision', 5, 'Year', '2025', 'YK', 0, 1)")
        Dim Detail = Connection.Database.TableHandlers.ProfileExtend.GetDetail("GAPPED", "Vision")
        ' As the profile manager takes it for its edit.
        Detail = CType(Detail.Clone, SytarelExtensionModuleProfileDetail)
        Assert.That(Detail.Item.Select(Function(i) i.Value), [Is].EqualTo({"L1", "", "", "", "", "2025"}))
    End Sub

    ''' <summary>
    ''' A user defined field removed from one budget's groups loses its values there only: the
    ''' budget itself and another budget keep theirs.
    ''' </summary>
    <Test()>
    Public Sub UserDefinedFieldRemovedFromOneBudgetsGroupsKeepsTheOtherValues()
        Dim Connection = Connect()
        Dim Handlers = Connection.Database.TableHandlers
        Dim Field As New VbmUserDefinedField With {.UdfName = "Owner", .UdfType = VbmUdfStyle.String}
        Dim Budget As New VbmBudgetItem With {.Name = "Fields A", .Version = 1, .DateDue = New Date(2034, 6, 30)}
        Dim Other As New VbmBudgetItem With {.Name = "Fields B", .Version = 1, .DateDue = New Date(2034, 6, 30)}
        Assert.That(Handlers.UserDefinedFields.Add(Field) AndAlso Handlers.Budget.Add(Budget) AndAlso Handlers.Budget.Add(Other), [Is].True)
        Dim Group As New VbmBudgetGroupItem With {.Name = "Fields group", .ParentGuid = Budget.Guid, .ParentType = VbmBudgetGroupParentType.Budget}
        Assert.That(Handlers.BudgetGroup.Add(Group), [Is].True)
        For Each Item In {Tuple.Create(Budget, VbmBudgetObjectStyle.Budget), Tuple.Create(Budget, VbmBudgetObjectStyle.Group), Tuple.Create(Other, VbmBudgetObjectStyle.Budget)}
            Dim Map As New VbmUserDefinedFieldBudgetItemMap With {.BudgetGuid = Item.Item1.Guid, .UdfGuid = Field.Guid, .ObjectType = Item.Item2, .DisplayIndex = 1}
            Assert.That(Handlers.UserDefinedFieldsBudgetItemMap.Add(Item.Item1, Map, Field), [Is].True)
        Next

        Assert.That(Handlers.UserDefinedFieldsBudgetItemMap.DeleteByBudgetGuid(Budget, Field.Guid, VbmBudgetObjectStyle.Group), [Is].True)

        Dim Values = Function(Item As Object) Handlers.UserDefinedFieldsBudgetItemValue.FindListByObject(New SytarelBudgetObject(Item)).Count
        Assert.That({Values(Group), Values(Budget), Values(Other)}, [Is].EqualTo({0, 1, 1}))
    End Sub

    ''' <summary>
    ''' A stored-file and a workbook node for a guid with no budget file (one deleted meanwhile)
    ''' are built as "??", and their information pane stays empty.
    ''' </summary>
    <Test()>
    Public Sub NodesOfAMissingFileShowAsUnknown()
        Connect()
        Dim Pane As New ListView
        Dim StoredFile As New TreeItemFileStoredFile("NOSUCHFILE", 0)
        StoredFile.UpdateInformation(Pane)
        Dim Workbook As New TreeItemFileWorkbook("NOSUCHFILE", 0)
        Workbook.UpdateInformation(Pane)
        Assert.That({StoredFile.Text, Workbook.Text}, [Is].EqualTo({"??", "??"}))
        Assert.That(Pane.Items, [Is].Empty)
    End Sub

    ''' <summary>
    ''' The report's pages as a print controller asks for them, drawn on a page-sized bitmap (there
    ''' is no printer here).
    ''' </summary>
    Private Class PagePrinter
        Inherits BudgetReportPrintDocument

        Public Sub New(ByVal Lines As Queue(Of BudgetReportPrintCommand))
            MyBase.New(Lines)
        End Sub

        Public Function PageCount() As Integer
            Using Page As New Drawing.Bitmap(850, 1100), Graphics = Drawing.Graphics.FromImage(Page)
                OnBeginPrint(New Drawing.Printing.PrintEventArgs)
                Dim Count = 0
                Do
                    Dim e As New Drawing.Printing.PrintPageEventArgs(Graphics, New Drawing.Rectangle(100, 100, 650, 900), New Drawing.Rectangle(0, 0, 850, 1100), Nothing)
                    OnPrintPage(e)
                    Count += 1
                    If Not e.HasMorePages Then Return Count
                Loop
            End Using
        End Function
    End Class

End Class

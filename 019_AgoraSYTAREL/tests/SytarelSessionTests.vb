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
Public Class SytarelSessionTests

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
        ' The engine decides "supports SYTAREL" from the product definition's connection flags
        ' (Alchemy.Product.Flags). The sample product's definition is read from its database's
        ' catalogue and holds no flags, so the definition is given the flag that a product which
        ' offers SYTAREL carries.
        Assert.That(Needle.Agora.Direct.LocalClient.Alchemy.Product.Find("Vision"), [Is].False)
        Dim Engine = GetType(Agora.Engine.csEngineConstants).Assembly
        Dim Definition = Engine.GetType("Agora.Engine.mdAlchemyThreadShared").GetField("curAlchemyDef", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        Dim Products = CType(Definition.GetType.GetField("Product").GetValue(Definition), Array)
        For i = 1 To Products.Length - 1
            Dim Product = Products.GetValue(i)
            If CStr(Product.GetType.GetField("Code").GetValue(Product)) <> "Vision" Then Continue For
            Dim ConnectionField = Product.GetType.GetField("Connection")
            Dim Connection = ConnectionField.GetValue(Product)
            Dim FlagsField = Connection.GetType.GetField("Flags")
            Dim Flags = If(CType(FlagsField.GetValue(Connection), Boolean()), New Boolean(10) {})
            Flags(Agora.Engine.csEngineConstants.LS_CONNECTION_FLAGS.IS_SYTAREL_SUPPORTED) = True
            FlagsField.SetValue(Connection, Flags)
            ConnectionField.SetValue(Product, Connection)
            Products.SetValue(Product, i)
        Next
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
        Dim Workbook As New VbmBudgetFileItemHelperWorkbook
        Workbook.Workbook.Name = "North"
        Workbook.Workbook.FileImage = {1, 2, 3}
        Workbook.File.Name = "North"
        Workbook.File.BudgetGroupGuid = Group.Guid
        Assert.That(Handlers.BudgetFileWorkbookFile.Add(Workbook), [Is].True)

        Dim Stored = Handlers.BudgetFileWorkbookFile.FindListByParentGuid(Group.Guid)
        Assert.That(Stored.Select(Function(w) w.File.Name), [Is].EqualTo({"North"}))
        Assert.That(Stored(0).Workbook.Guid, [Is].EqualTo(Stored(0).File.FileGuid))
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

End Class

Imports Agora.Console
Imports Agora.SYTAREL

''' <summary>
''' SYTAREL as the Vision Console and its own rules use it: the console finds and creates the
''' application from a setup file, SYTAREL loads its generic extension module by file name, and the
''' filter rules that decide which budgets the tree, dispatch and automation tasks work on.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class SytarelTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory

    ''' <summary>
    ''' The console's steps for a setup file entry (LsSystem.LoadConsoleApplication): the entry that
    ''' SYTAREL's own VisionConsoleSetupFileDetail gives, the check that its assembly holds that
    ''' detail, then the application created by type name as a ConsoleApplication.
    ''' </summary>
    <Test()>
    Public Sub ConsoleLoadsVbmApplicationFromSetupFileEntry()
        Environment.SetEnvironmentVariable("LsAgSytarelDLLFolder", BinDir)
        Dim Handler As New VisionConsoleSetupFileHandler
        Dim Detail = Handler.ExtractVisionConsoleSetupFileDetailFromDll(Path.Combine(BinDir, "Agora.SYTAREL.dll"))
        Assert.That(Detail, [Is].Not.Null)
        Dim AssemblyFile = Environment.ExpandEnvironmentVariables(Detail.AssemblyFile)
        Assert.That(Handler.ExtractVisionConsoleSetupFileDetailFromDll(AssemblyFile), [Is].Not.Null)
        Dim Application = CType(Activator.CreateInstanceFrom(AssemblyFile, Detail.TypeName).Unwrap, ConsoleApplication)
        Assert.That(Application.GetType.FullName, [Is].EqualTo("Agora.SYTAREL.VbmApplication"))
        Assert.That(Application.Data.NameInternal, [Is].EqualTo(Detail.NameInternal))
    End Sub

    ''' <summary>
    ''' A profile's extension module settings with an item more or fewer are a change to save.
    ''' </summary>
    <Test()>
    Public Sub ProfileDetailsWithAnotherItemCountDiffer()
        Dim One As New SytarelExtensionModuleProfileDetail, Two As New SytarelExtensionModuleProfileDetail
        One.Item.Add(New SytarelExtensionModuleProfileItem With {.Name = "Ledger"})
        Two.Item.Add(New SytarelExtensionModuleProfileItem With {.Name = "Ledger"})
        Two.Item.Add(New SytarelExtensionModuleProfileItem With {.Name = "Year"})
        Assert.That(One.Equals(Two), [Is].False)
        Assert.That(Two.Equals(One), [Is].False)
    End Sub

    Private Shared Function Budget(ByVal Guid As String, ByVal Version As Integer, ByVal IsAudit As Boolean, ByVal DateDue As Date) As VbmBudgetItem
        Return New VbmBudgetItem With {.Guid = Guid, .Name = Guid, .Version = Version, .IsAudit = IsAudit, .DateDue = DateDue}
    End Function

    Private Shared Function Condition(ByVal Style As FilterExpressionFilterStyleValue, ByVal [Operator] As FilterExpressionFilterOperatorValue, ByVal Value As Object) As FilterExpression
        Dim Expression As New FilterExpression(0, FilterExpressionStyleValue.Filter)
        Expression.ExpressionFilter.Style.Value = Style
        Expression.ExpressionFilter.Operator.Value = [Operator]
        Expression.ExpressionFilter.Value = Value
        Return Expression
    End Function

    ''' <summary>
    ''' Which budgets a filter lets through (the tree, dispatch and automation work on these).
    ''' </summary>
    Private Shared Function Visible(ByVal Expression As FilterExpression, ByVal ParamArray Budgets() As VbmBudgetItem) As String()
        Dim List As New SortedList(Of String, VbmBudgetItem)
        For Each Item In Budgets
            List.Add(Item.Guid, Item)
        Next
        Dim Files As New SortedList(Of String, Boolean), Groups As New SortedList(Of String, Boolean), Result As New SortedList(Of String, Boolean)
        Assert.That(Expression.Evaluate(New SortedList(Of String, VbmBudgetFileItem), New SortedList(Of String, VbmBudgetGroupItem), List, Files, Groups, Result), [Is].True)
        Return Result.Where(Function(r) r.Value).Select(Function(r) r.Key).ToArray
    End Function

    Private Shared Function Combined(ByVal [Operator] As FilterExpressionLogicalOperatorValue, ByVal Left As FilterExpression, ByVal Right As FilterExpression) As FilterExpression
        Dim Expression As New FilterExpression(0, FilterExpressionStyleValue.Logical)
        Expression.ExpressionLogical.ExpressionLeft = Left
        Expression.ExpressionLogical.ExpressionRight = Right
        Expression.ExpressionLogical.Operator.Value = [Operator]
        Return Expression
    End Function

    ''' <summary>
    ''' "Or" keeps a budget that either side keeps, "And" only one that both keep.
    ''' </summary>
    <Test()>
    Public Sub FilterLogicalOrAndAndCombineBothSides()
        Dim A = Budget("A", 1, True, Date.MinValue), B = Budget("B", 2, False, Date.MinValue), C = Budget("C", 1, False, Date.MinValue)
        Dim VersionTwo = Condition(FilterExpressionFilterStyleValue.BudgetVersion, FilterExpressionFilterOperatorValue.Equals, "2")
        Dim Audited = Condition(FilterExpressionFilterStyleValue.BudgetIsAudit, FilterExpressionFilterOperatorValue.Equals, True)
        Assert.That(Visible(Combined(FilterExpressionLogicalOperatorValue.Or, VersionTwo, Audited), A, B, C), [Is].EqualTo({"A", "B"}))
        Assert.That(Visible(Combined(FilterExpressionLogicalOperatorValue.And, VersionTwo, Audited), A, B, C), [Is].Empty)
        Dim VersionOne = Condition(FilterExpressionFilterStyleValue.BudgetVersion, FilterExpressionFilterOperatorValue.Equals, "1")
        Assert.That(Visible(Combined(FilterExpressionLogicalOperatorValue.And, VersionOne, Audited), A, B, C), [Is].EqualTo({"A"}))
    End Sub

    ''' <summary>
    ''' A due date "on" a day matches at any time of that day; "before" compares the full time.
    ''' </summary>
    <Test()>
    Public Sub FilterDueDateOnDateIgnoresTheTime()
        Dim Late = Budget("Late", 1, False, New Date(2024, 3, 5, 23, 30, 0)), Next_ = Budget("Next", 1, False, New Date(2024, 3, 6, 0, 0, 0))
        Assert.That(Visible(Condition(FilterExpressionFilterStyleValue.DateDue, FilterExpressionFilterOperatorValue.OnDate, New Date(2024, 3, 5)), Late, Next_), [Is].EqualTo({"Late"}))
        Assert.That(Visible(Condition(FilterExpressionFilterStyleValue.DateDue, FilterExpressionFilterOperatorValue.LessThan, New Date(2024, 3, 5, 12, 0, 0)), Late, Next_), [Is].Empty)
    End Sub

    ''' <summary>
    ''' A workbook passes a transfer file name condition when one of its worksheets' names meets
    ''' the operator, not only a name equal to the value.
    ''' </summary>
    <Test()>
    Public Sub FilterTransferFileNameAppliesTheOperatorToEachWorksheet()
        Dim Workbook As New VbmBudgetFileItemHelperWorkbook
        Workbook.Workbook.Worksheets.Add(New VbmBudgetWorksheet With {.TransferFileName = "NORTH.TXT"})
        Workbook.Workbook.Worksheets.Add(New VbmBudgetWorksheet With {.TransferFileName = "SOUTH.TXT"})
        Dim Matches = Function(Value As String) Condition(FilterExpressionFilterStyleValue.WorksheetTransferFileName, FilterExpressionFilterOperatorValue.Contains, Value).ExpressionFilter.EvaluateFileWorkbook(Workbook)
        Assert.That(Matches("SOUTH"), [Is].True)
        Assert.That(Matches("WEST"), [Is].False)
    End Sub

    ''' <summary>
    ''' An automation task whose application detail can't be read (its version is no number) is
    ''' refused, so the console ends the run, and the failure is written to its result.
    ''' </summary>
    <Test()>
    Public Sub AutomationTaskWithUnreadableDetailIsRefused()
        Dim Console As New ConsoleDetail, Written As List(Of String) = Nothing
        AddHandler Console._AutomationTaskWriteErrorFile, Sub(Errors) Written = Errors
        Dim Application As New VbmApplication
        Application.ConsolePass(Console)
        Dim Task As New AutomationTaskFileForApplications With {.ApplicationDetail = New List(Of String) From {"Version|one"}, .TaskList = New List(Of List(Of String))}
        Assert.That(Application.AutomationTaskDetailPass(Task), [Is].False)
        Assert.That(Written.Take(2), [Is].EqualTo({"Failed", "Can't read Task details"}))
    End Sub

End Class

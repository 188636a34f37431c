Imports Agora.Engine

''' <summary>
''' The field members that need the display tree, the control tags and a changed product
''' definition, through the client path (LocalSession behind the gate) and the Alchemy wrappers
''' that csAgora hands on: the tree's field descriptions, a field's SQL, a calculated field's window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayFieldTreeTests

    ''' <summary>
    ''' The session of the running test; each test sets it and the TearDown below stops it.
    ''' </summary>
    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        ' The check lets TearDown run even when a test fails before S is set.
        If S IsNot Nothing Then S.Stop()
        ' Clearing the field means a later test in the fixture never stops the same session a
        ' second time.
        S = Nothing
    End Sub

    ''' <summary>
    ''' Reads the Alchemy wrapper from the current session's local client on each call, so it is
    ''' only usable after a test has set S.
    ''' </summary>
    Private Function Alchemy() As csAlchemyPublic
        Return S.Client.LocalClient.Alchemy
    End Function

    Private Function Warnings() As String
        ' The engine's silent-running error text is passed as the assertion message, so a failed
        ' assertion shows what the engine reported.
        Return S.Client.LocalClient.Engine.System.SilentRunningErrorMessage
    End Function

    <Test>
    Public Sub TheDisplayTreeDescribesEachFieldOfTheTable()
        S = LocalSession.LoggedOn()
        ' Check returns False when the product is accepted; GatewayProductTests shows an unknown
        ' code returning True.
        Assert.That(Alchemy().Product.Check("Vision"), [Is].False)
        Alchemy().System.DisplayTree("SA_REGION", "")
        Dim Descriptions As New List(Of String)
        ' The loop reads Description at each position from where Find(1, True) leaves the tree
        ' until Eof, so the list holds the table's fields in tree order.
        Alchemy().Tree.Find(1, True)
        Do Until Alchemy().Tree.Eof()
            Descriptions.Add(Alchemy().Tree.Description)
            Alchemy().Tree.MoveNext()
        Loop
        ' Exactly two entries are expected, in this order, for SA_REGION on the sample database.
        Assert.That(Descriptions, [Is].EqualTo({"REGION_CODE", "REGION_NAME"}), Warnings)
    End Sub

    <Test>
    Public Sub AFieldsSqlSumsItsTermsTakesItsTagsAndTheConnectionsQuotes()
        S = LocalSession.LoggedOn()
        Dim Tags = Alchemy().ControlTags
        Assert.That(Alchemy().Product.Check("Vision"), [Is].False)
        ' A new field code per run, e.g. TOTAL_ plus the first six hex digits of a GUID in upper
        ' case, so a field inserted by an earlier run cannot clash.
        Dim Code = "TOTAL_" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Tags.DefinitionModifyTableStart()
        ' The formula sums two fields of the {id1} alias and the value of the EXTRA tag; an empty
        ' return string means the insert was accepted.
        Assert.That(Tags.DefinitionModifyTableFieldInsert("SA_ORDER", "", Code, "{FuncSum({id1}.[QTY],{id1}.[PRICE],{TagEXTRA})}", "Quantity and price", "Double", "", 0), [Is].Empty)
        ' False from Execute means the definition change went through; the engine's warnings
        ' explain a True.
        Assert.That(Tags.DefinitionModifyTableExecute(True), [Is].False, Warnings)
        Tags.DefinitionModifyReSync()
        ' The tag gets its value only after the resync; SqlField below replaces {TagEXTRA} with
        ' this 1.
        Tags.Add("EXTRA", "1")

        ' With the first flag True the {id1} aliases are dropped, the terms are joined with + and
        ' the field names take the connection's backquotes.
        Dim Sql = Alchemy().Field.SqlField("SA_ORDER." & Code, True, False)
        Assert.That(Sql, [Is].EqualTo("(`QTY`+`PRICE`+1)"), Warnings)
        Dim Rs = Tags.ConnectionOpenRecordSet("SELECT SUM(" & Sql & ") FROM SA_ORDER")
        ' The SQL is run as it comes back, so the sum of QTY+PRICE+1 over every order on the
        ' sample data must be 123.75.
        Assert.That(CDec(Rs.Fields(0).Value), [Is].EqualTo(123.75D))
        Rs.Close()
        ' Without RemoveAliase the aliases stay for the caller's join.
        Assert.That(Alchemy().Field.SqlField("SA_ORDER." & Code, False, True), [Is].EqualTo("({id1}.`QTY`+{id1}.`PRICE`+1)"))
    End Sub

    <Test>
    Public Sub ACalculatedFieldsWindowShowsItsFormulaAndOtherFieldsAreRefused()
        S = LocalSession.LoggedOn()
        Assert.That(Alchemy().Product.Check("Vision"), [Is].False)
        Assert.That(Alchemy().Field.CalculatedWindow("SA_ORDER.AMOUNT"), [Is].True)
        Assert.That(Warnings.Replace("`", ""), Does.Contain("AMOUNT" & vbLf & "QTY * PRICE"))
        Assert.That(Alchemy().Field.CalculatedWindow("SA_ORDER.QTY"), [Is].True)
        Assert.That(Warnings, Does.Contain("Not a calculated field 'SA_ORDER.QTY'"))
    End Sub

End Class

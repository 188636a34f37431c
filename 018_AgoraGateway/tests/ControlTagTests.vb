Imports Agora.Engine

''' <summary>
''' The engine's control tags through the client path (LocalSession, behind the licence gate):
''' control-tag sections and session states on the sample product, a buffer's tags and SQL
''' filters, the pool of extra connections, and a change of the product's definition.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ControlTagTests

    ''' <summary>
    ''' NUnit keeps one fixture instance for all tests, so this field carries each test's session
    ''' until TearDown.
    ''' </summary>
    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        ' Runs after failed tests too. Resetting the field to Nothing keeps a later teardown from
        ' stopping the same session twice.
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    Private Function Tags() As csAlchemyControlTags
        Return S.Client.LocalClient.Alchemy.ControlTags
    End Function

    Private Function TagValue(ByVal Code As String) As String
        ' Find returns False when the tag exists and makes it the current tag. Value then reads
        ' that current tag, so Find must come first.
        Assert.That(Tags.Find(Code), [Is].False, "tag " & Code)
        Return Tags.Value
    End Function

    ''' <summary>
    ''' The engine's accumulated silent error text, passed as the failure message of the assertions
    ''' that use it.
    ''' </summary>
    Private Function Warnings() As String
        Return S.Client.LocalClient.Engine.System.SilentRunningErrorMessage
    End Function

    <Test>
    Public Sub AControlTagSectionSetsTagsFromTheSampleProductAndASessionStateOverridesThem()
        S = LocalSession.LoggedOn()
        ' The GO line splits the section into statements that run in order. Each result column
        ' becomes a tag named by its alias, so the second statement can use {TagREGION} from the
        ' first.
        Dim Section = "SELECT CUST_NAME AS TOPNAME, REGION FROM SA_CUSTOMER WHERE CUST_CODE = 'C001'" & vbLf & "GO" & vbLf &
                      "SELECT COUNT(*) AS REGIONCOUNT FROM SA_CUSTOMER WHERE REGION = '{TagREGION}'"
        ' Here True is success, unlike Find and SessionStateSet, where False is success. A section
        ' with an unknown tag returns False.
        Assert.That(S.Client.Fenteno.Product.ControlTagSectionExecute(Section), [Is].True, Warnings)
        Assert.That({TagValue("TOPNAME"), TagValue("REGION"), TagValue("REGIONCOUNT")}, [Is].EqualTo({"Alder Trading", "NORTH", "2"}))
        ' The user session's products (codes in capitals) line up with the definition's.
        Assert.That(Warnings, Does.Not.Contain("do not match"))

        ' The session state replaces the REGION value that the section set.
        Assert.That(Tags.SessionStateSet("SELECT 'SOUTH' AS REGION"), [Is].False, Warnings)
        ' The lower-case name finds the tag set as REGION.
        Assert.That(TagValue("region"), [Is].EqualTo("SOUTH"))
        ' The session buffer lists each tag as its name, a tab and its value.
        Assert.That(Tags.SessionBufferGet(), Does.Contain("REGION" & vbTab & "SOUTH"))
    End Sub

    <Test>
    Public Sub ABuffersTagsSpecialAndPlatformTagsAreResolved()
        S = LocalSession.LoggedOn()
        ' False is success, and the product's code then fills {ProductCode} below.
        Assert.That(S.Client.LocalClient.Alchemy.Product.Check("Vision"), [Is].False)
        Tags.Add("LIMIT", "5")
        ' Only the {MYSQLStart}…{MYSQLEnd} block survives with its contents. The other two
        ' platform blocks are dropped whole, and {Cm} becomes a comma.
        Dim Sql = "SELECT '{ProductCode}' AS P, {TagLIMIT} AS L{MYSQLStart}, 'my' AS M{MYSQLEnd}{MsStart}, 'ms' AS M{MsEnd}{OracleStart} FROM DUAL{OracleEnd}, 'a{Cm}b' AS C"
        ' Sql is rewritten in place through its argument.
        Tags.ResolveAndAdjustSqlBuffer(Sql)
        Assert.That(Sql, [Is].EqualTo("SELECT 'Vision' AS P, 5 AS L, 'my' AS M, 'a,b' AS C"))
    End Sub

    <Test>
    Public Sub ASecondPooledConnectionIsAddedUsedAndReleased()
        S = LocalSession.LoggedOn()
        Assert.That(S.Client.LocalClient.Alchemy.Product.Check("Vision"), [Is].False)
        ' Reads the first column of the first row on whatever connection the tags currently hold.
        ' NULL and Nothing both come back as "".
        Dim Read = Function(Sql As String) As String
                       Dim Rs = Tags.ConnectionOpenRecordSet(Sql)
                       Dim Value = Rs.Fields(0).Value
                       Rs.Close()
                       Return If(IsDBNull(Value) OrElse Value Is Nothing, "", CStr(Value))
                   End Function
        Dim Own = Read("SELECT CONNECTION_ID()")
        ' The variable is set through the product's connection and read through the tags' record
        ' set, which shows both go over the same connection.
        S.Client.Fenteno.Product.ConnectionExecute("SET @own = 3")
        Assert.That(Read("SELECT @own"), [Is].EqualTo("3"))

        ' An id above zero is a new pool entry. The assertion treats zero or less as failure.
        Dim Id = Tags.ConnectionPoolAdd("", "")
        Assert.That(Id, [Is].GreaterThan(0S), Warnings)
        ' False is success. With AutoRelease False, the entry stays active until
        ' ConnectionPoolOff.
        Assert.That(Tags.ConnectionPoolIndexSet(Id, False), [Is].False)
        Assert.That(Tags.ConnectionPoolActiveID(), [Is].EqualTo(Id))
        S.Client.Fenteno.Product.ConnectionExecute("SET @pooled = 7")
        ' A different connection id, and @pooled seen only there, show the statement ran on the
        ' pooled connection.
        Assert.That(Read("SELECT CONNECTION_ID()"), [Is].Not.EqualTo(Own))
        Assert.That(Read("SELECT @pooled"), [Is].EqualTo("7"))
        Assert.That(S.Client.Fenteno.Product.ConnectionPoolsActive(), [Is].True)

        Tags.ConnectionPoolOff()
        ' After ConnectionPoolOff, reads are back on the own connection, where @pooled was never
        ' set.
        Assert.That({Read("SELECT CONNECTION_ID()"), Read("SELECT @pooled")}, [Is].EqualTo({Own, ""}))

        ' Set with AutoRelease, the pooled connection is let go after one use.
        Assert.That(Tags.ConnectionPoolIndexSet(Id, True), [Is].False)
        ' This one read still reaches the pooled connection, whose variable kept its value, and
        ' the entry is then released.
        Assert.That(Read("SELECT @pooled"), [Is].EqualTo("7"))
        Assert.That(Tags.ConnectionPoolActive(), [Is].False)

        Assert.That(Tags.ConnectionPoolDelete(Id), [Is].False)
        ' After the delete, selecting the id fails, and True is failure.
        Assert.That(Tags.ConnectionPoolIndexSet(Id, True), [Is].True)
    End Sub

    <Test>
    Public Sub ATableAndAFieldAddedToTheProductAreFoundByAQuery()
        S = LocalSession.LoggedOn()
        Assert.That(S.Client.LocalClient.Alchemy.Product.Check("Vision"), [Is].False)
        ' The random suffix gives each run a table code and a field code not already in the
        ' definition.
        Dim Code = "SA_CLIENT_" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Dim Field = "CODE_" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        ' Start opens a batch of changes. Each Add returns "" on success or a message, Execute
        ' returns False on success, and only after ReSync do the queries below find the new table
        ' and field.
        Tags.DefinitionModifyTableStart()
        ' The new table code is laid over the existing SA_CUSTOMER table, so it reads the same
        ' rows.
        Assert.That(Tags.DefinitionModifyTableAdd(Code, "", "SA_CUSTOMER", "Clients", ""), [Is].Empty)
        Assert.That(Tags.DefinitionModifyTableFieldAdd("NAME", "CUST_NAME", "Client name", "String", "VARCHAR", 60), [Is].Empty)
        ' Inserts the new field into the existing SA_CUSTOMER definition, placed by CUST_NAME and
        ' mapped to the CUST_CODE column.
        Assert.That(Tags.DefinitionModifyTableFieldInsert("SA_CUSTOMER", "CUST_NAME", Field, "CUST_CODE", "Code again", "String", "VARCHAR", 10), [Is].Empty)
        Assert.That(Tags.DefinitionModifyTableExecute(), [Is].False, Warnings)
        Tags.DefinitionModifyReSync()

        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", Code)
        Query.OutputList.Add("NAME", csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING)
        Dim Rows As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null)
        ' Names sorted ascending through the new table's NAME field.
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))), [Is].EqualTo({"Alder Trading", "Birch Supplies", "Cedar Works"}))

        Query = New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add(Field, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_DESCENDING)
        Result = S.Client.Fenteno.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null)
        ' The same codes come back in descending order through the inserted field.
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))), [Is].EqualTo({"C003", "C002", "C001"}))
    End Sub

    <Test>
    Public Sub AnUnknownTagAnUnknownPoolIdAndAFieldOutsideTheDatabaseAreRefused()
        S = LocalSession.LoggedOn()
        ' False is failure here. The warning names the unresolved tag, and ECHO is never set, so
        ' Find returns True.
        Assert.That(S.Client.Fenteno.Product.ControlTagSectionExecute("SELECT '{TagNO_SUCH_TAG}' AS ECHO"), [Is].False)
        Assert.That(Warnings, Does.Contain("NO_SUCH_TAG"))
        Assert.That(Tags.Find("ECHO"), [Is].True)

        ' Starts as a non-null value so the assertion below shows that an unknown id clears it.
        Dim Connection As Object = "not cleared"
        Assert.That(Tags.ConnectionPoolObjectGet(999, Connection), [Is].True)
        Assert.That(Connection, [Is].Null)
        ' Both calls fail on an unknown id, and True is failure.
        Assert.That({Tags.ConnectionPoolIndexSet(999), Tags.ConnectionPoolDelete(999)}, [Is].EqualTo({True, True}))

        Dim Code = "SA_BAD_" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Tags.DefinitionModifyTableStart()
        ' A code already in the definition is refused with a message.
        Assert.That(Tags.DefinitionModifyTableAdd("SA_CUSTOMER", "", "SA_CUSTOMER", "", ""), Does.Contain("already exists"))
        Assert.That(Tags.DefinitionModifyTableAdd(Code, "", "SA_CUSTOMER", "", ""), [Is].Empty)
        ' An unknown column passes at the FieldAdd step. It is reported at Execute as table and
        ' column, yet the new table code is still added.
        Assert.That(Tags.DefinitionModifyTableFieldAdd("GHOST", "NO_SUCH_COLUMN", "", "String", "VARCHAR", 10), [Is].Empty)
        Assert.That(Tags.DefinitionModifyTableExecute(), [Is].True)
        Assert.That(Warnings, Does.Contain("SA_CUSTOMER.NO_SUCH_COLUMN"))
        Assert.That(S.Client.LocalClient.Alchemy.Table.Find(Code), [Is].True)
    End Sub

End Class

Imports Agora.Engine

''' <summary>
''' A second product, HG, on a MariaDB database of its own (agora_second_product, made here) beside
''' Vision, used before Vision: each product's own control tags and mapped user, and its table
''' lookups run on its own database.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewaySecondProductTests

    ''' <summary>
    ''' The same name serves to build and drop the database and as the DatabaseName handed to
    ''' LocalSession, so product HG runs its lookups on this database and not on the sample one.
    ''' </summary>
    Private Const PRODUCT_DATABASE As String = "agora_second_product"
    Private S As LocalSession

    ''' <summary>
    ''' The product database made afresh; the engine's product definitions, which it keeps for the
    ''' whole process (mdAlchemyThreadShared), put back to none, as a program's process starts.
    ''' </summary>
    <SetUp>
    Public Sub DatabaseMake()
        ' Reflection reaches the engine's non-public shared field curAlchemyDef. Being shared, it
        ' outlives each session, so a definition loaded by an earlier test would stay and HG would
        ' not be met afresh.
        Dim Definitions = GetType(csAlchemyBase).Assembly.GetType("Agora.Engine.mdAlchemyThreadShared").GetField("curAlchemyDef", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        ' Activator.CreateInstance of the field's own type puts an empty instance in place of
        ' whatever was loaded before.
        Definitions.SetValue(Nothing, Activator.CreateInstance(Definitions.FieldType))
        ' Drop before create, so each test starts on an empty database even when an earlier
        ' teardown never ran.
        LocalSession.SqlRun(LocalSession.SERVER, "DROP DATABASE IF EXISTS " & PRODUCT_DATABASE & ";CREATE DATABASE " & PRODUCT_DATABASE)
        ' The connection string names the new database so the tables land there. HG_ZONE holds
        ' three zones, two of them EAST. The two-column index lets the composite foreign key from
        ' HG_SITE refer to (ZONE_CODE, AREA), since the primary key covers ZONE_CODE alone.
        LocalSession.SqlRun(LocalSession.SERVER & ";Database=" & PRODUCT_DATABASE,
            "CREATE TABLE HG_ZONE (ZONE_CODE VARCHAR(10) NOT NULL PRIMARY KEY, ZONE_NAME VARCHAR(60) NOT NULL, AREA VARCHAR(10) NOT NULL);" &
            "INSERT INTO HG_ZONE VALUES ('Z1', 'Harbour', 'EAST'), ('Z2', 'Hills', 'WEST'), ('Z3', 'Meadow', 'EAST');" &
            "CREATE INDEX HG_ZONE_AREA ON HG_ZONE (ZONE_CODE, AREA);" &
            "CREATE TABLE HG_SITE (SITE_NO INT NOT NULL PRIMARY KEY, ZONE VARCHAR(10) NOT NULL, AREA VARCHAR(10) NOT NULL," &
            " CONSTRAINT FK_SITE_ZONE FOREIGN KEY (ZONE, AREA) REFERENCES HG_ZONE (ZONE_CODE, AREA));" &
            "INSERT INTO HG_SITE VALUES (1, 'Z1', 'EAST'), (2, 'Z2', 'WEST')")
    End Sub

    ''' <summary>
    ''' The session is stopped before the product database is dropped.
    ''' </summary>
    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
        LocalSession.SqlRun(LocalSession.SERVER, "DROP DATABASE IF EXISTS " & PRODUCT_DATABASE)
    End Sub

    Private Function Alchemy() As csAlchemyPublic
        Return S.Client.LocalClient.Alchemy
    End Function

    ''' <summary>
    ''' The engine's collected silent-running error text, used as assertion text so a failed step
    ''' shows the engine's own reason.
    ''' </summary>
    Private Function Warnings() As String
        Return S.Client.LocalClient.Engine.System.SilentRunningErrorMessage
    End Function

    ''' <summary>
    ''' Find returns False when the tag exists, so the assertion demands the tag. Value is then read
    ''' for that found tag, e.g. "ZONE" gives "Z1" once the HG state is set.
    ''' </summary>
    Private Function TagValue(ByVal Code As String) As String
        Assert.That(Alchemy.ControlTags.Find(Code), [Is].False, "tag " & Code & " / " & Warnings())
        Return Alchemy.ControlTags.Value
    End Function

    <Test>
    Public Sub EachProductUsedOutOfConnectionOrderGivesItsOwnTagsAndMappedUser()
        ' HG is started and used before Vision, so the products are met out of their connection
        ' order.
        S = LocalSession.Start("HG", PRODUCT_DATABASE)
        ' ANNA is mapped to the HG user anna.hg. Vision has no such mapping and keeps ANNA.
        S.Dismissing(Function() S.Client.LocalClient.Engine.User.CommitDirectMapping("ANNA", "HG", True, True, "anna.hg", "Anna on HG", "", ""))
        Dim Message As String = "", Developer As String = ""
        Assert.That(S.Dismissing(Function() S.Client.Users.Logon("ANNA", "secret1", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer)), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Tags = Alchemy.ControlTags

        Assert.That(Alchemy.Product.Check("HG"), [Is].False, Warnings)
        ' The SELECT's column name becomes a tag and its value the tag's value: ZONE = Z1.
        Assert.That(Tags.SessionStateSet("SELECT 'Z1' AS ZONE"), [Is].False, Warnings)
        Assert.That({TagValue("ZONE"), Tags.UserID}, [Is].EqualTo({"Z1", "anna.hg"}))

        ' Switching to Vision must give Vision's tags and user: REGION = NORTH and the unmapped
        ' ANNA.
        Assert.That(Alchemy.Product.Check("Vision"), [Is].False, Warnings)
        Assert.That(Tags.SessionStateSet("SELECT 'NORTH' AS REGION"), [Is].False, Warnings)
        Assert.That({TagValue("REGION"), Tags.UserID}, [Is].EqualTo({"NORTH", "ANNA"}))
        ' Find returning True means ZONE is absent, so HG's tag is not visible under Vision.
        Assert.That(Tags.Find("ZONE"), [Is].True)

        ' Back on HG, ZONE still holds Z1 without being set again, and Vision's REGION stays out
        ' of sight.
        Assert.That(Alchemy.Product.Check("HG"), [Is].False, Warnings)
        Assert.That({TagValue("ZONE"), Tags.UserID}, [Is].EqualTo({"Z1", "anna.hg"}))
        Assert.That(Tags.Find("REGION"), [Is].True)
        Assert.That(Warnings, Does.Not.Contain("mismatch").And.Not.Contain("do not match"))
    End Sub

    <Test>
    Public Sub ATableLookupOfTheSecondProductListsItsRowsAndTheFilteredLookupItsSubset()
        S = LocalSession.LoggedOn("HG", PRODUCT_DATABASE)
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "HG", "HG_SITE")
        Query.OutputList.Add("HG_SITE.SITE_NO")
        Dim Result = S.Client.Fenteno.Query.Validate(Query)
        Assert.That(Result.Item, [Is].Null)
        ' ZONE's lookup lists HG_ZONE rows as code|name through the foreign key: all three zones.
        Assert.That(GatewayFieldTests.LookupRows(S, "HG_SITE.ZONE"), [Is].EqualTo({"Z1|Harbour", "Z2|Hills", "Z3|Meadow"}))
        ' With AREA = EAST added and the query validated again, the lookup narrows to Z1 and Z3,
        ' the two EAST zones.
        Query.FilterList.Add("HG_SITE.AREA", "EAST", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Result = S.Client.Fenteno.Query.Validate(Query)
        Assert.That(Result.Item, [Is].Null)
        Assert.That(GatewayFieldTests.LookupRows(S, "HG_SITE.ZONE"), [Is].EqualTo({"Z1|Harbour", "Z3|Meadow"}))
    End Sub

End Class

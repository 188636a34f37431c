Imports Agora.Engine

''' <summary>
''' The sample clients' products SS4 and SS5 (SampleProduct.sql, installed as DataLinks on the
''' sample database): their super table DB, marked in the catalogue, and its super field DbC.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewaySampleProductTests

    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    Private Shared Function Feedback(ByVal List As csDtoQueryFeedBackList) As String
        If List Is Nothing OrElse List.Item Is Nothing Then Return ""
        Return String.Join(" / ", List.Item.Select(Function(i) i.Category.ToString & ": " & i.UserMessage & " " & i.DeveloperMessage))
    End Function

    <Test>
    Public Sub TheSuperTableMarkedForAProductGivesItsSuperFieldsAndTheirValues()
        S = LocalSession.LoggedOn("SS5")
        Dim Fields As csDtoFieldList = Nothing
        Dim Result = S.Client.Fenteno.Query.MandatoryFiltersGet(New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5"), True, Fields)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Fields.Item.Select(Function(f) f.CodePath & "|" & f.Category.ToString), [Is].EqualTo({"SS5.DB.DBC|IS_SUPER_FIELD"}))
        Dim Values As csDtoQuerySuperFieldValueList = Nothing
        Result = S.Client.Fenteno.Query.SuperFieldValuesGet("SS5", Values)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Values.Item.Select(Function(v) v.CodePath & "|" & v.Code), [Is].EqualTo({"SS5.DB.DBC|DEM", "SS5.DB.DBC|PK1"}))
        ' Vision reads the same database, but the table is not marked as its super table.
        Result = S.Client.Fenteno.Query.SuperFieldValuesGet("Vision", Values)
        Assert.That(Values.Item, [Is].Null, Feedback(Result))
    End Sub

    <Test>
    Public Sub AProductTableIsQueriedByItsSuperField()
        S = LocalSession.LoggedOn("SS4")
        Dim Rs As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.ExecuteSQL("select * from [SS4.CA] where [DbC]='DEM'", Rs)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Rs.Item.Select(Function(r) String.Join("|", r.Value)), [Is].EqualTo({"DEM|1000|Bank|B", "DEM|4000|Sales|P"}))
    End Sub

End Class

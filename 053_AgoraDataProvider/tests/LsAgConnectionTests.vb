Imports NUnit.Framework
Imports Agora.DataProvider

<TestFixture>
Public Class LsAgConnectionTests

    <Test>
    Public Sub OpenWithoutAReachableServiceFailsAfterItsRetriesAndStaysClosed()
        ' Port 9 on the loopback answers no SOAP: every pooled session start fails.
        Dim cn As New LsAgConnection("URL=http://127.0.0.1:9/Agora.WS/Alrivik.asmx;USERNAME=system;PASSWORD=x;LANGUAGE=ENGLISH")
        ' Open must throw InvalidOperationException once the session cannot be started, and the
        ' failed attempt must leave the state Closed rather than half-open.
        Assert.Throws(Of InvalidOperationException)(Sub() cn.Open())
        Assert.AreEqual(ConnectionState.Closed, cn.State)
    End Sub

    <Test>
    Public Sub AValueWithEqualsSignsAndTheKeysAfterABadFlagAreRead()
        ' The internal connection type is reached by reflection, and GetUninitializedObject builds
        ' it without running any constructor, so only the fields set here hold values.
        Dim T = GetType(LsAgConnection).Assembly.GetType("Agora.DataProvider.InternalConnection")
        Dim Con = Runtime.Serialization.FormatterServices.GetUninitializedObject(T)
        Dim Any = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        ' POOLED=yes comes first, and the keys after it must still be read; the password value
        ' holds '=' characters, which the assertions below require to stay part of the value.
        T.GetField("mConnectionString", Any).SetValue(Con, "POOLED=yes;USERNAME=ANNA;PASSWORD=c2VjcmV0MQ==")
        T.GetMethod("ParseConnectionString", Any).Invoke(Con, {""})
        Assert.AreEqual("ANNA", T.GetField("mUserName", Any).GetValue(Con))
        Assert.AreEqual("c2VjcmV0MQ==", T.GetField("mPassword", Any).GetValue(Con))
    End Sub

    <Test>
    Public Sub EachValueIsPutInOnceAndUnsignedNumbersGoUnquoted()
        ' Without a session the query fails, and the error carries the command as it was sent.
        Dim Cmd As New LsAgCommand("SELECT [A] FROM [B] WHERE [M] = @Mail AND [S] = @Site AND [N] = @No", New LsAgConnection())
        Cmd.Parameters.Add(New LsAgParameter("@Mail", "bob@Site.com"))
        Cmd.Parameters.Add(New LsAgParameter("@Site", "Main"))
        ' Strings are wrapped in single quotes, while this unsigned UShort goes in bare as 7.
        Cmd.Parameters.Add(New LsAgParameter("@No", CUShort(7)))
        Dim Failure = Assert.Throws(Of Exception)(Sub() Cmd.ExecuteReader())
        ' Substitution happens before the query is sent, so the rewritten text shows up in the
        ' error even though no session exists.
        StringAssert.Contains("WHERE [M] = 'bob@Site.com' AND [S] = 'Main' AND [N] = 7", Failure.Message)
    End Sub

    <Test>
    Public Sub AStringHoldingAQuoteMarkerGoesInAsOneLiteral()
        Dim Cmd As New LsAgCommand("SELECT [A] FROM [B] WHERE [N] = @Name AND [R] = @Region AND [L] IN (@List)", New LsAgConnection())
        ' In the expected text, the quote in the first value is doubled and the markers leave no
        ' characters of their own, so the value gives the single literal 'O''Neil Jr'.
        Cmd.Parameters.Add(New LsAgParameter("@Name", "O'Neil {/qt}Jr{/qt}"))
        Cmd.Parameters.Add(New LsAgParameter("@Region", "{/^qt}SOUTH"))
        ' The list value does not come out as one literal: it becomes two quoted items, 'A''' and
        ' 'B', with the comma kept between them.
        Cmd.Parameters.Add(New LsAgParameter("@List", "{/qt}A'{/qt},{/qt}B{/qt}"))
        Dim Failure = Assert.Throws(Of Exception)(Sub() Cmd.ExecuteReader())
        StringAssert.Contains("WHERE [N] = 'O''Neil Jr' AND [R] = 'SOUTH' AND [L] IN ('A''','B')", Failure.Message)
    End Sub

End Class

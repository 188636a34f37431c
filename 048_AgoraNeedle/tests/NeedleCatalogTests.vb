''' <summary>
''' Needle's catalogue check (IsTableExists) through its facade, which asks the gateway for the
''' current product's database engine, on the engine session of NeedleTests (the engine starts
''' once a process).
''' </summary>
Partial Public Class NeedleTests

    <Test()>
    Public Sub IsTableExistsFindsATableOfTheDatabaseAndNoOther()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Try
            Assert.That(Needle.Agora.Fenteno.IsTableExists(Connection, "SA_CUSTOMER"), [Is].True)
            Assert.That(Needle.Agora.Fenteno.IsTableExists(Connection, "SA_NO_SUCH_TABLE"), [Is].False)
        Finally
            Needle.Agora.Fenteno.ConnectionClose(Connection)
        End Try
    End Sub

End Class

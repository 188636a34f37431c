''' <summary>
''' Needle's catalogue check (IsTableExists) through its facade, which asks the gateway for the
''' current product's database engine, on the engine started behind its licence gate against the
''' sample database (NeedleSession).
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class NeedleCatalogTests

    Inherits NeedleSession

    Protected Overrides ReadOnly Property DatabasePrefix As String
        Get
            Return "AGORA_NEEDLE_CATALOG_TEST_"
        End Get
    End Property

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

Imports Agora.ReportingServices.Extension
Imports DP = Microsoft.ReportingServices.DataProcessing

<TestFixture>
Public Class ExtensionTests

    ''' <summary>
    ''' The example's job, the report server's part, against the running web service: its session
    ''' start is refused (the engine refuses the placeholder key), so Open fails with the
    ''' extension's first line over the service's own refusal, and the example ends with code 1.
    ''' </summary>
    <Test>
    Public Sub ReportServerRunAgainstTheWebServiceAnswersTheRefusal()
        Using Service As New WebService()
            Dim ConnStr = "URL=" & Service.Url & ";USERNAME=system;PASSWORD=x;LANGUAGE=ENGLISH"
            Dim Conn As DP.IDbConnectionExtension = New Connection()
            Conn.ConnectionString = ConnStr
            Dim ex = Assert.Throws(Of Exception)(Sub() Conn.Open())
            StringAssert.StartsWith("Error opening connection ..." & vbCrLf, ex.Message)
            StringAssert.Contains("LS_SESSION_START.ERROR_START", ex.Message)

            Dim Err As New StringWriter
            Dim Saved = Console.Error
            Console.SetError(Err)
            Try
                Assert.AreEqual(1, Agora.ReportingServices.Extension.Example.ReportServer.Main({ConnStr, "SELECT [A] FROM [B] WHERE [A] = @Region", "@Region=North"}))
            Finally
                Console.SetError(Saved)
            End Try
            StringAssert.StartsWith("Error opening connection ...", Err.ToString())
        End Using
    End Sub

    ''' <summary>
    ''' GetParameters lists each @name followed by whitespace, a comma, a closing parenthesis or
    ''' the end of the text, with an empty value, in order and with repeats; a text without names
    ''' gives Nothing.
    ''' </summary>
    <Test>
    Public Sub GetParametersParsesAtNames()
        Dim Cmd As DP.IDbCommand = New Connection().CreateCommand()
        Cmd.CommandText = "SELECT [A] FROM [B] WHERE [A] = @Region" & vbCrLf & "AND [C] = @Year AND [D] = @Region"
        Dim Found = CType(Cmd, DP.IDbCommandAnalysis).GetParameters()
        Dim Names As New List(Of String)
        For Each P As DP.IDataParameter In Found
            Names.Add(P.ParameterName)
            Assert.AreEqual("", P.Value)
        Next
        Assert.AreEqual({"@Region", "@Year", "@Region"}, Names.ToArray())

        Cmd.CommandText = "SELECT [A] FROM [B] WHERE [A] IN (@Region,@Year)"
        Names.Clear()
        For Each P As DP.IDataParameter In CType(Cmd, DP.IDbCommandAnalysis).GetParameters()
            Names.Add(P.ParameterName)
        Next
        Assert.AreEqual({"@Region", "@Year"}, Names.ToArray())

        Cmd.CommandText = "SELECT [A] FROM [B] WHERE [E] = 'x@y.z'"
        Assert.IsNull(CType(Cmd, DP.IDbCommandAnalysis).GetParameters())
    End Sub

    ''' <summary>
    ''' The command's parameters reach the provider's reader, which puts each value in place of its
    ''' @name (longest name first) before the query goes to the session. Without an open session
    ''' the query fails, and the provider's error carries the command as it was sent; the
    ''' schema-only reader takes the same way.
    ''' </summary>
    <Test>
    Public Sub ExecuteReaderSubstitutesParametersAndFailsWithoutASession()
        Dim Cmd As DP.IDbCommand = New Connection().CreateCommand()
        Cmd.CommandText = "SELECT [A] FROM [B] WHERE [A] = @Region AND [C] = @RegionCode"
        Dim P = Cmd.CreateParameter()
        P.ParameterName = "@Region"
        P.Value = "North"
        P = Cmd.CreateParameter()
        P.ParameterName = "@RegionCode"
        P.Value = 5
        Dim Rows = Assert.Throws(Of Exception)(Sub() Cmd.ExecuteReader(DP.CommandBehavior.SingleResult))
        Dim Schema = Assert.Throws(Of Exception)(Sub() Cmd.ExecuteReader(DP.CommandBehavior.SchemaOnly))
        Dim Sent = vbCrLf & "SELECT [A] FROM [B] WHERE [A] = 'North' AND [C] = 5"
        StringAssert.EndsWith(Sent, Rows.Message)
        StringAssert.EndsWith(Sent, Schema.Message)
    End Sub

End Class

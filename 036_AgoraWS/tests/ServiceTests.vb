''' <summary>
''' The web service as a client reaches it: SOAP over HTTP to Alrivik.asmx and Admin.asmx, served
''' from the part's own web folder. Every session start passes the engine's key check with the
''' key that the service's workers hand it; the engine refuses that key, and the service answers
''' with the engine's refusal.
''' </summary>
<TestFixture()>
Public Class ServiceTests

    Private Const NS_ALRIVIK As String = "http://www.vendor.example/Agora.WS/Alrivik"
    Private Const NS_ADMIN As String = "http://www.renverex.example/Agora.WS/Admin"
    Private mService As WebService

    <OneTimeSetUp()>
    Public Sub ServiceStart()
        mService = New WebService
    End Sub

    <OneTimeTearDown()>
    Public Sub ServiceStop()
        mService.Dispose()
    End Sub

    Private Shared Function EngineVersion() As String
        Dim Engine = Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "src", "bin", "Agora.Engine.dll")
        Return Reflection.AssemblyName.GetAssemblyName(Engine).Version.ToString
    End Function

    <Test()>
    Public Sub AlrivikAnswersHelloWorldPingAndVersionBuild()
        Assert.AreEqual("Hello World2", mService.Post("Alrivik.asmx", NS_ALRIVIK, "HelloWorld", "").InnerText)
        Assert.AreEqual("buffer 1", mService.Post("Alrivik.asmx", NS_ALRIVIK, "Ping", "<TestBuffer>buffer 1</TestBuffer>").InnerText)
        Assert.AreEqual(EngineVersion(), mService.Post("Alrivik.asmx", NS_ALRIVIK, "VersionBuild", "").InnerText)
        Assert.AreEqual("buffer 2", mService.Post("Admin.asmx", NS_ADMIN, "Ping", "<TestBuffer>buffer 2</TestBuffer>").InnerText)
    End Sub

    <Test()>
    Public Sub SessionStartAnswersWithTheEnginesRefusal()
        Dim Answer = mService.Post("Alrivik.asmx", NS_ALRIVIK, "SessionStart",
            "<SessionID /><ClientReference>test</ClientReference><SessionControl>ASSIGN_ID</SessionControl><DevKey /><ErrorMessage />")
        Dim Response = Answer("SessionStartResponse", NS_ALRIVIK)

        Assert.AreEqual("ERROR_START", Response("SessionStartResult", NS_ALRIVIK).InnerText)
        StringAssert.Contains("Invaild development key", Response("ErrorMessage", NS_ALRIVIK).InnerText)
        Assert.AreNotEqual("", Response("SessionID", NS_ALRIVIK).InnerText)
    End Sub

    ''' <summary>
    ''' A call with a session id that the service does not hold is refused with a SOAP fault.
    ''' </summary>
    <Test()>
    Public Sub UnknownSessionIdIsRefused()
        Assert.AreEqual("False", mService.Post("Alrivik.asmx", NS_ALRIVIK, "SessionIsValid", "<SessionID>no-such-session</SessionID>").InnerText)

        Dim Fault = mService.Post("Alrivik.asmx", NS_ALRIVIK, "LanguageGet", "<SessionID>no-such-session</SessionID>")("Fault", "http://schemas.xmlsoap.org/soap/envelope/")
        Assert.IsNotNull(Fault)
        StringAssert.Contains("Invalid Agora.WS Web Service Session ID when calling LanguageGet", Fault("faultstring").InnerText)
    End Sub

    ''' <summary>
    ''' Admin's session report: the versions, and no products, because the report's own session
    ''' start is refused by the engine.
    ''' </summary>
    <Test()>
    Public Sub AdminSessionReportGet()
        Dim Report = mService.Post("Admin.asmx", NS_ADMIN, "AdminSessionReportGet", "")("AdminSessionReportGetResponse", NS_ADMIN)("AdminSessionReportGetResult", NS_ADMIN)

        Assert.AreEqual(EngineVersion(), Report("VersionBuild", NS_ADMIN).InnerText)
        Assert.AreEqual("0", Report("Sessions", NS_ADMIN)("Active", NS_ADMIN)("Count", NS_ADMIN).InnerText)
        Assert.AreEqual("", Report("Products", NS_ADMIN).InnerText)
    End Sub

End Class

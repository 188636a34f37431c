<TestFixture>
Public Class SetupFileTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory

    ''' <summary>What the generator's handler writes, the console's handler reads back (the shipped empty setup included).</summary>
    <Test>
    Public Sub SetupFileRoundTrip()
        Dim target As String = Path.Combine(Path.GetTempPath(), "agora_console_roundtrip.vcsf")
        Dim d As New Agora.Console.ConsoleApplicationDetail
        d.NameInternal = "App" : d.AssemblyFile = "App.dll" : d.TypeName = "App.Main"
        d.ConsoleTreeDisplayName = "Application" : d.ConsoleTreeIconFile = "App.ico"
        Dim h As New Agora.Console.VisionConsoleSetupFileHandler
        Assert.That(h.Write(target, New Collections.Generic.List(Of Agora.Console.ConsoleApplicationDetail)({d})), [Is].True)
        Dim back = h.Read(target)
        Assert.That(back.Count, [Is].EqualTo(1))
        Assert.That(back(0).TypeName, [Is].EqualTo("App.Main"))
        Assert.That(h.Read(Path.Combine(BinDir, "Console.vcsf")).Count, [Is].EqualTo(0))
        File.Delete(target)
    End Sub
End Class

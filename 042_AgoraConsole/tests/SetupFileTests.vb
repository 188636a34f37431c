<TestFixture>
Public Class SetupFileTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory

    ''' <summary>What the generator's handler writes, the console's handler reads back.</summary>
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
        File.Delete(target)
    End Sub

    ''' <summary>The shipped setup file lists the console applications that build; from the repository root (the README's start) each assembly holds its setup detail.</summary>
    <Test>
    Public Sub ShippedSetupFileNamesTheBuiltApplications()
        Dim h As New Agora.Console.VisionConsoleSetupFileHandler
        Dim Shipped = h.Read(Path.Combine(BinDir, "Console.vcsf"))
        Assert.That(Shipped.Select(Function(d) d.NameInternal), [Is].EqualTo({"ReportDesk", "SYTAREL", "VSetup"}))
        Dim Here = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetFullPath(Path.Combine(BinDir, "../../../.."))
        Try
            For Each d In Shipped
                Dim Detail = h.ExtractVisionConsoleSetupFileDetailFromDll(d.AssemblyFile)
                Assert.That(Detail, [Is].Not.Null, d.AssemblyFile)
                Assert.That(Detail.NameInternal, [Is].EqualTo(d.NameInternal))
                Assert.That(Detail.TypeName, [Is].EqualTo(d.TypeName))
            Next
        Finally
            Environment.CurrentDirectory = Here
        End Try
    End Sub
End Class

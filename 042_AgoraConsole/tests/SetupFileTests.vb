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
            ' Report Desk's document handlers stand where it reads Documents.xml, beside it, as an install places them.
            Dim Folder = Path.GetDirectoryName(Shipped(0).AssemblyFile)
            Dim Handlers = Xml.Linq.XDocument.Load(Path.Combine(Folder, "Documents.xml")).Descendants("AssemblyName").Select(Function(e) e.Value).ToList()
            Assert.That(Handlers.Count, [Is].EqualTo(9))
            Assert.That(Handlers.Where(Function(f) Not File.Exists(Path.Combine(Folder, f))), [Is].Empty)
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

    ''' <summary>
    ''' The generator (043), started with /vcsf as an install runs it, in a process of its own behind the gate (the
    ''' client settings that the setup leaves), writes a setup file naming the console plug-ins 013, 019 and 033 from
    ''' their build folders, each found with what it needs beside it.
    ''' </summary>
    <Test>
    Public Sub GeneratorWritesASetupFileNamingThePlugIns()
        Dim Root = Path.GetFullPath(Path.Combine(BinDir, "../../../.."))
        Dim Dlls = {"013_AgoraConsoleSetup/src/bin/Debug/Agora.Console.Setup.dll", "019_AgoraSYTAREL/src/bin/Debug/Agora.SYTAREL.dll",
                    "033_AgoraReportDeskGUIConsole/src/bin/Debug/Agora.ReportDesk.GUI.Console.dll"}.Select(Function(d) Path.Combine(Root, d)).ToArray()
        Dim Target = Path.Combine(Path.GetTempPath(), "agora_generated_" & Guid.NewGuid.ToString("N") & ".vcsf")
        Dim Session As New LocalSession
        Session.InstallPrepare()
        Try
            Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, "ConsoleSetupFileGenerator.exe") & """ /vcsf """ & Target & """ " & String.Join(" ", Dlls.Select(Function(d) """" & d & """"))) With {.UseShellExecute = False}
            Start.EnvironmentVariables("MONO_IOMAP") = "all"
            Using Screen As New OwnDisplay
                Start.EnvironmentVariables("DISPLAY") = Screen.Name
                Using Run = Process.Start(Start)
                    Screen.WaitForExit(Run, 180, "The generator did not end")
                    Assert.That(Run.ExitCode, [Is].EqualTo(0), String.Join(" / ", Screen.Closed))
                End Using
            End Using
            Dim Written = New Agora.Console.VisionConsoleSetupFileHandler().Read(Target)
            Assert.That(Written.Select(Function(d) d.NameInternal), [Is].EqualTo({"VSetup", "SYTAREL", "ReportDesk"}))
            Assert.That(Written(2).TypeName, [Is].EqualTo("Agora.ReportDesk.GUI.Console.ReportDeskConsole"))
        Finally
            If File.Exists(Target) Then
                File.SetAttributes(Target, FileAttributes.Normal)
                File.Delete(Target)
            End If
            Session.Stop()
        End Try
    End Sub
End Class

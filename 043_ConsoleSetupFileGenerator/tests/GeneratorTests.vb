Imports Agora.Console

''' <summary>
''' The generator's command line, run as the program in a process of its own on a display of its
''' own, with the client settings store and install folder as the setup leaves them (018's
''' LocalSession); the plug-in is SYTAREL's (019) from its build folder.
''' </summary>
<TestFixture()>
Public Class GeneratorTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory
    Private Shared ReadOnly Plugin As String = Path.GetFullPath(Path.Combine(BinDir, "../../../../019_AgoraSYTAREL/src/bin/Debug/Agora.SYTAREL.dll"))
    Private Session As LocalSession
    Private Target As String

    <OneTimeSetUp()>
    Public Sub Prepare()
        Session = New LocalSession
        Session.InstallPrepare()
    End Sub

    <OneTimeTearDown()>
    Public Sub Finish()
        Session.Stop()
    End Sub

    <SetUp()>
    Public Sub TargetName()
        Target = Path.Combine(Path.GetTempPath(), "agora_generator_" & Guid.NewGuid.ToString("N"))
    End Sub

    <TearDown()>
    Public Sub TargetDelete()
        For Each Name In {Target & ".vcsf", Target & ".vcal"}
            If File.Exists(Name) Then
                File.SetAttributes(Name, FileAttributes.Normal)
                File.Delete(Name)
            End If
        Next
    End Sub

    Private Shared Function Generate(ByVal Arguments As String, ByRef Output As String) As Integer
        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, "ConsoleSetupFileGenerator.exe") & """ " & Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using Screen As New OwnDisplay
            Start.EnvironmentVariables("DISPLAY") = Screen.Name
            Using Run = Process.Start(Start)
                Dim Text = Run.StandardOutput.ReadToEndAsync()
                Screen.WaitForExit(Run, 120, "The generator did not end")
                Run.WaitForExit()
                Output = Text.Result
                Return Run.ExitCode
            End Using
        End Using
    End Function

    ''' <summary>/vcsf writes a read-only setup file (its extension added) that lists the plug-in as its setup detail names it (the install's folder variable).</summary>
    <Test()>
    Public Sub SetupFileFromPluginDll()
        Dim Output As String = ""
        Assert.That(Generate("/vcsf """ & Target & """ """ & Plugin & """", Output), [Is].EqualTo(0), Output)
        Assert.That(File.GetAttributes(Target & ".vcsf") And FileAttributes.ReadOnly, [Is].EqualTo(FileAttributes.ReadOnly))
        Dim Back = New VisionConsoleSetupFileHandler().Read(Target & ".vcsf")
        Assert.That(Back.Select(Function(d) d.NameInternal & "|" & d.TypeName & "|" & d.AssemblyFile),
                    [Is].EqualTo({"SYTAREL|Agora.SYTAREL.VbmApplication|%LsAgSytarelDLLFolder%\Agora.SYTAREL.dll"}))
    End Sub

    <Test()>
    Public Sub ApplicationLocationsFileFromPluginDll()
        Dim Output As String = ""
        Assert.That(Generate("/vcal """ & Target & ".vcal"" """ & Plugin & """", Output), [Is].EqualTo(0), Output)
        Assert.That(File.ReadAllLines(Target & ".vcal"), [Is].EqualTo({Plugin}))
    End Sub

    ''' <summary>A DLL that is no console application is refused: usage text, exit code 1, no file.</summary>
    <Test()>
    Public Sub ADllWithoutASetupDetailIsRefused()
        Dim Output As String = ""
        Dim Other = GetType(VisionConsoleSetupFileHandler).Assembly.Location
        Assert.That(Generate("/vcsf """ & Target & """ """ & Other & """", Output), [Is].EqualTo(1))
        Assert.That(Output, Does.StartWith("Usage:").And.Contains("Parameter is not a Vision Console Application - " & Other))
        Assert.That(File.Exists(Target & ".vcsf"), [Is].False)
    End Sub

End Class

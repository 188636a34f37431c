Imports System.Xml.Linq

''' <summary>
''' The Vision Console's automation (`Agora.Console.exe setup.vcsf task.vcas`): the console's own
''' Main in a process of its own (its task path ends the process), behind the gate through the
''' test-side launcher (tests/Launcher), on the shipped Console.vcsf's Report Desk and SYTAREL (its
''' Setup starts a session of its own as the console makes it, which meets the engine's key check,
''' so it stays out of these runs); each test reads the .vcar result that the run leaves beside the
''' task file. The install, client settings store and users (ANNA / secret1) are those the setup
''' leaves (018's LocalSession), SYTAREL's tables in the product's database.
''' </summary>
<TestFixture()>
Public Class AutomationTests

    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", ".."))
    Private Session As LocalSession
    Private SetupFile As String
    ''' <summary>The message boxes of the last run ("title: text", lines joined by " / ").</summary>
    Private Windows As New List(Of String)
    ''' <summary>How the next task file is written (DisableFormatting: no whitespace between elements).</summary>
    Private Layout As SaveOptions = SaveOptions.None

    <OneTimeSetUp()>
    Public Sub InstallPrepare()
        Session = LocalSession.Start()
        LocalSession.SqlRun(LocalSession.SERVER & ";Database=" & Session.DATABASE, File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "Sytarel.sql")))
        Dim Setup = XElement.Load(Path.Combine(Root, "042_AgoraConsole", "src", "Console.vcsf"))
        Setup.Elements("ConsoleApplicationDetail").Where(Function(d) d.Element("NameInternal").Value = "VSetup").Remove()
        Setup.SetAttributeValue("Count", Setup.Elements("ConsoleApplicationDetail").Count)
        SetupFile = Path.Combine(Path.GetTempPath(), "agora_console_automation_" & Guid.NewGuid.ToString("N") & ".vcsf")
        Setup.Save(SetupFile)
    End Sub

    <OneTimeTearDown()>
    Public Sub InstallRemove()
        File.Delete(SetupFile)
        Session.Stop()
    End Sub

    ''' <summary>
    ''' Writes the task file (version 1, the application's internal Name, its detail and tasks), runs
    ''' the console with the setup file and the task from the repository root (the setup file's
    ''' paths are from there), and returns the lines of the .vcar result (Nothing if none).
    ''' </summary>
    Private Function Automate(ByVal Name As String, ByVal Detail As XElement, ParamArray Tasks() As XElement) As String()
        Dim Task = Path.Combine(Path.GetTempPath(), "agora_console_automation_" & Guid.NewGuid.ToString("N") & ".vcas")
        Dim Result = Path.ChangeExtension(Task, ".vcar")
        Call New XElement("AutomationCommand", New XElement("Application", New XElement("Version", 1), New XElement("ApplicationName", Name)),
                          Detail, New XElement("TaskList", Tasks)).Save(Task, Layout)
        Dim Launcher = Path.Combine(Root, "042_AgoraConsole", "tests", "Launcher", "bin", "Debug", "AgoraConsole.Launcher.exe")
        Dim Start As New ProcessStartInfo("mono", """" & Launcher & """ """ & SetupFile & """ """ & Task & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = Root}
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Try
            ' A run whose X display could not be opened (now and then, as the display comes up) runs once more.
            For Attempt = 1 To 2
                Dim Errors As New Text.StringBuilder
                Windows.Clear()
                Using Screen As New OwnDisplay
                    Start.EnvironmentVariables("DISPLAY") = Screen.Name
                    Using Run = Process.Start(Start)
                        ' Its output is read, so that it never waits on a full pipe.
                        AddHandler Run.ErrorDataReceived, Sub(Sender, E) Errors.AppendLine(E.Data)
                        AddHandler Run.OutputDataReceived, Sub(Sender, E)
                                                               If E.Data IsNot Nothing AndAlso E.Data.StartsWith("window: ") Then SyncLock Windows : Windows.Add(E.Data.Substring(8)) : End SyncLock
                                                           End Sub
                        Run.BeginOutputReadLine()
                        Run.BeginErrorReadLine()
                        Screen.WaitForExit(Run, 240, "The console did not end its automation run")
                        Run.WaitForExit()
                    End Using
                End Using
                If Not Errors.ToString().Contains("Could not open display") Then Exit For
            Next
            Assert.That(File.Exists(Task), [Is].False, "the task file is used up")
            Return If(File.Exists(Result), File.ReadAllLines(Result), Nothing)
        Finally
            File.Delete(Task)
            File.Delete(Result)
        End Try
    End Function

    Private Shared Function SytarelDetail(ByVal Password As String) As XElement
        Return New XElement("ApplicationDetail", New XElement("Version", 1), New XElement("UserName", "ANNA"), New XElement("Password", "ANNA" & Password), New XElement("Language", 0))
    End Function

    Private Shared Function SytarelTask(ByVal Name As String) As XElement
        Return New XElement("Task", New XElement("ConnectionCode", "Vision"), New XElement("TaskName", Name), New XElement("ObjectGuid", "B0000000001"), New XElement("ObjectType", 0))
    End Function

    ''' <summary>
    ''' SYTAREL's RecalculateAll: SYTAREL starts Excel (its stand-in) and logs on silently through the
    ''' Vision add-in, logs on to the engine, lists the product that offers SYTAREL, opens its
    ''' connection and expands it for the task, then runs the task and writes its result. The
    ''' expand refuses the sample product's MariaDB database (SYTAREL's connection takes MS-SQL and
    ''' Oracle only, with a warning), so the task finds no connection to run on.
    ''' </summary>
    <Test()>
    Public Sub SytarelRecalculateAllRunsAfterItsSilentLogon()
        Dim Lines = Automate("SYTAREL", SytarelDetail("secret1"), SytarelTask("RecalculateAll"))
        Assert.That(Lines, [Is].EqualTo({"1", "Failed", "Task 0 Failed", "Can't find connection Vision"}))
        Assert.That(Windows, Has.Some.Contains("TreeItemConnection.InitialiseConnection / Unhandled database type"), String.Join(" | ", Windows))
    End Sub

    ''' <summary>A wrong password: the Vision add-in refuses the silent logon and the task is not run.</summary>
    <Test()>
    Public Sub SytarelTaskWithAWrongPasswordFailsAtTheLogon()
        Dim Lines = Automate("SYTAREL", SytarelDetail("wrong"), SytarelTask("RecalculateAll"))
        Assert.That(Lines, [Is].EqualTo({"1", "Failed", Session.Client.Culture.TransMes("@LOGON_XL_FAIL")}))
    End Sub

    ''' <summary>Report Desk takes no task details (the console application's default): the run ends with no result.</summary>
    <Test()>
    Public Sub ReportDeskTaskEndsWithoutResult()
        Assert.That(Automate("ReportDesk", New XElement("ApplicationDetail", New XElement("Version", 1)), New XElement("Task", New XElement("TaskName", "Publish"))), [Is].Null)
    End Sub

    <Test()>
    Public Sub TaskForAnApplicationNotInTheSetupFails()
        Assert.That(Automate("Missing", New XElement("ApplicationDetail", New XElement("Version", 1))), [Is].EqualTo({"1", "Failed", "Can't find application Missing"}))
    End Sub

    ''' <summary>A task file without whitespace between its elements is read whole: the name after Version counts.</summary>
    <Test()>
    Public Sub TaskFileWithoutWhitespaceIsReadWhole()
        Layout = SaveOptions.DisableFormatting
        Try
            Assert.That(Automate("Missing", New XElement("ApplicationDetail", New XElement("Version", 1))), [Is].EqualTo({"1", "Failed", "Can't find application Missing"}))
        Finally
            Layout = SaveOptions.None
        End Try
    End Sub

End Class

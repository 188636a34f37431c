Imports System.Reflection
Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' The Vision Console's jobs on the console of this test process (ConsoleHost: the shipped
''' setup file's Report Desk, SYTAREL and Setup behind the engine's licence gate): its explorer
''' and tree, File New, Open and Save, Manage Console Applications from Installed.vcal, Help >
''' About, an application's Log off and Log on, Setup's tree with its panels, and a file inserted
''' into Report Desk through its document handler.
''' </summary>
<TestFixture()>
Public Class ConsoleTests

    Private Shared ReadOnly BinDir As String = TestContext.CurrentContext.TestDirectory

    <OneTimeSetUp()>
    Public Sub ConsoleStart()
        ConsoleHost.Start()
    End Sub

    <SetUp()>
    Public Sub MessagesClear()
        ConsoleHost.Messages.Clear()
        ConsoleHost.Unanswered()
    End Sub

    Private Shared Function Shipped() As List(Of ConsoleApplicationDetail)
        Return New VisionConsoleSetupFileHandler().Read(ConsoleHost.SetupFile)
    End Function

    ''' <summary>The tree lists the setup file's applications under their translated names.</summary>
    <Test()>
    Public Sub ExplorerShowsTheSetupFilesApplications()
        Dim Names = ConsoleHost.Applications()
        Assert.That(Names, [Is].EqualTo(Shipped().Select(Function(d) ConsoleHost.Agora.Translate(d.ConsoleTreeDisplayName))), String.Join(" / ", ConsoleHost.Messages))
        Assert.That(Names(0), [Is].EqualTo("Report Desk"))
        Assert.That(Names.Where(Function(n) n.StartsWith("@")), [Is].Empty)
        ConsoleHost.OnUi(Sub() Assert.That(ConsoleHost.Tree().Nodes.Count, [Is].EqualTo(1)))
    End Sub

End Class

Imports Agora.Console

''' <summary>
''' The tests' own console application (a plug-in as 013, 019 and 033 are; none of those builds yet):
''' the setup detail the console and the generator look for by the assembly's name, and the
''' application it names. Its automation run writes the task's rows back through the console; it logs
''' off and on when asked, and refuses to finish while a test says so.
''' </summary>
Public Class VisionConsoleSetupFileDetail
    Implements IVisionConsoleSetupFileDetail

    Public ReadOnly Property NameInternal As String Implements IVisionConsoleSetupFileDetail.NameInternal
        Get
            Return "TestApplication"
        End Get
    End Property

    Public ReadOnly Property AssemblyFile As String Implements IVisionConsoleSetupFileDetail.AssemblyFile
        Get
            Return GetType(TestApplication).Assembly.Location
        End Get
    End Property

    Public ReadOnly Property TypeName As String Implements IVisionConsoleSetupFileDetail.TypeName
        Get
            Return GetType(TestApplication).FullName
        End Get
    End Property

    Public ReadOnly Property ConsoleTreeDisplayName As String Implements IVisionConsoleSetupFileDetail.ConsoleTreeDisplayName
        Get
            Return "Test Application"
        End Get
    End Property

    Public ReadOnly Property ConsoleTreeIconFile As String Implements IVisionConsoleSetupFileDetail.ConsoleTreeIconFile
        Get
            Return Path.Combine(Path.GetDirectoryName(AssemblyFile), "Blank.ico")
        End Get
    End Property
End Class

Public Class TestApplication
    Inherits ConsoleApplication

    Private _Console As ConsoleDetail
    Private _Task As AutomationTaskFileForApplications
    Private _IsLoggedOn As Boolean = True

    Public Sub New()
        MyBase.New("TestApplication")
    End Sub

    Public Overrides Sub ConsolePass(ByVal Console As ConsoleDetail)
        _Console = Console
    End Sub

    Public Overrides Sub ConsoleApplicationPass(ByVal ConsoleApplication As ConsoleApplication)
    End Sub

    Public Overrides Function IsLoggedOnWhenConsoleInitialises() As ConsoleApplicationLogonResult
        Return ConsoleApplicationLogonResult.Succeeded
    End Function

    Public Overrides Function Logon() As ConsoleApplicationLogonResult
        _IsLoggedOn = True
        Return ConsoleApplicationLogonResult.Succeeded
    End Function

    Public Overrides Function Logoff() As Boolean
        _IsLoggedOn = False
        Return True
    End Function

    Public Overrides Sub Initialise()
    End Sub

    Public Overrides ReadOnly Property IsLoggedOn As Boolean
        Get
            Return _IsLoggedOn
        End Get
    End Property

    Public Shared IsFinishRefused As Boolean
    Public Shared FinishAsked As Integer

    Public Overrides Function IsFinishAllowed() As Boolean
        FinishAsked += 1
        Return Not IsFinishRefused
    End Function

    Public Overrides Sub Finish()
    End Sub

    Public Overrides Sub TreeNodePopulate(ByVal ConsoleTreeItem As ConsoleTreeItem)
    End Sub

    Public Overrides Function AutomationTaskDetailPass(ByVal ConsoleDetail As AutomationTaskFileForApplications) As Boolean
        _Task = ConsoleDetail
        Return True
    End Function

    Public Overrides Function AutomationTaskProcess() As Boolean
        Dim Result As New List(Of String) From {"Success"}
        For Each Task In _Task.TaskList
            Result.Add(String.Join(";", Task))
        Next
        _Console.AutomationTaskWriteResultFile(Result)
        Return True
    End Function
End Class

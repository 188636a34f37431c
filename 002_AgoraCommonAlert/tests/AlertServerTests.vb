Imports System.IO
Imports System.Threading
Imports Agora.Common.Alert
Imports Agora.Common.Alert.Tasks
Imports Agora.Common.Alert.TaskManager

''' <summary>
''' Alert tasks sent to the Alert server replacement (started here on 127.0.0.1, a free port) and
''' read, run and removed again through the part's own request classes.
''' </summary>
<TestFixture>
Public Class AlertServerTests

    ''' <summary>
    ''' One server serves the whole fixture, so tasks and IDs added by one test stay stored for the
    ''' tests after it.
    ''' </summary>
    Private _server As Agora.AlertServer.AlertServer
    Private _dir As String

    <OneTimeSetUp>
    Public Sub StartServer()
        _server = New Agora.AlertServer.AlertServer(New Agora.AlertServer.TaskStore(Nothing))
        ' Port 0 asks for any free port, and every request below reads the port back from
        ' _server.Port.
        _server.Start("127.0.0.1", 0)
        ' The GUID makes the folder unique per run, and StopServer deletes it with all its files.
        _dir = Path.Combine(Path.GetTempPath(), "alert-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_dir)
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        _server.Stop()
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>
    ''' Each test builds a fresh request because AlertRequest keeps adding entries.
    ''' </summary>
    Private Function NewRequest() As AlertRequest
        Dim r As New AlertRequest(RequestTypes.RequestData)
        r.ComputerName = "127.0.0.1"
        r.Port = _server.Port
        Return r
    End Function

    ' Adds the task as the Report Desk console does and returns its new ID.
    Private Function AddTask(ByVal task As Alert_Task) As Integer
        Dim r As AlertRequest = NewRequest()
        ' The task's send buffer is turned into its one-line safe form so its line breaks fit
        ' inside one entry value.
        r.Add("Add New Task", Common.Convert_TextToSafe(task.Get_SendBuffer()))
        Dim response As String = Common.SendRequest(r)
        Assert.AreNotEqual("ERROR", response)
        ' A failed add answers "ERROR". Otherwise the first nine characters of the reply are
        ' skipped and the rest is parsed as the new ID.
        Return CInt(response.Substring(9))
    End Function

    Private Function NewTask(ByVal description As String) As Alert_Task
        Dim task As New Alert_Task(12345, "tester", "tester", "")
        task.Description = description
        task.ModifiedBy = "tester"
        ' A fixed ModifiedDate lets the round trip compare it exactly.
        task.ModifiedDate = New Date(2026, 3, 4, 5, 6, 7)
        Return task
    End Function

    Private Function WaitForRun(ByVal taskID As Integer) As ScheduleData
        Dim info As New AlertScheduleInfo()
        info.Computer = "127.0.0.1"
        info.Port = _server.Port
        info.ID = taskID
        ' This polls up to 200 times, 50 ms apart, for about ten seconds in all. It accepts only
        ' exactly one listed run that is no longer executing.
        For i As Integer = 1 To 200
            Dim runs As List(Of ScheduleData) = info.getSchedule()
            If runs.Count = 1 AndAlso runs(0).s <> AlertScheduleInfo.StatType.Is_Executing Then Return runs(0)
            Thread.Sleep(50)
        Next
        Assert.Fail("the run did not finish")
        ' Assert.Fail throws, so this line never runs. A Function still needs its Return.
        Return Nothing
    End Function

    <Test>
    Public Sub Task_RoundTripsThroughTheServer()
        Dim task As Alert_Task = NewTask("Nightly copy")
        ' A CRLF inside Notes checks that line breaks survive the trip to the server and back.
        task.Notes = "first line" & vbCrLf & "second line"
        Dim copy As New Functions.FunctionCopy()
        copy.Source_Filename = "/tmp/a.txt"
        copy.Destination_Filename = "/tmp/b.txt"
        task.Processes.AddNew(copy)
        task.Processes.AddNew(New Alert_Task_CommandLine("echo done"))
        Dim mail As New Alert_Task_Email("Body" & vbCrLf & "text", "Report", True, False)
        ' One address is in the "Name{[address]}" form and one is bare, so both parse paths in
        ' Addresses_AddNew are exercised.
        mail.Addresses_AddNew("Sales{[sales@example.org]}", Alert_EMail.EMAIL_SEND_AS.AS_TO)
        mail.Addresses_AddNew("boss@example.org", Alert_EMail.EMAIL_SEND_AS.AS_CC)
        task.Processes.AddNew(mail)

        Dim id As Integer = AddTask(task)

        Dim r As AlertRequest = NewRequest()
        r.Add("Request Task Details", CStr(id))
        Dim back As Alert_Task = Common.FromBuffer(Common.SendRequest(r))
        Assert.IsNotNull(back)
        Assert.AreEqual(id, back.TaskID)
        Assert.AreEqual("Nightly copy", back.Description)
        Assert.AreEqual("tester", back.CreatedBy)
        Assert.AreEqual(task.ModifiedDate, back.ModifiedDate)
        Assert.AreEqual(task.Notes, back.Notes)
        Assert.AreEqual(3, back.Processes.Count)
        ' Steps come back in the order they were added, numbered from 1.
        Dim copyBack As Functions.FunctionCopy = CType(back.Processes.GetProcess(1), Functions.FunctionCopy)
        Assert.AreEqual("/tmp/a.txt", copyBack.Source_Filename)
        Assert.AreEqual("/tmp/b.txt", copyBack.Destination_Filename)
        Assert.AreEqual(copy.UID, copyBack.UID)
        Assert.AreEqual("echo done", CType(back.Processes.GetProcess(2), Alert_Task_CommandLine).CommandData)
        Dim mailBack As Alert_Task_Email = CType(back.Processes.GetProcess(3), Alert_Task_Email)
        Assert.AreEqual("Report", mailBack.Subject)
        Assert.AreEqual("Body" & vbCrLf & "text", mailBack.Message)
        ' Addresses_Find returns False when it finds a match, so IsFalse means a To address
        ' exists.
        Assert.IsFalse(mailBack.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO))
        Assert.AreEqual("Sales", mailBack.Addresses_DisplayName)
        Assert.AreEqual("sales@example.org", mailBack.Addresses_SMTPAddress)
        ' There is only one To address, so moving past it reaches EOF.
        mailBack.Addresses_MoveNext()
        Assert.IsTrue(mailBack.Addresses_EOF)
        Assert.IsFalse(mailBack.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_CC))
        Assert.AreEqual("boss@example.org", mailBack.Addresses_SMTPAddress)
        ' No BCC address was added, so Find reports EOF.
        Assert.IsTrue(mailBack.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_BCC))

        Dim list As New TaskList()
        list.Computer = "127.0.0.1"
        list.Port = _server.Port
        list.User = "tester"
        ' The list is indexed by task ID and gives the description.
        Assert.AreEqual("Nightly copy", list.getTaskList()(id))
    End Sub

    <Test>
    Public Sub ExecutedTask_RunsItsStepsAndReportsTheRun()
        Dim source As String = Path.Combine(_dir, "source.txt")
        Dim target As String = Path.Combine(_dir, "target.txt")
        File.WriteAllText(source, "report")
        Dim task As Alert_Task = NewTask("Copy report")
        ' The existence check comes first, and the copy follows only if the check passes.
        Dim exists As New Functions.FunctionExists()
        exists.Filename = source
        task.Processes.AddNew(exists)
        Dim copy As New Functions.FunctionCopy()
        copy.Source_Filename = source
        copy.Destination_Filename = target
        task.Processes.AddNew(copy)
        Dim id As Integer = AddTask(task)

        Dim exec As New AlertExecute()
        exec.Computer = "127.0.0.1"
        exec.Port = _server.Port
        ' Execute only reports whether the server accepted the task. The run finishes later, so
        ' WaitForRun polls for it.
        Assert.IsTrue(exec.Execute(id))

        Dim run As ScheduleData = WaitForRun(id)
        ' run.m is the assertion message, so a failed run shows the server's own text.
        Assert.AreEqual(AlertScheduleInfo.StatType.Is_OK, run.s, run.m)
        Assert.AreEqual("report", File.ReadAllText(target))
    End Sub

    <Test>
    Public Sub FailingStep_FailsTheRunAndStopsTheTask()
        Dim missing As String = Path.Combine(_dir, "missing.txt")
        Dim task As New Alert_Task(1, "tester", "tester", "")
        Dim exists As New Functions.FunctionExists()
        exists.Filename = missing
        task.Processes.AddNew(exists)
        Dim delete As New Functions.FunctionDelete()
        ' keep.txt is written before the task runs. The failing first step must stop the task
        ' before Delete, which the final assertion checks.
        delete.Filename = Path.Combine(_dir, "keep.txt")
        File.WriteAllText(delete.Filename, "x")
        task.Processes.AddNew(delete)
        Dim id As Integer = AddTask(task)

        Dim exec As New AlertExecute()
        exec.Computer = "127.0.0.1"
        exec.Port = _server.Port
        Assert.IsTrue(exec.Execute(id))

        Dim run As ScheduleData = WaitForRun(id)
        Assert.AreEqual(AlertScheduleInfo.StatType.Is_Failed, run.s)
        ' The failure message is expected to name the missing file.
        StringAssert.Contains(missing, run.m)
        Assert.IsTrue(File.Exists(delete.Filename))
    End Sub

    <Test>
    Public Sub RemovedTask_IsGoneAndUnknownTasksAnswerError()
        Dim id As Integer = AddTask(NewTask("Short lived"))
        Dim r As AlertRequest = NewRequest()
        r.Add("Remove Task", CStr(id))
        Assert.AreEqual("OK", Common.SendRequest(r))

        r = NewRequest()
        r.Add("Request Task Details", CStr(id))
        ' After removal, details requests answer "ERROR" and Execute returns False.
        Assert.AreEqual("ERROR", Common.SendRequest(r))
        Dim exec As New AlertExecute()
        exec.Computer = "127.0.0.1"
        exec.Port = _server.Port
        Assert.IsFalse(exec.Execute(id))
    End Sub

    <Test>
    Public Sub SpecificQuery_FindsTasksByTheirStepSettings()
        Dim task As Alert_Task = NewTask("Command task")
        ' Of the two tasks added here, only this one has a command step "true". The "Other" task
        ' is added so the query can be shown to leave it out.
        task.AllowOtherUserAccess = True
        task.ServerID = 0
        task.Processes.AddNew(New Alert_Task_CommandLine("true"))
        Dim id As Integer = AddTask(task)
        AddTask(NewTask("Other"))

        Dim r As AlertRequest = NewRequest()
        ' In the LIKE pattern, * is the wildcard. The pattern ends with a line break after
        ' "Commands=true", which is expected to match only the command task.
        r.Add("Request Task List Specific", "Select TaskID, Description From SchedTask Where ServerID = 0 And (DepTaskID =1 Or CreatedBy = 'nobody') AND Conditions LIKE '*Commands=true" & vbCrLf & "*'")
        Dim reply As String = Common.SendRequest(r)
        Dim script As New Agora.Engine.csScript()
        ' The reply is read as Code=Value lines, one per selected column.
        script.Start(reply, False)
        Dim found As New List(Of String)
        Do Until script.EOF
            found.Add(script.Code & "=" & CStr(script.Value))
            script.MoveNext()
        Loop
        CollectionAssert.AreEqual(New String() {"TaskID=" & id, "Description=Command task"}, found)
    End Sub

    <Test>
    Public Sub ServerThatIsNotThere_AnswersError()
        Dim r As New AlertRequest(RequestTypes.RequestData)
        r.ComputerName = "127.0.0.1"
        ' Binding to port 0 and then stopping the listener gives a port where nothing listens.
        ' SendRequest must then answer "ERROR" rather than throw.
        Dim listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        listener.Start()
        r.Port = CType(listener.LocalEndpoint, System.Net.IPEndPoint).Port
        listener.Stop()
        r.Add("Execute Me", "1")
        Assert.AreEqual("ERROR", Common.SendRequest(r))
        Assert.IsFalse(Common.TestConnection("127.0.0.1", r.Port))
    End Sub

    <Test>
    Public Sub SafeText_HasNoLineBreaksAndReadsBack()
        ' The text mixes CRLF, LF and CR with "%" sequences that look like escapes. The round trip
        ' checks that even these read back unchanged.
        Dim text As String = "a%0Ab" & vbCrLf & "c" & vbLf & "d" & vbCr & "100%"
        Dim safe As String = Common.Convert_TextToSafe(text)
        Assert.IsFalse(safe.Contains(vbCr) Or safe.Contains(vbLf))
        Assert.AreEqual(text, Common.Convert_SafeToText(safe))
    End Sub

End Class

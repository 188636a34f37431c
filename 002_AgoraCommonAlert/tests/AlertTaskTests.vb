Imports Agora.Common.Alert
Imports Agora.Common.Alert.Tasks

''' <summary>
''' The task model on its own: the order and copies of its steps.
''' </summary>
<TestFixture>
Public Class AlertTaskTests

    <Test>
    Public Sub MoveAndCopy_ReorderAndDuplicateSteps()
        Dim task As New Alert_Task(1, "tester", "tester", "")
        task.Processes.AddNew(New Alert_Task_CommandLine("first"))
        task.Processes.AddNew(New Alert_Task_CommandLine("second"))

        task.MoveProcess(2, True)
        task.Copy(1)

        Assert.AreEqual(3, task.Processes.Count)
        Assert.AreEqual("second", CType(task.Processes.GetProcess(1), Alert_Task_CommandLine).CommandData)
        Assert.AreEqual("first", CType(task.Processes.GetProcess(2), Alert_Task_CommandLine).CommandData)
        Assert.AreEqual("second", CType(task.Processes.GetProcess(3), Alert_Task_CommandLine).CommandData)
    End Sub

    ''' <summary>The step number shown in the task details is the step's place after a move.</summary>
    <Test>
    Public Sub MovedSteps_AreNumberedByTheirNewPlace()
        Dim task As New Alert_Task(1, "tester", "tester", "")
        task.Processes.AddNew(New Alert_Task_CommandLine("first"))
        task.Processes.AddNew(New Alert_Task_CommandLine("second"))

        task.MoveProcess(2, True)

        Assert.AreEqual(1, task.Processes.GetProcess(1).Index)
        Assert.AreEqual(2, task.Processes.GetProcess(2).Index)
    End Sub

End Class

Imports NUnit.Framework

<TestFixture>
Public Class VBM631PatchTests

    ''' <summary>Records the macros that the patch runs, as Excel's Application.Run would.</summary>
    Public Class MacroHost
        ''' <summary>
        ''' Each macro is recorded as "name(args)" in call order, so the assertions below can check
        ''' both names and order.
        ''' </summary>
        Public Calls As New List(Of String)
        Public DataSendResult As Boolean
        Public Function Run(macro As String, ParamArray args() As Object) As Object
            Calls.Add(macro & "(" & String.Join(",", args) & ")")
            ' Only AgXLB_DataSend returns a value, which the test sets through DataSendResult.
            If macro = "AgXLB_DataSend" Then Return DataSendResult
            Return Nothing
        End Function
    End Class

    <Test>
    Public Sub RunsTheWorkbookMacrosAndReportsSuccessWhenTheMacroReturnsFalse()
        Dim host As New MacroHost()
        Dim patch As LsAgVBM.IVBM631Patch = New LsAgVBM.VBM631Patch()
        patch.PassCommunicationObject(host, "comms")
        ' The test expects RunDataSend to invert the macro's result: a False from the macro
        ' reports success, and a True reports failure.
        Assert.IsTrue(patch.RunDataSend(host, "setup.vcf", 3))
        host.DataSendResult = True
        Assert.IsFalse(patch.RunDataSend(host, "setup.vcf", 3))
        Assert.AreEqual("PassXlCommunicationObject(comms)", host.Calls(0))
        Assert.AreEqual("AgXLB_DataSend(setup.vcf,3)", host.Calls(1))
    End Sub

End Class

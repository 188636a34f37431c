Imports System.Windows.Forms
Imports Agora.Console
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' SYTAREL in the console of this test process (ConsoleHost: the shipped setup file behind the
''' engine's licence gate), logged on as its user does it: through Excel and the Vision add-in.
''' </summary>
<TestFixture()>
Public Class SytarelConsoleTests

    <OneTimeSetUp()>
    Public Sub ConsoleStart()
        ConsoleHost.Start()
    End Sub

    ''' <summary>
    ''' SYTAREL's node → Log on: Excel starts with the Vision add-in, whose logon window takes
    ''' ANNA's name and password; SYTAREL starts its session on the console's client, logs her on
    ''' and starts Fenteno; the console then fills its node with the products that offer SYTAREL,
    ''' the sample product Vision among them, its connection open.
    ''' </summary>
    <Test()>
    Public Sub LogOnThroughTheVisionAddInListsTheSytarelProduct()
        ConsoleHost.Messages.Clear()
        Dim Application = ConsoleHost.Application("SYTAREL")
        Dim Item = ConsoleHost.ApplicationItem("SYTAREL")
        Dim Command = Item.Commands.OfType(Of CommandLogOnLogOff).Single
        Assert.That(Application.IsLoggedOn, [Is].False)

        ' Excel's start-up on this machine: the Vision add-in connected and its workbook opened
        ' (the add-in's stand-in, on the console's engine).
        LsAgXLB.AddIn.Engine = ConsoleHost.Agora.Direct.LocalClient.Engine
        Dim AddInLoad As Action(Of ApplicationClass) =
            Sub(Xl)
                Xl.COMAddIns.Add(New Microsoft.Office.Core.COMAddInClass("Dorveren Query and Analysis Add-in") With {.Connect = True})
                Xl.Workbooks.Open(Path.Combine(ConsoleHost.BinDir, "LsAgXLB.xla"))
            End Sub
        AddHandler ApplicationClass.Started, AddInLoad
        ' The console's session before an application has logged a user on to it.
        ConsoleHost.OnUi(Sub() ConsoleHost.Agora.Direct.Users.Logoff("", "", ""))
        ConsoleHost.Answer("LogonWindow", Sub(f)
                                              f.Controls("UserName").Text = "ANNA"
                                              f.Controls("Password").Text = "secret1"
                                              CType(f.AcceptButton, Button).PerformClick()
                                          End Sub)
        Try
            Assert.That(ConsoleHost.OnUi(Function() Command.Execute()), [Is].True, String.Join(" / ", ConsoleHost.Messages))
        Finally
            RemoveHandler ApplicationClass.Started, AddInLoad
            If Not ConsoleHost.Agora.Direct.Users.LogonDone Then ConsoleHost.OnUi(Function() ConsoleHost.Agora.User.LogOn("ANNA", "secret1"))
        End Try

        Assert.That(ConsoleHost.Unanswered(), [Is].Empty, "The add-in's logon window did not come up")
        Assert.That(Application.IsLoggedOn, [Is].True, String.Join(" / ", ConsoleHost.Messages))
        Assert.That(ConsoleHost.Agora.Direct.Users.LogonUserCode, [Is].EqualTo("ANNA"))
        Dim Products = ConsoleHost.OnUi(Function() Enumerable.Range(0, Item.ChildCount).Select(Function(i) Item.ChildGet(i)).ToList())
        Dim Codes = Products.Select(Function(p) CStr(p.GetType().GetProperty("FentenoProductCode").GetValue(p))).ToList()
        Assert.That(Codes, Has.Member("Vision"), String.Join(" / ", ConsoleHost.Messages))
        Dim Product = Products(Codes.IndexOf("Vision"))
        ' Its connection opened (a connection that fails loses its commands).
        Assert.That(Product.Commands, [Is].Not.Empty, Product.Text)
        Assert.That(ConsoleHost.OnUi(Function() Item.Extender.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()), Has.Member(Product.Text))
    End Sub

End Class

Imports Agora.SYTAREL
Imports Microsoft.Office.Interop.Excel

Partial Public Class SytarelSessionTests

    ''' <summary>
    ''' Excel's start-up as an install has it: the Vision add-in connected among its COM add-ins and
    ''' its workbook LsAgXLB.xla opened (the add-in's stand-in, on this session's engine).
    ''' </summary>
    Private Function VisionAddInLoad() As Action(Of ApplicationClass)
        LsAgXLB.AddIn.Engine = Needle.Agora.Direct.LocalClient.Engine
        Return Sub(Xl)
                   Xl.COMAddIns.Add(New Microsoft.Office.Core.COMAddInClass(ExcelHandler.VisionAddInNameFull12) With {.Connect = True})
                   Xl.Workbooks.Open(Path.Combine(TestContext.CurrentContext.TestDirectory, "LsAgXLB.xla"))
               End Sub
    End Function

    ''' <summary>
    ''' The console's Log on of SYTAREL (VbmApplication.Logon): Excel starts, the Vision add-in's
    ''' logon window takes the user and password; SYTAREL then starts its engine client (started
    ''' already by the process, as the console starts it) and its session (the engine's key check
    ''' stays closed: the facade holds the session that a passed check leaves), checks the user's
    ''' SYTAREL access, logs the user on to the session, checks the serialisation and starts
    ''' Fenteno; the console then has the application list its products, the SYTAREL product among them.
    ''' </summary>
    <Test()>
    Public Sub LogonThroughTheVisionAddInLogsTheUserOnAndListsTheProduct()
        Dim Application As New VbmApplication
        Application.Data = New Agora.Console.ConsoleApplicationDetail With {.ConsoleTreeDisplayName = "SYTAREL"}
        Application.ConsoleApplicationPass(Application)
        Application.ConsolePass(New Agora.Console.ConsoleDetail)
        GetType(Agora.Needle.AgoraSystemFacade).GetField("_IsSessionStarted", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Needle.Agora.System, True)
        Dim AddInLoad = VisionAddInLoad()
        AddHandler ApplicationClass.Started, AddInLoad
        Dim Result As Agora.Console.ConsoleApplicationLogonResult
        Try
            Result = WhileShown(Sub(f)
                                    If f.Text <> "Vision Logon" Then Return
                                    f.Controls("UserName").Text = "ANNA"
                                    f.Controls("Password").Text = "secret1"
                                    CType(f.AcceptButton, Button).PerformClick()
                                End Sub, Function() Application.Logon())
        Finally
            RemoveHandler ApplicationClass.Started, AddInLoad
        End Try

        Assert.That(Result, [Is].EqualTo(Agora.Console.ConsoleApplicationLogonResult.Succeeded))
        Assert.That(Application.IsLoggedOn, [Is].True)
        Assert.That(Needle.Agora.Direct.Users.LogonUserCode, [Is].EqualTo("ANNA"))
        Assert.That(SytarelMain.User.UserName, [Is].EqualTo("ANNA"))
        ' The tree icons that the console has the application make once logged on (its Initialise).
        SytarelMain.ConsoleTreeItemIconIndex = New VbmTreeIconIndex
        Dim Root As New TreeItemConnection("SYTAREL", "", 9)
        SytarelMain.ConnectionObject(0) = Nothing
        Application.TreeNodePopulate(Root)
        Dim Product = Enumerable.Range(0, Root.ChildCount).Select(Function(i) CType(Root.ChildGet(i), TreeItemConnection)).Single(Function(c) c.FentenoProductCode = "Vision")
        ' Its connection opened (a connection that fails loses its commands).
        Assert.That(Product.Commands, [Is].Not.Empty, Product.Text)
        Assert.That(SytarelMain.ConnectionObject(0).State, [Is].EqualTo(CInt(ADODB.ObjectStateEnum.adStateOpen)))
    End Sub

End Class

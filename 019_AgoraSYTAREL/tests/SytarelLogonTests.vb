Imports Agora.SYTAREL
Imports Microsoft.Office.Interop.Excel

Partial Public Class SytarelSessionTests

    ''' <summary>
    ''' SYTAREL made and handed its console as the console does, then its Log on (the console's
    ''' Log on command) with the user and password typed into the Vision add-in's logon window.
    ''' Excel's start-up is as an install has it: the Vision add-in connected among its COM add-ins
    ''' and its workbook LsAgXLB.xla opened (the add-in's stand-in, on this session's engine).
    ''' </summary>
    Private Function LogOn(ByVal Application As VbmApplication, ByVal User As String, ByVal Password As String) As Agora.Console.ConsoleApplicationLogonResult
        Application.Data = New Agora.Console.ConsoleApplicationDetail With {.ConsoleTreeDisplayName = "SYTAREL"}
        Application.ConsoleApplicationPass(Application)
        Application.ConsolePass(New Agora.Console.ConsoleDetail)
        ' The session that SYTAREL's session start opens once past the engine's key check.
        GetType(Agora.Needle.AgoraSystemFacade).GetField("_IsSessionStarted", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Needle.Agora.System, True)
        LsAgXLB.AddIn.Engine = Needle.Agora.Direct.LocalClient.Engine
        Dim AddInLoad As Action(Of ApplicationClass) =
            Sub(Xl)
                Xl.COMAddIns.Add(New Microsoft.Office.Core.COMAddInClass(ExcelHandler.VisionAddInNameFull12) With {.Connect = True})
                Xl.Workbooks.Open(Path.Combine(TestContext.CurrentContext.TestDirectory, "LsAgXLB.xla"))
            End Sub
        AddHandler ApplicationClass.Started, AddInLoad
        Try
            Return WhileShown(Sub(f)
                                  If f.Text <> "Vision Logon" Then Return
                                  f.Controls("UserName").Text = User
                                  f.Controls("Password").Text = Password
                                  CType(f.AcceptButton, Button).PerformClick()
                              End Sub, Function() Application.Logon())
        Finally
            RemoveHandler ApplicationClass.Started, AddInLoad
        End Try
    End Function

    ''' <summary>
    ''' The console's Log on of SYTAREL (VbmApplication.Logon): Excel starts, the Vision add-in's
    ''' logon window takes the user and password; SYTAREL then starts its engine client (started
    ''' already in the process, as the console starts it) and its session, checks the user's
    ''' SYTAREL access, logs the user on to the session, checks the serialisation and starts
    ''' Fenteno; the console then has the application list its products, the SYTAREL product
    ''' among them with its connection open.
    ''' </summary>
    <Test()>
    Public Sub LogonThroughTheVisionAddInLogsTheUserOnAndListsTheProduct()
        Dim Application As New VbmApplication

        Assert.That(LogOn(Application, "ANNA", "secret1"), [Is].EqualTo(Agora.Console.ConsoleApplicationLogonResult.Succeeded))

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

    ''' <summary>
    ''' Log on of a Vision user whose profile grants no SYTAREL access (a profile made as the
    ''' engine's profile editing makes one, with that access taken away): the add-in takes the
    ''' user, but SYTAREL refuses before it logs the user on to its session.
    ''' </summary>
    <Test()>
    Public Sub LogonIsRefusedToAUserWhoseProfileGrantsNoSytarelAccess()
        Dim Engine = Needle.Agora.Direct.LocalClient.Engine
        WhileShown(Of Object)(Sub(f)
                              End Sub,
                              Function()
                                  Engine.User.ProfileDefaultFlags()
                                  Engine.User.ProfileCode = "Viewer"
                                  Engine.User.ProfileDescription = "Viewer"
                                  Engine.User.ProfileGrantsAccessTo(Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_ACCESS) = False
                                  Engine.User.ProfileCommit()
                                  Return Engine.User.Create("GUSTAV", "Gustav Viewer", "view1", "Viewer", True, 0, "", 0, False, False)
                              End Function)
        Dim Application As New VbmApplication

        Assert.That(LogOn(Application, "GUSTAV", "view1"), [Is].EqualTo(Agora.Console.ConsoleApplicationLogonResult.Failed))

        Assert.That(SytarelMain.oExcel.XL.UserName, [Is].EqualTo("GUSTAV"))
        Assert.That(Application.IsLoggedOn, [Is].False)
        Assert.That(Needle.Agora.Direct.Users.LogonUserCode, [Is].Not.EqualTo("GUSTAV"))
    End Sub

End Class

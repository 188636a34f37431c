''' <summary>
''' Test-side launcher of the Vision Console for 042's automation tests (no part of the program).
''' The console started plainly stops at the engine's development-key check, which stays closed:
''' this program runs the console's own Main in a process of its own with this process's command
''' line (setup file, task file), as `Agora.Console.exe setup.vcsf task.vcas` runs it, and plays
''' what a passed check and the install leave. Once the console has started its client and loads its
''' first console application, it sets the engine's start steps after the key check (its Main, the
''' application recorded, its SystemStart) and the session that the gateway and Needle record after
''' it, as 018's LocalSession and 048's NeedleSession do; Excel loads the Vision add-in at its
''' start-up (the add-in's stand-in LsAgXLB.xla beside this program, on that engine). The message
''' boxes that come up are written to its output.
''' </summary>
Public Module Launcher

    Private ReadOnly Folder As String = Path.GetDirectoryName(GetType(Launcher).Assembly.Location)
    Private _GatePassed As Boolean

    Private Sub MemberSet(ByVal Target As Object, ByVal Name As String, ByVal Value As Object)
        Target.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Target, Value)
    End Sub

    ''' <summary>The state that the engine's key check, passed, and the session start after it leave.</summary>
    Private Sub GatePass(ByVal Needle As Agora.Needle.Main)
        Dim Result = GateState.SessionPass(Needle.Agora.Direct, Agora.Engine.csEngineConstants.LS_APPLICATION.IS_GENERIC_VBM)
        If Result <> Agora.Engine.csEngineConstants.LS_START.IS_OK Then Throw New InvalidOperationException("The engine's start after its key check: " & Result.ToString())
        ' Needle's record of the session it has started.
        MemberSet(Needle.Agora.System, "_IsSessionStarted", True)
        LsAgXLB.AddIn.Engine = Needle.Agora.Direct.LocalClient.Engine
    End Sub

    Public Sub Main()
        Dim Needle As New Agora.Needle.Main
        ' The first assembly loaded from the setup file's paths (below the working folder) after the
        ' console's client start is its first console application.
        AddHandler AppDomain.CurrentDomain.AssemblyLoad,
            Sub(Sender, E)
                If _GatePassed OrElse E.LoadedAssembly.IsDynamic OrElse Needle.Agora.Direct.LocalClient Is Nothing Then Return
                If Path.GetDirectoryName(E.LoadedAssembly.Location) = Folder OrElse Not E.LoadedAssembly.Location.StartsWith(Environment.CurrentDirectory) Then Return
                _GatePassed = True
                GatePass(Needle)
            End Sub
        ' Each message box that comes up (the test's display closes it) is written to the output as
        ' "window: title: text", for the test to read.
        Dim Seen As New HashSet(Of System.Windows.Forms.Form)
        Dim Ticker As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Ticker.Tick, Sub()
                                    For Each F As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                                        Dim Text = F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                        If Text Is Nothing OrElse Not Seen.Add(F) Then Continue For
                                        Console.WriteLine("window: " & F.Text & ": " & CStr(Text.GetValue(F)).Replace(vbCr, "").Replace(vbLf, " / "))
                                    Next
                                End Sub
        Ticker.Start()
        AddHandler Microsoft.Office.Interop.Excel.ApplicationClass.Started, Sub(Excel) Excel.Workbooks.Open(Path.Combine(Folder, "LsAgXLB.xla"))
        GetType(Agora.Console.frmExplorer).Assembly.GetType("Agora.Console.LsSystem").GetMethod("Main").Invoke(Nothing, Nothing)
    End Sub

End Module

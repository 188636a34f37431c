Imports Microsoft.Win32

''' <summary>
''' The session and worker manager as Agora.WS runs it: sessions started and refused, the session
''' id rules, and the limits that it keeps in the registry (HKCU\Software\Fenteno Query Services).
''' The registry values that a test changes are put back afterwards. The engine that a worker
''' starts finds its installation as the setup leaves it: the install folder (HKLM
''' Software\Vision\LsAgEg10, ProgInstallDir) with the setup program in it.
''' </summary>
<TestFixture()>
Public Class ManagerTests

    Private Const LS_REG_ENGINE As String = "Software\Vision\LsAgEg10"
    Private mSaved As New Dictionary(Of String, Object)
    Private mInstallDir As String
    Private mInstallDirSaved As Object

    <SetUp()>
    Public Sub SettingsSave()
        mInstallDir = IO.Path.Combine(IO.Path.GetTempPath(), "agora_ws_manager_test_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(mInstallDir)
        IO.File.WriteAllBytes(IO.Path.Combine(mInstallDir, "VSetupSQS.exe"), New Byte() {})
        Using Key = Registry.LocalMachine.CreateSubKey(LS_REG_ENGINE)
            mInstallDirSaved = Key.GetValue("ProgInstallDir")
            Key.SetValue("ProgInstallDir", mInstallDir)
        End Using
        Using Key = RegistryKeyOpen()
            For Each Name In {csSessionControl.LS_REG_SQS_THREAD_MAX, csSessionControl.LS_REG_SQS_THREAD_MIN, csSessionControl.LS_REG_SQS_SESSION_TIMEOUT}
                mSaved(Name) = Key.GetValue(Name)
            Next
        End Using
    End Sub

    <TearDown()>
    Public Sub SettingsRestore()
        Using Key = Registry.LocalMachine.CreateSubKey(LS_REG_ENGINE)
            If mInstallDirSaved Is Nothing Then Key.DeleteValue("ProgInstallDir", False) Else Key.SetValue("ProgInstallDir", mInstallDirSaved)
        End Using
        IO.Directory.Delete(mInstallDir, True)
        Using Key = RegistryKeyOpen()
            For Each Item In mSaved
                If Item.Value Is Nothing Then Key.DeleteValue(Item.Key, False) Else Key.SetValue(Item.Key, Item.Value)
            Next
        End Using
    End Sub

    Private Shared Function RegistryKeyOpen() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\" & csSessionControl.LS_REG_SQS_GROUP)
    End Function

    Private Shared Sub SettingsWrite(ByVal ThreadMax As Object, ByVal ThreadMin As Object, ByVal TimeOut As Object)
        Using Key = RegistryKeyOpen()
            Key.SetValue(csSessionControl.LS_REG_SQS_THREAD_MAX, ThreadMax)
            Key.SetValue(csSessionControl.LS_REG_SQS_THREAD_MIN, ThreadMin)
            Key.SetValue(csSessionControl.LS_REG_SQS_SESSION_TIMEOUT, TimeOut)
        End Using
    End Sub

    ''' <summary>
    ''' A session starts a worker, whose engine is started with the key that the worker passes; the
    ''' engine's key check refuses it, and the session start answers with the engine's message.
    ''' </summary>
    <Test()>
    Public Sub SessionStartAnswersWithTheEnginesRefusal()
        Dim Manager As New csManager
        Dim SessionID As String = ""
        Dim Message As String = ""

        Dim Result = Manager.SessionStart("", "test", csManager.LS_SESSION_CONTROL.ASSIGN_ID, SessionID, Message)

        Assert.AreEqual(csManager.LS_SESSION_START.ERROR_START, Result)
        StringAssert.Contains("Invaild development key", Message)
        StringAssert.EndsWith(":1", SessionID)
    End Sub

    ''' <summary>
    ''' A cookie session needs the client's id, and an id that an active session holds is not given
    ''' twice; neither reaches a worker. An id that is not active is not terminated.
    ''' </summary>
    <Test()>
    Public Sub SessionIdRules()
        Dim Manager As New csManager
        Dim Message As String = ""

        Assert.AreEqual(csManager.LS_SESSION_START.INVALID_SESSION_COOKIE_ID, Manager.SessionStart("", "test", csManager.LS_SESSION_CONTROL.USE_COOKIE, "  ", Message))

        Manager.Session.Add("cookie-1").Access.LastTime = Now
        Assert.AreEqual(csManager.LS_SESSION_START.INVALID_SESSION_ID_ALREADY_IN_USE, Manager.SessionStart("", "test", csManager.LS_SESSION_CONTROL.USE_COOKIE, "cookie-1", Message))
        StringAssert.Contains("cookie-1", Message)
        Assert.IsNull(Manager.Worker.Item)

        Assert.AreEqual(csManager.LS_SESSION_TERMINATE.OK, Manager.SessionTerminate("cookie-1"))
        Assert.IsFalse(Manager.SessionIdExists("cookie-1"))
        Assert.AreEqual(csManager.LS_SESSION_TERMINATE.SESSION_ID_WAS_NOT_ACTIVE, Manager.SessionTerminate("cookie-1"))
    End Sub

    ''' <summary>
    ''' The limits are read from the registry; a value out of range or not a number falls back to
    ''' its default, and a balance above the maximum becomes 1.
    ''' </summary>
    <Test()>
    Public Sub SettingsAreReadFromTheRegistry()
        SettingsWrite("20", "4", "30")
        Dim Control As New csSessionControl
        Assert.AreEqual({20, 4, 30}, {Control.WorkersLimitMax, Control.WorkersLimitBalance, Control.SessionTimeOutInMinutes})

        SettingsWrite("5", "50", "abc")
        Control = New csSessionControl
        Assert.AreEqual({5, 1, csSessionControl.LS_SESSION_TIMEOUT_MINUTES}, {Control.WorkersLimitMax, Control.WorkersLimitBalance, Control.SessionTimeOutInMinutes})
    End Sub

    ''' <summary>
    ''' Admin's tuning takes the limits that are in range, refuses the rest, and stores what it
    ''' keeps in the registry, where the next start reads it.
    ''' </summary>
    <Test()>
    Public Sub AdminTuneSetKeepsTheLimitsInRangeAndStoresThem()
        SettingsWrite("20", "4", "30")
        Dim Manager As New csManager
        Dim Tune As New csSessionControl
        Tune.WorkersLimitMax = 8
        Tune.WorkersLimitBalance = 12
        Tune.SessionTimeOutInMinutes = 45

        Assert.IsFalse(Manager.AdminTuneSet("", Tune))
        Assert.AreEqual({8, 8, 45}, {Manager.AdminWorkerLimitMaxGet, Manager.AdminWorkerLimitBalanceGet, Manager.Session.Control.SessionTimeOutInMinutes})

        Tune.WorkersLimitMax = 0
        Tune.WorkersLimitBalance = 3
        Assert.IsFalse(Manager.AdminTuneSet("", Tune))
        Assert.AreEqual(8, Manager.AdminWorkerLimitMaxGet)

        Dim Stored As New csSessionControl
        Assert.AreEqual({8, 3, 45}, {Stored.WorkersLimitMax, Stored.WorkersLimitBalance, Stored.SessionTimeOutInMinutes})
    End Sub

End Class

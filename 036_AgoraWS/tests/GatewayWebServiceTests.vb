Imports Agora.Engine
Imports Gateway = Agora.Gateway

''' <summary>
''' The served copy's module (web.config of WebService.Behind): before the first request is
''' handled, it gives the service's manager two workers whose engines stand where a passed key
''' check leaves them (the engine's start steps after the check, as LocalSession takes them), then
''' the rest of csWorkerItem.SystemStart. The key check itself stays closed; what failed goes to
''' gate.log in the web folder.
''' </summary>
Public Class PassedGate
    Implements System.Web.IHttpModule

    Private Shared ReadOnly Lock As New Object
    Private Shared Done As Boolean

    Public Sub Init(ByVal Application As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler Application.BeginRequest, Sub() Prepare()
    End Sub

    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
    End Sub

    Private Shared Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Type = Target.GetType()
        Do
            Dim Field = Type.GetField(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If Field IsNot Nothing Then Return Field.GetValue(Target)
            Type = Type.BaseType
        Loop
    End Function

    Private Shared Sub Prepare()
        SyncLock Lock
            If Done Then Return
            Done = True
            Try
                Dim Manager = Global.Agora.WS.SharedState.Manager
                For n = 1 To 2
                    Dim Index = Manager.Worker.Add()
                    Dim Worker = Manager.Worker.Item(Index)
                    Dim Engine = Worker.oAgora.Engine
                    Engine.System.SilentRunning = True
                    Engine.System.WebServiceMode = True
                    Dim Base = Member(Engine, "EngineBase")
                    Base.GetType().GetMethod("Main").Invoke(Base, Nothing)
                    Dim Control = Member(Base, "ec")
                    Control.GetType().GetField("Application").SetValue(Control, csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES)
                    Worker.StartStatus = CType(Base.GetType().GetMethod("SystemStart").Invoke(Base, New Object() {False}), csEngineConstants.LS_START)
                    If Worker.StartStatus <> csEngineConstants.LS_START.IS_OK Then Throw New InvalidOperationException("SystemStart " & Worker.StartStatus.ToString & ": " & Engine.System.SilentRunningErrorMessage)
                    ' What csWorkerItem.SystemStart does after the engine's start returned IS_OK.
                    Engine.System.SessionThreadIndex = Index
                    Engine.User.Find(Engine.User.SuperUser, False)
                    Dim Logon = Worker.oAgora.DTO.User.Logon("", "", csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_OR_NORMAL, 1, "", "StartUpMode")
                    If Logon <> csDtoUser.LS_USER_VALIDATE.OK Then Throw New InvalidOperationException("System user logon " & Logon.ToString)
                    If Worker.oAgora.Alchemy.System.Start Then Throw New InvalidOperationException("Alchemy start failed")
                Next
            Catch ex As Exception
                IO.File.AppendAllText(IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "gate.log"), ex.ToString & vbLf)
            End Try
        End SyncLock
    End Sub
End Class

''' <summary>
''' The gateway (018) in web-service mode against the service served here, behind the licence
''' gate: the sample database, client store and ANNA as LocalSession makes them, and the served
''' copy's workers prepared by PassedGate.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayWebServiceTests

    Private mLocal As LocalSession
    Private mService As WebService
    Private Client As Gateway.csAgora

    <OneTimeSetUp>
    Public Sub ServiceStart()
        mLocal = LocalSession.Start()
        ' The super user that every worker logs on as at its start.
        mLocal.SuperUserCreate()
        mService = New WebService(GetType(PassedGate))
    End Sub

    <OneTimeTearDown>
    Public Sub ServiceStop()
        If mService IsNot Nothing Then mService.Dispose()
        If mLocal IsNot Nothing Then mLocal.Stop()
    End Sub

    <SetUp>
    Public Sub SessionStart()
        Client = New Gateway.csAgora
        Client.System.SilentRunning = True
        Dim Message As String = ""
        Assert.That(Client.System.SessionStart(csEngineConstants.LS_APPLICATION.IS_XL, Message, mService.Url), [Is].True, Message & " / " & mService.GateLog)
    End Sub

    <TearDown>
    Public Sub SessionStop()
        If Client.System.SessionActive Then Client.System.SessionShutdown("")
    End Sub

    Private Function Logon(ByVal User As String, ByVal Password As String, Optional ByRef Message As String = "", Optional ByVal Mode As csDtoUser.LS_USER_VALIDATE_MODE = csDtoUser.LS_USER_VALIDATE_MODE.NORMAL) As csDtoUser.LS_USER_VALIDATE
        Return Client.Users.Logon(User, Password, Mode, 0, Message, "")
    End Function

    <Test>
    Public Sub AUserLogsOnListsTheProductsAndRunsAQuery()
        Dim Message As String = ""
        Assert.That(Logon("ANNA", "secret1", Message), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Assert.That(Client.Fenteno.Product.ListGet().Item.Select(Function(p) p.Code), Has.Member("Vision"))
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("CUST_CODE", csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING)
        Dim Rows As csDtoRecordSet = Nothing
        Dim Result = Client.Fenteno.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null)
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))), [Is].EqualTo({"C001", "C002", "C003"}))
        Assert.That(Client.Users.Logoff("ANNA", Message, ""), [Is].True, Message)
    End Sub

    <Test>
    Public Sub AQueryConvertsToSqlAndBackAndATreeNodeAndDictionaryEntryAreKeptOverTheService()
        Dim Message As String = ""
        Assert.That(Logon("ANNA", "secret1", Message), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "NORTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        Assert.That(Client.Fenteno.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Dim Back As csDtoQueryItem = Nothing
        Assert.That(Client.Fenteno.Query.ConvertSQLToQuery(Sql, Back).Item, [Is].Null, Sql)
        Assert.That({Back.TableCode, Back.FilterList.Item(0).Value(0)}, [Is].EqualTo({"SA_CUSTOMER", "NORTH"}))

        Dim Root As New csDtoTreeHierarchyList With {.Item = {New csDtoTreeHierarchyItem With {.Category = 3, .Code = "WSROOT", .Title = "Served"}}}
        Assert.That(Client.TreeHierarchy.Add(Root), [Is].True)
        Assert.That(Client.TreeHierarchy.Find(3, Root.Item(0).NodeID).Title, [Is].EqualTo("Served"))

        Assert.That(Client.Dictionary.Update(New csDtoDictionaryItem With {.Code = "WSWORD", .Description = {"Served word"}}), [Is].True)
        Assert.That(Client.Dictionary.FindDescription("WSWORD"), [Is].EqualTo("Served word"))
    End Sub

    <Test>
    Public Sub APasswordIsChangedAndAMessageTranslatedOverTheService()
        mLocal.ClientRun("INSERT INTO ""Language"" (""Code"", ""Category"", ""English"", ""German"") VALUES ('WSTEST', 'MES', 'Served %%1', 'Bedient %%1')")
        Dim Message As String = ""
        Assert.That(Logon("ANNA", "secret1", Message), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Client.Culture.Language = csEngineConstants.LS_LANGUAGE.GERMAN
        Assert.That(Client.Culture.TransMes("@WSTEST", "Anna"), [Is].EqualTo("Bedient Anna"))
        Assert.That(Client.Users.PasswordChange("ANNA", "secret1", "secret2", "secret2", False, Message), [Is].True, Message)
        Client.Users.Logoff("ANNA", Message, "")
        Assert.That(Logon("ANNA", "secret2", Message), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Assert.That(Client.Users.PasswordChange("ANNA", "secret2", "secret1", "secret1", False, Message), [Is].True, Message)
    End Sub

    <Test>
    Public Sub AnAdministratorCreatesFindsAndDeletesAUserThroughAdmin()
        Dim Message As String = ""
        Assert.That(Logon("system", "secret0", Message, csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_ONLY), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Item As New csDtoUserAdminItem With {.Code = "BERT", .Description = "Bert Builder"}
        Item.Password.Password = "secret9"
        Item.Profile.Code = csEngineConstants.LE_USER_PROFILE_CODE_ADMIN
        Assert.That(Client.Users.Create(Item, Message), [Is].True, Message)
        Assert.That(Client.Users.FindAdmin("BERT").Description, [Is].EqualTo("Bert Builder"))
        Assert.That(Client.Users.Delete("BERT"), [Is].True)
        Assert.That(Client.Users.FindAdmin("BERT").Code, [Is].Empty)
    End Sub

    <Test>
    Public Sub AProfileAndARemoteSecurityUserAreKeptThroughAdmin()
        Dim Message As String = ""
        Assert.That(Logon("system", "secret0", Message, csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_ONLY), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Profile = Client.UserProfile.Find(csEngineConstants.LE_USER_PROFILE_CODE_ADMIN)
        Profile.Code = "WSPROF"
        Assert.That(Client.UserProfile.Create(Profile, Message), [Is].True, Message)
        Assert.That(Client.UserProfile.ListGet().Item.Select(Function(p) p.Code), Has.Member("WSPROF"))
        Assert.That(Client.UserProfile.Delete("WSPROF", Message), [Is].True, Message)
        Dim Group As New csDtoUserRemoteSecGroupItem With {.Code = "WSGROUP", .Description = "Served group"}
        Assert.That(Client.RemoteSecurity.GroupCreate(Group, Message), [Is].True, Message)
        Dim Remote As New csDtoUserRemoteSecItem With {.Code = "WSREMOTE", .Password = "pw2", .GroupCode = "WSGROUP"}
        Assert.That(Client.RemoteSecurity.Create(Remote, Message), [Is].True, Message)
        Assert.That(Client.RemoteSecurity.Find("WSREMOTE").Password, [Is].EqualTo("pw2"))
        Assert.That({Client.RemoteSecurity.Delete("WSREMOTE"), Client.RemoteSecurity.GroupDelete("WSGROUP")}, [Is].EqualTo({True, True}))
    End Sub

    <Test>
    Public Sub AdminsSessionReportShowsTheLoggedOnSessionTheWorkersAndTheProducts()
        Dim Message As String = ""
        Assert.That(Logon("ANNA", "secret1", Message), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Report = Client.WebServiceAdmin.AdminSessionReportGet()
        Dim Mine = Report.Sessions.Active.Item.Where(Function(i) i.SessionID = Client.System.SessionID).ToArray()
        Assert.That(Mine.Select(Function(i) i.ProfileCode & "|" & i.LogonDone), [Is].EqualTo({csEngineConstants.LE_USER_PROFILE_CODE_ADMIN & "|True"}))
        Assert.That(Report.Worker.Item.Select(Function(w) w.StartStatus), Has.All.EqualTo("IS_OK"))
        Assert.That(Report.Products.Item.Select(Function(p) p.Code), Has.Member("Vision"), mService.GateLog)
    End Sub

    <Test>
    Public Sub ASecurityViewIsCreatedListedAndDeletedThroughAdmin()
        Dim Message As String = ""
        Assert.That(Logon("system", "secret0", Message, csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_ONLY), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim View As New csDtoSecurityViewItem With {.Code = "Served region"}
        View.Details.Item = {New csDtoSecurityViewDetailsItem With {.Code = "ANNA", .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER}}
        Assert.That(Client.SecurityView.Create(View, Message), [Is].True, Message)
        Dim Listed = Client.SecurityView.ListGet().Item.Where(Function(v) v.Code = "Served region").ToArray()
        Assert.That(Listed.Select(Function(v) v.Details.Item(0).Code), [Is].EqualTo({"ANNA"}))
        Assert.That(Client.SecurityView.Delete("Served region"), [Is].True)
        Assert.That(Client.SecurityView.ListGet().Item.Select(Function(v) v.Code), Has.No.Member("Served region"))
    End Sub

    <Test>
    Public Sub AnAdminCallOfAUserWithoutAdminRightsIsRefused()
        Dim Message As String = ""
        Assert.That(Logon("ANNA", "secret1", Message), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Item As New csDtoUserAdminItem With {.Code = "CARL", .Description = "Carl"}
        Assert.That(Client.Users.Create(Item, Message), [Is].False)
        Assert.That(Message, Does.Contain("permissions"))
        ' Admin.asmx itself refuses the call too: the server's engine checks the session's user.
        Dim Direct As New Global.Agora.WS.Stubs.Admin.csDtoUserAdminItem With {.Code = "CARL", .Description = "Carl"}
        Message = ""
        Assert.That(Client.WebServiceAdmin.UserCreate(Client.System.SessionID, Direct, Message), [Is].False)
        Assert.That(Message, Does.Contain("admin rights"))
    End Sub

    ''' <summary>
    ''' Reset (of Admin.asmx and Alrivik.asmx) and AdminTuneSet with a password other than the
    ''' service's (web.config AdminPassword) are refused with a SOAP fault: the logged-on session stays.
    ''' </summary>
    <Test>
    Public Sub AResetOrTuningWithAWrongPasswordIsRefused()
        Assert.That(Logon("ANNA", "secret1"), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
        Assert.That(Sub() Client.WebServiceAdmin.Reset("wrong"), Throws.TypeOf(Of System.Web.Services.Protocols.SoapException).With.Message.Contains("Invalid password in Reset"))
        Assert.That(Sub() Client.WebService.Reset("wrong"), Throws.TypeOf(Of System.Web.Services.Protocols.SoapException).With.Message.Contains("Invalid password in Reset"))
        Dim Tuning As New Global.Agora.WS.Stubs.Admin.csSessionControl With {.WorkersLimitMax = 7}
        Assert.That(Sub() Client.WebServiceAdmin.AdminTuneSet("wrong", Tuning), Throws.TypeOf(Of System.Web.Services.Protocols.SoapException).With.Message.Contains("Invalid password in AdminTuneSet"))
        Assert.That(Client.System.SessionIsValid(), [Is].True)
    End Sub

    ''' <summary>
    ''' A packed product folder sent with a password other than the service's (web.config
    ''' AdminPassword) is not installed; with the service's password it is.
    ''' </summary>
    <Test>
    Public Sub AProductImageIsInstalledOnlyWithTheServicesPassword()
        Dim Folder = Path.Combine(Path.GetTempPath(), "agora_ws_image_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "WSIMAGE.PRO"), "")
        Dim Item As New Global.Agora.WS.Stubs.Alrivik.csDtoProductDirectoryItem With {.Directory = Folder, .Code = "WSIMAGE"}
        Assert.That(Client.WebService.ProductDirectoryImageGet(Client.System.SessionID, Item), [Is].True)
        Directory.Delete(Folder, True)
        Item.Directory = ""
        Assert.That(Client.WebService.ProductDirectoryImageSet(Client.System.SessionID, Item, "wrong"), [Is].False)
        Assert.That(Client.WebService.ProductDirectoryImageSet(Client.System.SessionID, Item, ""), [Is].True)
        Assert.That(File.Exists(Path.Combine(Item.Directory, "WSIMAGE.PRO")), [Is].True)
        Directory.Delete(Item.Directory, True)
    End Sub

    <Test>
    Public Sub AWrongPasswordIsRefusedOverTheService()
        Dim Message As String = ""
        Assert.That(Logon("ANNA", "wrong", Message), [Is].Not.EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
        Assert.That(Message, [Is].Not.Empty)
        Assert.That(Client.Users.LogonDone, [Is].False)
    End Sub

    <Test>
    Public Sub ASessionTheServerNoLongerHoldsIsRefused()
        Assert.That(Logon("ANNA", "secret1"), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
        ' As the server does with a session that timed out.
        Client.WebService.SessionTerminate(Client.System.SessionID)
        Assert.That(Client.System.SessionIsValid(), [Is].False)
        Assert.That(Client.Fenteno.Product.ListGet(), [Is].Null)
    End Sub

End Class

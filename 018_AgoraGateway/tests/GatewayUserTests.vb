Imports Agora.Engine
Imports System.Windows.Forms

''' <summary>
''' The gateway's user administration and culture jobs through csAgora in local mode, behind the
''' engine's licence gate on the sample database (LocalSession), with their error paths.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayUserTests

    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    ''' <summary>
    ''' Logs a user on through the gateway in NORMAL mode, throws the messages away and returns the
    ''' validation code. Callers log the user off first, so each logon starts fresh.
    ''' </summary>
    Private Function LogonResult(ByVal User As String, ByVal Password As String) As csDtoUser.LS_USER_VALIDATE
        Dim Message As String = "", Developer As String = ""
        Return S.Dismissing(Function() S.Client.Users.Logon(User, Password, csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer))
    End Function

    <Test>
    Public Sub APasswordIsChangedAndTheNewOneLogsOn()
        S = LocalSession.LoggedOn()
        Dim Users = S.Client.Users
        Dim Message As String = ""
        ' The new password is given twice and both copies must match. Logoff follows, so the next
        ' logons test the stored password.
        Assert.That(S.Dismissing(Function() Users.PasswordChange("ANNA", "secret1", "secret2", "secret2", False, Message)), [Is].True, Message)
        Users.Logoff("ANNA", Message, "")
        ' The old password no longer logs on and the new one does.
        Assert.That(LogonResult("ANNA", "secret1"), [Is].Not.EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
        Assert.That(LogonResult("ANNA", "secret2"), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
    End Sub

    <Test>
    Public Sub APasswordChangeWithAWrongOldPasswordOrUnequalNewOnesIsRefused()
        S = LocalSession.LoggedOn()
        Dim Users = S.Client.Users
        Dim Message As String = ""
        ' A wrong old password is refused with a message.
        Assert.That(S.Dismissing(Function() Users.PasswordChange("ANNA", "wrong", "secret2", "secret2", False, Message)), [Is].False)
        Assert.That(Message, [Is].Not.Empty)
        ' Message is cleared so the next assertion checks only the second refusal's text.
        Message = ""
        ' Matching old password but unequal new ones is refused as well.
        Assert.That(S.Dismissing(Function() Users.PasswordChange("ANNA", "secret1", "secret2", "secret3", False, Message)), [Is].False)
        Assert.That(Message, [Is].Not.Empty)
        Users.Logoff("ANNA", Message, "")
        ' After both refusals the original password still logs on, so neither refused change was
        ' stored.
        Assert.That(LogonResult("ANNA", "secret1"), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
    End Sub

    <Test>
    Public Sub AUserProfileIsCreatedFoundUpdatedAndDeleted()
        ' Profile, remote security and allocation jobs need administrator rights, hence
        ' AdminLoggedOn.
        S = LocalSession.AdminLoggedOn()
        Dim Profiles = S.Client.UserProfile
        Dim Message As String = ""
        ' A new profile made from the administrators' one, with its settings.
        Dim Item = Profiles.Find(csEngineConstants.LE_USER_PROFILE_CODE_ADMIN)
        ' The administrators' profile is reused under the code AGTEST, so Create adds a copy
        ' carrying its settings.
        Item.Code = "AGTEST"
        Item.Description = "Test profile"
        Assert.That(S.Dismissing(Function() Profiles.Create(Item, Message)), [Is].True, Message)
        Assert.That(Profiles.ListGet().Item.Select(Function(p) p.Code), Has.Member("AGTEST"))
        ' The item is found again after Create before it is changed and updated.
        Item = Profiles.Find("AGTEST")
        Item.Description = "Renamed"
        Assert.That(S.Dismissing(Function() Profiles.Update(Item, Message)), [Is].True, Message)
        Assert.That(Profiles.Find("AGTEST").Description, [Is].EqualTo("Renamed"))
        Assert.That(S.Dismissing(Function() Profiles.Delete("AGTEST", Message)), [Is].True, Message)
        Assert.That(Profiles.ListGet().Item.Select(Function(p) p.Code), Has.No.Member("AGTEST"))
    End Sub

    <Test>
    Public Sub ARemoteSecurityUserKeepsItsPasswordThroughTheProtection()
        S = LocalSession.AdminLoggedOn()
        Dim Remote = S.Client.RemoteSecurity
        Dim Message As String = ""
        Dim Group As New csDtoUserRemoteSecGroupItem With {.Code = "AGGROUP", .Description = "Remote group"}
        ' The group is made first, because the remote user names it by GroupCode.
        Assert.That(S.Dismissing(Function() Remote.GroupCreate(Group, Message)), [Is].True, Message)
        Dim Item As New csDtoUserRemoteSecItem With {.Code = "REMOTE1", .Password = "pw1", .GroupCode = "AGGROUP"}
        Assert.That(S.Dismissing(Function() Remote.Create(Item, Message)), [Is].True, Message)
        Dim Found = Remote.Find("REMOTE1")
        ' The password read back must equal the plain "pw1" given, so the protection is undone on
        ' reading.
        Assert.That({Found.Password, Found.GroupCode}, [Is].EqualTo({"pw1", "AGGROUP"}))
        Assert.That(Remote.ListGet().Item.Select(Function(r) r.Code), [Is].EqualTo({"REMOTE1"}))
        ' The user is deleted before its group. Afterwards the list may come back as Nothing or as
        ' empty.
        Assert.That(Remote.Delete("REMOTE1"), [Is].True)
        Assert.That(Remote.GroupDelete("AGGROUP"), [Is].True)
        Assert.That(Remote.ListGet().Item, [Is].Null.Or.Empty)
    End Sub

    <Test>
    Public Sub UsersAreAllocatedToAProductModuleAndCutToANewMaximum()
        S = LocalSession.AdminLoggedOn()
        Dim Users = S.Client.Users
        Dim List = {"ANNA", "system"}
        ' Allocations are keyed by product, module and application. ANNA and system are set for
        ' Vision, module 1, XL.
        Assert.That(S.Dismissing(Function() Users.AllocationListSet("Vision", 1, csEngineConstants.LS_APPLICATION.IS_XL, List)), [Is].True)
        Assert.That(Users.AllocationListGet("Vision", 1, csEngineConstants.LS_APPLICATION.IS_XL), [Is].EquivalentTo({"ANNA", "system"}))
        ' The same product and module under another application has no list, so each application
        ' keeps its own allocations.
        Assert.That(Users.AllocationListGet("Vision", 1, csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES), [Is].Null)
        ' Adjusting the maximum to 1 cuts the stored list down to one user.
        Assert.That(S.Dismissing(Function() Users.AllocationAdjust("Vision", 1, csEngineConstants.LS_APPLICATION.IS_XL, 1)), [Is].True)
        Assert.That(Users.AllocationListGet("Vision", 1, csEngineConstants.LS_APPLICATION.IS_XL).Length, [Is].EqualTo(1))
        ' A module that the product does not have.
        Assert.That(S.Dismissing(Function() Users.AllocationListGet("Vision", 99, csEngineConstants.LS_APPLICATION.IS_XL)), [Is].Null)
    End Sub

    <Test>
    Public Sub AnAllocationByAUserWithoutAdminRightsIsRefused()
        S = LocalSession.LoggedOn()
        Dim List = {"ANNA"}
        ' ANNA without admin rights is refused both setting and reading the allocation list.
        Assert.That(S.Dismissing(Function() S.Client.Users.AllocationListSet("Vision", 1, csEngineConstants.LS_APPLICATION.IS_XL, List)), [Is].False)
        Assert.That(S.Dismissing(Function() S.Client.Users.AllocationListGet("Vision", 1, csEngineConstants.LS_APPLICATION.IS_XL)), [Is].Null)
    End Sub

    <Test>
    Public Sub ASecurityViewIsListedUpdatedAndDeletedByBitPosition()
        S = LocalSession.AdminLoggedOn()
        Dim Views = S.Client.SecurityView
        Dim Message As String = ""
        Dim View As New csDtoSecurityViewItem With {.Code = "North region"}
        ' The first detail grants the view to the user ANNA.
        View.Details.Item = {New csDtoSecurityViewDetailsItem With {.Code = "ANNA", .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER}}
        Assert.That(S.Dismissing(Function() Views.Create(View, Message)), [Is].True, Message)
        ' A second view with the same code is refused.
        Assert.That(S.Dismissing(Function() Views.Create(New csDtoSecurityViewItem With {.Code = "North region"}, Message)), [Is].False)
        Assert.That(Views.ListGet().Item.Select(Function(v) v.Code), Has.Member("North region"))
        ' The update replaces the user detail with the administrators' group. It keeps the
        ' BitPosition that Create filled into View.
        View.Details.Item = {New csDtoSecurityViewDetailsItem With {.Code = csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP}}
        Assert.That(S.Dismissing(Function() Views.Update(View, Message)), [Is].True, Message)
        ' Views are found and deleted by BitPosition, not by code.
        Dim Found = Views.Find(View.BitPosition)
        Assert.That(Found.Details.Item.Select(Function(d) d.Code), [Is].EqualTo({csEngineConstants.LE_USER_PROFILE_CODE_ADMIN}))
        Assert.That(Views.Delete(View.BitPosition), [Is].True)
        Assert.That(Views.ListGet().Item.Select(Function(v) v.Code), Has.No.Member("North region"))
    End Sub

    <Test>
    Public Sub MessagesAndFormsAreTranslatedIntoTheChosenLanguage()
        S = LocalSession.LoggedOn()
        ' A MES row whose %%1 takes the first argument of TransMes, and a FRM row for form texts.
        S.ClientRun("INSERT INTO ""Language"" (""Code"", ""Category"", ""English"", ""German"") VALUES ('AGTEST', 'MES', 'Hello %%1', 'Hallo %%1')")
        S.ClientRun("INSERT INTO ""Language"" (""Code"", ""Category"", ""English"", ""German"") VALUES ('AGFORM', 'FRM', 'Orders', 'Bestellungen')")
        Dim Culture = S.Client.Culture
        Culture.Language = csEngineConstants.LS_LANGUAGE.GERMAN
        ' "@AGTEST" with "Anna" gives the German text with the argument put in: "Hallo Anna". Text
        ' without a leading @ comes back unchanged.
        Assert.That(Culture.TransMes("@AGTEST", "Anna"), [Is].EqualTo("Hallo Anna"))
        Assert.That(Culture.TransMes("plain"), [Is].EqualTo("plain"))
        ' The form and its button are both tagged @AGFORM, so both take that row's text.
        Using F As New Form With {.Tag = "@AGFORM"}
            Dim B As New Button With {.Tag = "@AGFORM"}
            F.Controls.Add(B)
            Assert.That(Culture.TransWindowsForm(F), [Is].True)
            Assert.That({F.Text, B.Text}, [Is].EqualTo({"Bestellungen", "Bestellungen"}))
            ' An explicit language translates this form in English only. Culture.Language stays
            ' GERMAN, as checked after the Using block.
            Assert.That(Culture.TransWindowsForm(F, csEngineConstants.LS_LANGUAGE.ENGLISH), [Is].True)
            Assert.That({F.Text, B.Text}, [Is].EqualTo({"Orders", "Orders"}))
        End Using
        Assert.That(Culture.Language, [Is].EqualTo(csEngineConstants.LS_LANGUAGE.GERMAN))
    End Sub

    <Test>
    Public Sub TheDefaultLanguageIsWrittenToTheUsersRegistry()
        S = LocalSession.Start()
        ' The user's current value is saved so the Finally block can put it back.
        Dim Saved = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Vision", "DefaultLang", Nothing)
        Try
            S.Client.Culture.LanguageSetDefault(csEngineConstants.LS_LANGUAGE.GERMAN)
            ' The stored value must read as the language's number in text form.
            Assert.That(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Vision", "DefaultLang", Nothing), [Is].EqualTo(CInt(csEngineConstants.LS_LANGUAGE.GERMAN).ToString))
        Finally
            Using Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Vision")
                ' With no value before, the one written here is deleted, and False keeps a missing
                ' value from raising an error.
                If Saved Is Nothing Then Key.DeleteValue("DefaultLang", False) Else Key.SetValue("DefaultLang", Saved)
            End Using
        End Try
    End Sub

    <Test>
    Public Sub ABeanQueryIsRefusedAtTheEnginesGateAndReturnsNothing()
        S = LocalSession.Start()
        Dim Bean As New Agora.Gateway.csBean
        ' The bean builds its own session from the connection string. When the engine's key check
        ' refuses it, QueryDataSet returns Nothing, and the dismissed box's text lands in
        ' S.Messages.
        Dim Result = S.Dismissing(Function() Bean.QueryDataSet("URL=LOCALHOST;USERNAME=ANNA;PASSWORD=secret1", "SELECT CUST_CODE FROM SA_CUSTOMER"))
        Assert.That(Result, [Is].Null)
        ' The bean's own session went as far as the engine's key check, which refused it.
        Assert.That(S.Messages, Has.Some.Contains("Invaild Development Key"))
        ' Asked for as a table, the refused query returns Nothing too.
        Assert.That(S.Dismissing(Function() Bean.QueryDataTable("URL=LOCALHOST;USERNAME=ANNA;PASSWORD=secret1", "SELECT CUST_CODE FROM SA_CUSTOMER")), [Is].Null)
    End Sub

End Class

Imports Agora.Engine

''' <summary>
''' The users of a repository through the gateway (the fixture of GatewayUserTests): a repository on
''' a database named in lower case, beside another repository, and users logged on just after they
''' are made.
''' </summary>
Partial Public Class GatewayUserTests

    <Test>
    Public Sub ARepositoryOnALowerCaseDatabaseKeepsItsOwnUsers()
        ' Another repository on the same server, with a user of its own.
        Dim Other = LocalSession.Start()
        Try
            Other.Dismissing(Function() Other.Client.LocalClient.Engine.User.Create("OTTO", "Otto Other", "secret9", csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
            LocalSession.SqlRun(LocalSession.SERVER, "DROP DATABASE IF EXISTS agora_lower_repo")
            S = LocalSession.LoggedOn(DatabaseName:="agora_lower_repo")
            Assert.That(S.Client.Users.ListGet().Item.Select(Function(u) u.Code.Trim), [Is].EqualTo({"ANNA"}))
        Finally
            If S IsNot Nothing Then S.Stop()
            S = Nothing
            Other.Stop()
        End Try
    End Sub

    <Test>
    Public Sub AUserMadeAndLoggedOnAtOnceIsFoundEveryTime()
        S = LocalSession.LoggedOn()
        Dim Message As String = ""
        S.Client.Users.Logoff("ANNA", Message, "")
        For i = 1 To 6
            Dim Code = "NEW" & i
            S.Dismissing(Function() S.Client.LocalClient.Engine.User.Create(Code, "New user", "secret1", csEngineConstants.LE_USER_PROFILE_CODE_ADMIN, True, 0, "", 0, False, False))
            Assert.That(LogonResult(Code, "secret1"), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Code)
            S.Client.Users.Logoff(Code, Message, "")
        Next
    End Sub

End Class

''' <summary>
''' The DTO sections' reads of the client settings store (the SQLite store EngineJobsTests sets up
''' for every test): the configuration store and the e-mail settings, as the gateway (018) asks
''' for them through csAgora.DTO.
''' </summary>
Partial Public Class EngineJobsTests

    Private Sub StoreExecute(ByVal Sql As String)
        Using Con = Open(), Cmd = Con.CreateCommand()
            Cmd.CommandText = Sql
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Test()>
    Public Sub ConfigStoreValueComesFromTheStoreOrTheDefault()
        StoreExecute("INSERT INTO ""Config"" VALUES('AGORA', 'PATHS', 'EXPORT', '/tmp/export', 'Export folder')")
        Dim Client As New Agora.Engine.csAgora()

        Dim Found = MessagesDismissed(Function() Client.DTO.Store.Config.ValueGet("AGORA", "PATHS", "EXPORT", "none"))
        Dim Missing = MessagesDismissed(Function() Client.DTO.Store.Config.ValueGet("AGORA", "PATHS", "IMPORT", "none"))

        Assert.That(Found, [Is].EqualTo("/tmp/export"))
        Assert.That(Missing, [Is].EqualTo("none"))
    End Sub

    <Test()>
    Public Sub EmailSettingsAreTheStoredSmtpSettings()
        For Each Row In {"MailClient=SMTP", "SMTPServer=mail.test", "SMTPPort=2525", "MAIL_USERNAME=agent", "MAIL_REPLY=reply@mail.test", "Timeout=45"}
            StoreExecute("INSERT INTO ""Register"" VALUES('LS_MAL', '" & Row.Split("="c)(0) & "', '" & Row.Split("="c)(1) & "')")
        Next
        Dim Client As New Agora.Engine.csAgora()

        Dim Mail = MessagesDismissed(Function() Client.DTO.System.EmailSettingsGet())

        Assert.That(Mail.MailSystem, [Is].EqualTo(Agora.Engine.csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_SMTP))
        Assert.That(Mail.SMTP.ServerName, [Is].EqualTo("mail.test"))
        Assert.That(Mail.SMTP.PortNumber, [Is].EqualTo("2525"))
        Assert.That(Mail.UserName, [Is].EqualTo("agent"))
        Assert.That(Mail.ReplyAddress, [Is].EqualTo("reply@mail.test"))
        ' No passed test is stored, so the settings count as untested.
        Assert.That(Mail.PassedTest, [Is].False)
    End Sub

    ''' <summary>
    ''' A setup file (csSetup, as 002's alert tasks make one) with a multi-line value, saved and
    ''' loaded back.
    ''' </summary>
    <Test()>
    Public Sub ASetupFileKeepsTheBlankLinesOfAMultiLineValue()
        Dim Setup As New Agora.Engine.csSetup()
        Dim FileName = IO.Path.Combine(mDir, "task.set")
        Setup.Clear()
        Setup.Commit("Notes", "first" & vbCrLf & vbCrLf & "third")
        Assert.That(Setup.Save(FileName, "TEST", "1"), [Is].EqualTo(0))

        Setup.Clear()
        Assert.That(Setup.Load(FileName), [Is].EqualTo(0))

        Assert.That(Setup.Read("Notes"), [Is].EqualTo("first" & vbCrLf & vbCrLf & "third"))
    End Sub

    <Test()>
    Public Sub APeriodWithASeparatorIsReadAsYearAndPeriod()
        Dim Period As Integer
        Assert.That(New Agora.Engine.csAgora().Engine.EngineBase.PeriodConvSmart("2001-5", Period), [Is].False)
        Assert.That(Period, [Is].EqualTo(2001005))
    End Sub

End Class

Imports System.Reflection
Imports System.Windows.Forms
Imports Agora.Console
Imports Agora.Engine

''' <summary>
''' Setup's logs in the console of this test process (ConsoleHost): its Logging Details node lists
''' the users' logons that the engine wrote (user logging is on as the install leaves it). In this
''' install (no serialisation; the key and serial checks stay closed) the engine writes a logon
''' through its own user logon (User.LogonSilient, which its desktop clients call); the gateway's
''' logon, which the console's applications use, writes one only for Report Desk and the query
''' services of a serialised install.
''' </summary>
<TestFixture()>
Public Class SetupLogsTests

    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    <OneTimeSetUp()>
    Public Sub ConsoleStart()
        ConsoleHost.Start()
    End Sub

    Private Shared Function Children(ByVal Item As ConsoleTreeItem) As List(Of ConsoleTreeItem)
        Return ConsoleHost.OnUi(Function() Enumerable.Range(0, Item.ChildCount()).Select(Function(i) Item.ChildGet(i)).ToList())
    End Function

    Private Shared Function Tag(ByVal Item As ConsoleTreeItem) As String
        Dim P = Item.GetType().GetProperty("nodeTag")
        Return If(P Is Nothing, "", CStr(P.GetValue(Item)))
    End Function

    <Test()>
    Public Sub SetupsLoggingDetailsListAUsersLogon()
        ConsoleHost.Reload()
        ConsoleHost.Messages.Clear()
        Try
            ' ANNA logs on through the engine's own user logon.
            Dim Engine = ConsoleHost.Agora.Direct.LocalClient.Engine
            Dim Message = ""
            Assert.That(ConsoleHost.OnUi(Function() Engine.User.LogonSilient("ANNA", "secret1", 1, False, False, False, Message)), [Is].EqualTo(csEngineConstants.LS_USER_LOGON.IS_OK), Message)

            ' The administrator logs Setup on with its node's Log on command (its logon window).
            ConsoleHost.Answer("UserLogonForm", Sub(f)
                                                    f.Controls.Find("txUserCode", True)(0).Text = "system"
                                                    f.Controls.Find("txUserPassword", True)(0).Text = ""
                                                    CType(f.Controls.Find("cmOK", True)(0), Button).PerformClick()
                                                End Sub)
            Dim Setup = ConsoleHost.ApplicationItem("VSetup")
            ConsoleHost.Select(Setup)
            ConsoleHost.OnUi(Function() Setup.Commands(0).Execute())
            Assert.That(ConsoleHost.Application("VSetup").IsLoggedOn, [Is].True, String.Join(" / ", ConsoleHost.Messages))
            Assert.That(ConsoleHost.Unanswered(), [Is].Empty)

            ' General > Logging Details shows the logs panel, which fills its rows once it has read them.
            Dim General = Children(Setup).Single(Function(i) Tag(i) = "SETUP/GENERAL")
            ConsoleHost.Select(General)
            Dim Details = Children(General).Single(Function(i) Tag(i) = "SETUP/GENERAL/LoggingDetails")
            ConsoleHost.Select(Details)
            Dim Panel = ConsoleHost.Panel()
            Assert.That(Panel.GetType().Name, [Is].EqualTo("ctlLoggingDetails"), String.Join(" / ", ConsoleHost.Messages))
            Dim Rows = CType(Panel.GetType().GetField("lvLogDetails", ANY).GetValue(Panel), ListView)
            ' date, session, user, type, description, computer, application
            Dim Listed As Func(Of List(Of String())) = Function() ConsoleHost.OnUi(Function() Rows.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()).ToList())
            Dim Until = Now.AddSeconds(20)
            While Listed().Count = 0 AndAlso Now < Until
                Threading.Thread.Sleep(100)
            End While
            Dim Logons = Listed().Where(Function(r) r(3) = "Logon").ToList()
            Assert.That(Logons.Select(Function(r) r(2)), Has.Member("ANNA / Admin"), String.Join(" / ", Listed().Select(Function(r) r(2) & " " & r(3))))
        Finally
            ConsoleHost.Reload()
        End Try
    End Sub

End Class

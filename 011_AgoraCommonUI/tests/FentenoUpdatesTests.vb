Imports System.IO
Imports Agora.CommonUI
Imports Agora.Engine

''' <summary>
''' The product updates control (FentenoUpdatesControl) on a local gateway session behind the
''' engine's licence gate (LocalSession) with the product UPDP installed: the installed products,
''' the new and newer ones of an update folder, and the download of a newer one.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FentenoUpdatesTests

    Private S As LocalSession
    Private Updates As String
    Private Host As Form

    <TearDown>
    Public Sub SessionStop()
        If Host IsNot Nothing Then Host.Dispose()
        Host = Nothing
        If S IsNot Nothing Then S.Stop()
        S = Nothing
        If Updates IsNot Nothing AndAlso Directory.Exists(Updates) Then Directory.Delete(Updates, True)
        Updates = Nothing
    End Sub

    ''' <summary>Each row's columns but the build date's (column DateColumn).</summary>
    Private Shared Function Rows(ByVal List As ListView, ByVal DateColumn As Integer) As String()
        Return List.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).Where(Function(t, n) n <> DateColumn))).ToArray()
    End Function

    <Test>
    Public Sub TheControlListsInstalledAndUpdateProductsAndDownloadsTheNewerOne()
        S = LocalSession.Start("UPDP")
        Updates = Path.Combine(Path.GetTempPath(), "agora_updates_" & Guid.NewGuid.ToString("N"))
        ProductFileWrite(Path.Combine(Updates, "UPDP"), "UPDP", "2", Now)
        ProductFileWrite(Path.Combine(Updates, "NEWP"), "NEWP", "1", Now)
        Dim Control As New FentenoUpdatesControl
        Host = New Form
        Host.Controls.Add(Control)
        Host.Show()
        Control.Initialize(S.Client)
        Dim Installed = DirectCast(Control.Controls.Find("lvProducts", True)(0), ListView)
        Dim Found = DirectCast(Control.Controls.Find("lvUpdates", True)(0), ListView)

        S.Dismissing(Function()
                         Control.DisplayInstalledAlrivik()
                         Return 0
                     End Function)
        ' Description, version, (date,) author, product code.
        Assert.That(Rows(Installed, 2), [Is].EqualTo({"UPDP|1||UPDP"}))

        Control.Controls.Find("cbUpdateServers", True)(0).Text = Updates
        S.Dismissing(Function()
                         DirectCast(Control.Controls.Find("cmCheckForUpdates", True)(0), Button).PerformClick()
                         Return 0
                     End Function)
        ' Description, status, version, (date,) author, product code: the newer one first, checked.
        Dim Updated = S.Client.Culture.TransMes("@UPDATED")
        Assert.That(Rows(Found, 3), [Is].EqualTo({"UPDP|" & Updated & "|2|Tester|UPDP", "NEWP||1|Tester|NEWP"}), String.Join(" / ", S.Messages))
        Assert.That(Found.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked), [Is].EqualTo({True, False}))

        S.Dismissing(Function()
                         DirectCast(Control.Controls.Find("cmDownloadUpdates", True)(0), Button).PerformClick()
                         Return 0
                     End Function)
        Assert.That(Rows(Installed, 2), [Is].EqualTo({"UPDP|2|Tester|UPDP"}), String.Join(" / ", S.Messages))
    End Sub

End Class

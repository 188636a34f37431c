Imports Agora.CommonUI
Imports Agora.Common.Base

''' <summary>
''' The dialogs of the common UI that open without a gateway session, each through its own Show
''' call, under Xvfb. The gateway runs in local mode without a session: its translation then
''' leaves the texts as they are, and errors are logged (SilentRunning), not shown. The engine that
''' its translation makes finds its installation and client settings store as the setup leaves
''' them (LocalSession.InstallPrepare).
''' </summary>
<TestFixture>
Public Class CommonUiTests

    Private mInstall As LocalSession

    <OneTimeTearDown>
    Public Sub InstallRemove()
        mInstall.Stop()
    End Sub

    <OneTimeSetUp>
    Public Sub InitialiseCommonUi()
        mInstall = New LocalSession
        mInstall.InstallPrepare()
        Dim agora As New Agora.Gateway.csAgora
        agora.System.SilentRunning = True
        ' The gateway's client start makes the engine that its translation uses; the engine's
        ' notice of the store it opens is dismissed.
        Dim message As String = ""
        Assert.That(mInstall.Dismissing(Function() agora.System.ClientStart(message)), [Is].True, message)
        CommonUIBase.Initialise(agora)
    End Sub

    ''' <summary>
    ''' Runs work on the UI thread once a form of type T is open, then returns what the dialog
    ''' call returned.
    ''' </summary>
    Private Shared Function WhileOpen(Of T As Form, R)(ByVal work As Action(Of T), ByVal show As Func(Of R)) As R
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub(s, e)
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is T AndAlso f.Visible Then
                                           timer.Stop()
                                           work(DirectCast(f, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            Return show()
        Finally
            timer.Dispose()
        End Try
    End Function

    Private Shared Function Buttons(ByVal f As MessageBoxForm) As List(Of Button)
        Dim list As New List(Of Button)
        For Each c As Control In f.flpButtons.Controls
            list.Add(DirectCast(c, Button))
        Next
        Return list
    End Function

    <Test>
    Public Sub CommonMessageBoxShowsTheMessageAndAnswersWithTheClickedButton()
        Dim seen As New List(Of String)
        Dim result = WhileOpen(Of MessageBoxForm, DialogResult)(
            Sub(f)
                seen.Add(f.Text)
                seen.Add(f.lblMessage.Text)
                seen.Add(CStr(Buttons(f).Count))
                seen.Add(CStr(f.picIcon.Visible))
                Buttons(f)(1).PerformClick()
            End Sub,
            Function() CommonUIBase.CommonMessageBox("Delete the query?", "Query", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question))

        Assert.That(result, [Is].EqualTo(DialogResult.No))
        Assert.That(seen, [Is].EqualTo({"Query", "Delete the query?", "3", "True"}))
    End Sub

    <Test>
    Public Sub MessageBoxClosedWithoutAClickAnswersWithItsCancelChoice()
        Dim choices As New List(Of String)({"&Retry", "&Ignore"})
        Dim box As New MessageBoxForm("Disk full", "Save", choices, Nothing, 0, 1)
        Dim result = WhileOpen(Of MessageBoxForm, Integer)(Sub(f) f.Close(), Function() box.Show())
        Assert.That(result, [Is].EqualTo(1))

        ' Without a cancel choice the box stays open until a button is clicked.
        Dim noCancel As New MessageBoxForm("Disk full", "Save", choices, Nothing, 0, -1)
        Dim stayedOpen As Boolean
        result = WhileOpen(Of MessageBoxForm, Integer)(
            Sub(f)
                f.Close()
                stayedOpen = f.Visible
                Buttons(f)(0).PerformClick()
            End Sub,
            Function() noCancel.Show())
        Assert.That(stayedOpen, [Is].True)
        Assert.That(result, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub VisualiserWrapsAllValuesAndKeepsItsWindowSizeForTheNextShow()
        Dim first As New VisualiserForm
        Dim wrapped As New List(Of Boolean)
        WhileOpen(Of VisualiserForm, DialogResult)(
            Sub(f)
                f.Size = New Size(640, 420)
                f.chkWordWrap.Checked = True
                wrapped.AddRange({f.txtValue.WordWrap, f.txtValueFrom.WordWrap, f.txtValueTo.WordWrap})
                f.cmdClose.PerformClick()
            End Sub,
            Function() first.ShowDialog())
        Assert.That(wrapped, [Is].EqualTo({True, True, True}))
        Assert.That(first.WindowMetrics, [Is].Not.Null)

        Dim second As New VisualiserForm With {.WindowMetrics = first.WindowMetrics}
        Dim size As Size
        WhileOpen(Of VisualiserForm, DialogResult)(
            Sub(f)
                size = f.Size
                f.Close()
            End Sub,
            Function() second.ShowDialog())
        Assert.That(size, [Is].EqualTo(New Size(640, 420)))
    End Sub

End Class

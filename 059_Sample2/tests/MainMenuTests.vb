Imports System.Reflection
Imports Sample2

''' <summary>
''' The sample's main menu under Xvfb: session start through the gateway in local mode, which
''' passes the engine's development-key gate the placeholder key and is refused there.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainMenuTests

    ''' <summary>
    ''' Runs a UI action and closes every message box the program shows meanwhile, returning their texts.
    ''' </summary>
    Private Shared Function CloseMessages(ByVal Action As Action) As List(Of String)
        Dim Messages As New List(Of String)
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f.GetType().Name = "MessageBoxForm" Then
                            Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            Messages.Add(If(Text Is Nothing, f.Text, CStr(Text.GetValue(f))))
                            f.Close()
                        End If
                    Next
                End Sub
            Tick.Start()
            Action()
        End Using
        Return Messages
    End Function

    <Test>
    Public Sub ALocalSessionStartIsRefusedAtTheEnginesGateAndTheSamplesStayLocked()
        Using fm As New MainMenu
            fm.Show()
            Assert.That(fm.cbWebServiceURL.Text, [Is].EqualTo("LocalClient"))
            Assert.That(mdSample.BusinessUnit, [Is].EqualTo("PK1"))

            Dim Messages = CloseMessages(Sub() fm.cmSessionStart.PerformClick())

            ' The engine's refusal of the placeholder key that the gateway passes.
            Assert.That(Messages, Has.Some.Contains("development key"), String.Join(" / ", Messages))
            Assert.That(mdSample.oAgora.System.SessionActive, [Is].False)
            Assert.That(mdSample.oAgora.LocalClient, [Is].Null)
            Assert.That(fm.txSessionID.Text, [Is].Empty)
            Assert.That(fm.gbSamples.Enabled, [Is].False)
            Assert.That(fm.cmSessionStart.Enabled, [Is].True)
            CloseMessages(Sub() fm.Close())
        End Using
    End Sub

    <Test>
    Public Sub ABlankBusinessUnitFallsBackToPK1()
        Using fm As New MainMenu
            fm.Show()
            fm.TxTestBusinessUnit.Text = "  DEM "
            Assert.That(mdSample.BusinessUnit, [Is].EqualTo("DEM"))
            fm.TxTestBusinessUnit.Text = "   "
            Assert.That(mdSample.BusinessUnit, [Is].EqualTo("PK1"))
            CloseMessages(Sub() fm.Close())
        End Using
    End Sub

End Class

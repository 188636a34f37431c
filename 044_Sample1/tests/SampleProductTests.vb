Imports System.Reflection
Imports Sample1

''' <summary>
''' The sample's fourth screen on its product SS5 (the sample data's DataLink product) against the
''' web service (036) served here behind the licence gate, as 036's own tests serve it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SampleProductTests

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

    Private Shared Function Rows(ByVal List As ListView) As String()
        Return List.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Test>
    Public Sub TheFourthSampleShowsTheSuperFieldsMandatoryFiltersAndSuperFieldValuesOfSS5()
        Dim Local = Global.Agora.WS.Tests.LocalSession.Start("SS5")
        Try
            Local.SuperUserCreate()
            Using Service As New Global.Agora.WS.Tests.WebService(GetType(Global.Agora.WS.Tests.PassedGate)), fm As New MainMenu
                fm.Show()
                fm.cbWebServiceURL.Text = Service.Url & "/Alrivik.asmx"
                fm.txUserCode.Text = "ANNA"
                fm.txUserPassword.Text = "secret1"
                Assert.That(CloseMessages(Sub() fm.cmSessionStart.PerformClick()), [Is].Empty, Service.GateLog)
                mdSample.BusinessUnit = "DEM"

                Using Sample As New wnSample4
                    Sample.Show()
                    Assert.That(CloseMessages(Sub() Sample.cmShowSuperFields.PerformClick()), [Is].Empty)
                    Assert.That(Rows(Sample.lvResults), [Is].EqualTo({"SS5.DB.DBC|DbC|IS_RANGE"}))
                    ' Table LA marks no field mandatory: the list is empty.
                    Assert.That(CloseMessages(Sub() Sample.cmShowMandatoryFilters.PerformClick()), [Is].Empty)
                    Assert.That(Rows(Sample.lvResults), [Is].Empty)
                    Assert.That(CloseMessages(Sub() Sample.cmShowSuperValues.PerformClick()), [Is].Empty)
                    Assert.That(Rows(Sample.lvResults), [Is].EqualTo({"SS5.DB.DBC|DEM|DEM", "SS5.DB.DBC|PK1|PK1"}))
                    CloseMessages(Sub() Sample.Close())
                End Using

                CloseMessages(Sub() fm.cmSessionEnd.PerformClick())
            End Using
        Finally
            Local.Stop()
        End Try
    End Sub

End Class

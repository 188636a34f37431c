Imports Agora.Engine
Imports Stub = Agora.WS.Stubs.Alrivik
Imports System.Windows.Forms

''' <summary>
''' The gateway's own jobs that run without the engine's query core: session start in local mode
''' (through the engine's start and its development-key gate), the choice between local engine and
''' web service by the session URL, and the clone between engine and web-service DTOs.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayTests

    Private Shared Function NewSilentAgora() As Agora.Gateway.csAgora
        Dim a As New Agora.Gateway.csAgora
        ' Errors are logged instead of shown in message boxes.
        a.System.SilentRunning = True
        Return a
    End Function

    ''' <summary>
    ''' Runs Job while a timer on this thread closes every window that comes up (the engine's own
    ''' message boxes on its way to the gate); Messages collects their texts.
    ''' </summary>
    Private Shared Function RunDismissing(Of T)(ByVal Job As Func(Of T), ByVal Messages As List(Of String)) As T
        Dim Ticker As New Timer()
        Ticker.Interval = 200
        AddHandler Ticker.Tick, Sub()
                                    For Each F As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        Dim Field = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        Messages.Add(F.Text & ": " & If(Field Is Nothing, "", CStr(Field.GetValue(F))))
                                        F.Close()
                                    Next
                                End Sub
        Ticker.Start()
        Try
            Return Job()
        Finally
            Ticker.Stop()
            Ticker.Dispose()
        End Try
    End Function

    ''' <summary>A port on 127.0.0.1 on which nothing listens.</summary>
    Private Shared Function ClosedPort() As Integer
        Dim l As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, System.Net.IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    <Test>
    Public Sub LocalSessionStartIsRefusedByTheEnginesDevelopmentKeyGate()
        Dim a = NewSilentAgora()
        Dim err As String = ""
        Dim Messages As New List(Of String)

        Dim ok = RunDismissing(Function() a.System.SessionStart(csEngineConstants.LS_APPLICATION.IS_XL, err, "LOCALHOST"), Messages)

        Assert.That(ok, [Is].False)
        ' The engine's own refusal of the placeholder key that the gateway passes.
        Assert.That(err, Does.Contain("development key"))
        Assert.That(a.System.WebServiceMode, [Is].False)
        Assert.That(a.System.SessionActive, [Is].False)
        ' A refused start drops the engine, so the next start makes a fresh one.
        Assert.That(a.LocalClient, [Is].Null)
        Assert.That(a.Fenteno.System, [Is].Null)
    End Sub

    <Test>
    Public Sub WebServiceUrlSelectsTheServiceAndNormalisesBothAddresses()
        Dim a = NewSilentAgora()
        Dim err As String = ""
        Dim url = "http://127.0.0.1:" & ClosedPort() & "/Agora.WS"

        ' Nothing answers there: the start fails, but the mode and both service addresses are set.
        Dim ok = a.System.SessionStart(csEngineConstants.LS_APPLICATION.IS_XL, err, url)

        Assert.That(ok, [Is].False)
        Assert.That(a.System.WebServiceMode, [Is].True)
        Assert.That(a.LocalClient, [Is].Null)
        Assert.That(a.WebService.Url, [Is].EqualTo(url & "/ALRIVIK.ASMX"))
        Assert.That(a.WebServiceAdmin.Url, [Is].EqualTo(url & "/ADMIN.ASMX").IgnoreCase)
        Assert.That(a.System.SessionActive, [Is].False)
    End Sub

    <Test>
    Public Sub SessionShutdownAndValidityWithoutASession()
        Dim a = NewSilentAgora()
        Dim err As String = ""

        Assert.That(a.System.SessionShutdown(err), [Is].False)
        Assert.That(err, Does.Contain("already inactive"))
        Assert.That(a.System.SessionIsValid(), [Is].False)
    End Sub

    <Test>
    Public Sub UserLogonWithoutASessionIsRefused()
        Dim a = NewSilentAgora()
        Dim msg As String = ""
        Dim devMsg As String = ""

        Dim r = a.Users.Logon("system", "secret", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, msg, devMsg)

        Assert.That(r, [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.INTERNAL_ERROR))
        Assert.That(msg, Does.Contain("no active Session"))
        Assert.That(a.Users.LogonDone, [Is].False)
    End Sub

    <Test>
    Public Sub QueryItemClonesFromEngineToWebServiceDtoAndBack()
        Dim a = NewSilentAgora()
        Dim cl As New csDtoQueryItem
        cl.ProductCode = "SALES"
        cl.TableCode = "ORDERS"

        Dim ws As Stub.csDtoQueryItem = a.Library.CloneObjectQueryItemToWS(cl)

        Assert.That(ws, [Is].Not.Null)
        Assert.That(ws.ProductCode, [Is].EqualTo("SALES"))
        Assert.That(ws.TableCode, [Is].EqualTo("ORDERS"))

        Dim back As csDtoQueryItem = a.Library.CloneObjectQueryItemToClient(ws)
        Assert.That(back.ProductCode, [Is].EqualTo("SALES"))
        Assert.That(back.TableCode, [Is].EqualTo("ORDERS"))
    End Sub

    <Test>
    Public Sub RecordSetFromTheWebServiceMapsColumnTypesAndRowCategories()
        Dim a = NewSilentAgora()
        Dim ws As New Stub.csDtoRecordSet
        ws.ProductCode = "SALES"
        ws.ColumnCount = 1
        ws.Columns = New Stub.csDtoRecordSetColumnList
        ws.Columns.Item = {New Stub.csDtoRecordSetColumnItem With {.CodePath = "ORDERS.DATE", .DataType = Stub.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE}}
        ws.Item = {New Stub.csDtoRecordSetItem With {.Category = Stub.LS_RECORDSET_ROW_CATAGORY.IS_NORMAL, .Value = New Object() {"2026-01-31"}},
                   New Stub.csDtoRecordSetItem With {.Category = Stub.LS_RECORDSET_ROW_CATAGORY.IS_GRAND_TOTAL, .Value = New Object() {""}}}

        Dim cl As csDtoRecordSet = a.Library.CloneObjectQueryRecordSetToClient(ws)

        Assert.That(cl.ProductCode, [Is].EqualTo("SALES"))
        Assert.That(cl.Columns.Item(0).CodePath, [Is].EqualTo("ORDERS.DATE"))
        Assert.That(cl.Columns.Item(0).DataType, [Is].EqualTo(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE))
        Assert.That(cl.Item(0).Category, [Is].EqualTo(csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_NORMAL))
        Assert.That(cl.Item(0).Value(0), [Is].EqualTo("2026-01-31"))
        Assert.That(cl.Item(1).Category, [Is].EqualTo(csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_GRAND_TOTAL))
    End Sub

    <Test>
    Public Sub FormMenuItemsAfterASeparatorAreCollectedAndTranslated()
        Dim a = NewSilentAgora()
        Using F As New Form
            Dim Menu As New MenuStrip
            Menu.Items.Add(New ToolStripSeparator)
            Menu.Items.Add(New ToolStripMenuItem("@FILE") With {.Tag = "@FILE"})
            F.Controls.Add(Menu)

            Dim Keys As String() = a.Culture.WindowsForms.WinFormGetKeys(F)
            Assert.That(Keys, Does.Contain("@FILE"))
            Dim Texts As String() = Keys.Select(Function(k) If(k = "@FILE", "File", k)).ToArray()
            Assert.That(a.Culture.WindowsForms.WinFormSetDescriptions(F, Keys, Texts), [Is].True)
            Assert.That(Menu.Items(1).Text, [Is].EqualTo("File"))
        End Using
    End Sub

End Class

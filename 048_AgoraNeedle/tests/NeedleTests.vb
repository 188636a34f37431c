Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO

''' <summary>
''' Needle's jobs through its facade Main: the dialogs it opens and the Fenteno data access, with
''' the engine started against its server tables and sample product (017's src/Database scripts)
''' in a MariaDB database of its own, reached through ODBC (driver "MariaDB Unicode"). The engine's
''' development-key check stays closed: the fixture begins from the state a passed check leaves
''' (the engine's Main run, the application recorded, its SystemStart) and the gateway's Fenteno
''' objects built as its session start builds them after that check.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class NeedleTests

    Inherits NeedleSession

    ''' <summary>
    ''' The prefix for the database and temp folder that NeedleSession creates. A random suffix
    ''' follows it, so each run gets a database and folder of its own.
    ''' </summary>
    Protected Overrides ReadOnly Property DatabasePrefix As String
        Get
            Return "AGORA_NEEDLE_TEST_"
        End Get
    End Property

    <Test()>
    Public Sub LookupReturnsTheChosenRow()
        Dim Data As New Agora.Needle.Lookup.DetailBasic
        Data.Text = "Customers"
        Data.ColumnHeader = {New Agora.Needle.Lookup.ColumnItem With {.Text = "Code", .Width = 60}, New Agora.Needle.Lookup.ColumnItem With {.Text = "Name"}}
        Data.Item = {New Agora.Needle.Lookup.DataItem With {.Value = {"C001", "Alder"}},
                     New Agora.Needle.Lookup.DataItem With {.Value = {"C002", "Birch"}}}
        ' The cancel test below uses the same metrics key, so both tests read and write one stored
        ' size.
        Data.WindowMetrics = New Agora.Needle.WindowMetricDetail("NeedleTests", "wmLookup")
        Dim Shown As String = ""
        ' WhileShown's timer calls this handler once the lookup form opens. The handler records
        ' the title and row count, then selects C002 and clicks OK, so the call to Needle.Lookup
        ' can return.
        Dim Chosen = WhileShown(Sub(f)
                                    Dim Form = DirectCast(f, Agora.Needle.LookupBasic)
                                    Shown = Form.Text & "|" & Form.lvItem.Items.Count
                                    Dim Row = Form.lvItem.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "C002")
                                    Row.Selected = True
                                    Form.Controls.Find("cmdOk", True)(0).Select()
                                    DirectCast(Form.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                End Sub,
                                Function() Needle.Lookup(Data))
        Assert.That(Shown, [Is].EqualTo("Customers|2"))
        ' Chosen holds the selected rows, and SubItems(1) is the second column. The row for C002
        ' therefore gives the name typed for it above.
        Assert.That(Chosen(0).SubItems(1).Text, [Is].EqualTo("Birch"))
    End Sub

    <Test()>
    Public Sub LookupCancelledGivesNothing()
        Dim Data As New Agora.Needle.Lookup.DetailBasic
        Data.ColumnHeader = {New Agora.Needle.Lookup.ColumnItem With {.Text = "Code"}}
        Data.Item = {New Agora.Needle.Lookup.DataItem With {.Value = {"C001"}}}
        Data.WindowMetrics = New Agora.Needle.WindowMetricDetail("NeedleTests", "wmLookup")
        Dim Chosen = WhileShown(Sub(f) DirectCast(f.Controls.Find("cmdCancel", True)(0), Button).PerformClick(),
                                Function() Needle.Lookup(Data))
        ' Cancel gives Nothing, not an empty selection.
        Assert.That(Chosen, [Is].Null)
    End Sub

    <Test()>
    Public Sub ReportShowsTheTextInTheViewer()
        Dim Shown As String = ""
        WhileShown(Sub(f)
                       Dim Viewer = DirectCast(f, Agora.Needle.TextViewer)
                       Shown = Viewer.Text & "|" & Viewer.txtMessage.Text
                   End Sub,
                   Function()
                       ' An empty (s, e) handler is passed. The test reads only the viewer's title
                       ' and text, and WhileShown closes the viewer after the handler, so Report
                       ' returns.
                       Needle.Report("Validation", New Agora.Needle.WindowMetricDetail("NeedleTests", "wmReport"), "Line one" & vbCrLf & "Line two", Sub(s, e)
                                                                                                                                                   End Sub)
                       Return 0
                   End Function)
        ' The title comes before the bar and the message after it, with its CRLF kept.
        Assert.That(Shown, [Is].EqualTo("Validation|Line one" & vbCrLf & "Line two"))
    End Sub

    <Test()>
    Public Sub InputMessageBoxReturnsTheTypedTextOrCancel()
        Dim Cancelled As Boolean = True
        Dim Answer = WhileShown(Sub(f)
                                    Dim Box = DirectCast(f, Agora.Needle.frmInputBox)
                                    ' The prompt and the default text are already on the form when
                                    ' the timer's handler first sees it.
                                    Assert.That(Box.lblPrompt.Text, [Is].EqualTo("Budget name?"))
                                    Assert.That(Box.txtInput.Text, [Is].EqualTo("Draft"))
                                    Box.txtInput.Text = "Budget 2027"
                                    Box.cmdOK.PerformClick()
                                End Sub,
                                Function() Needle.InputMessageBox("Budget name?", "Draft", Cancelled, Nothing, "Name"))
        ' Cancelled starts True, so this assert shows that OK set it to False.
        Assert.That({Answer, Cancelled.ToString}, [Is].EqualTo({"Budget 2027", "False"}))

        ' Cancel returns an empty string whatever the box held, and sets Cancelled back to True
        ' after the first call left it False.
        Answer = WhileShown(Sub(f) DirectCast(f, Agora.Needle.frmInputBox).cmdCancel.PerformClick(),
                            Function() Needle.InputMessageBox("Budget name?", "Draft", Cancelled, Nothing, "Name"))
        Assert.That({Answer, Cancelled.ToString}, [Is].EqualTo({"", "True"}))
    End Sub

    <Test()>
    Public Sub InputComboBoxReturnsTheIndexOfTheChosenValue()
        Dim Cancelled As Boolean = True
        Dim Shown As String = ""
        Dim Index = WhileShown(Sub(f)
                                   Dim Box = DirectCast(f, Agora.Needle.frmInputCombo)
                                   ' Shown gathers the item count, the opening text and Help's
                                   ' visibility. With three items, the default index 1 opens on
                                   ' Balance, and Help stays hidden.
                                   Shown = Box.cboItems.Items.Count & "|" & Box.cboItems.Text & "|" & Box.cmdHelp.Visible
                                   ' Index 2 is Name, so the value returned is 2, its position in
                                   ' the caller's list.
                                   Box.cboItems.SelectedIndex = 2
                                   Box.cmdOK.PerformClick()
                               End Sub,
                               Function() Needle.InputComboBox("Field?", New List(Of String)({"Region", "Balance", "Name"}), 1, Cancelled, "Fields"))
        Assert.That({Shown, Index.ToString, Cancelled.ToString}, [Is].EqualTo({"3|Balance|False", "2", "False"}))

        Index = WhileShown(Sub(f) DirectCast(f, Agora.Needle.frmInputCombo).cmdCancel.PerformClick(),
                           Function() Needle.InputComboBox("Field?", New List(Of String)({"Region"}), 0, Cancelled))
        Assert.That({Index.ToString, Cancelled.ToString}, [Is].EqualTo({"-1", "True"}))
    End Sub

    <Test()>
    Public Sub AboutShowsTheLicenceAsTheEngineReportsIt()
        ' The expected text is built from the engine's own serialisation details, so the asserts
        ' hold in demo mode and in licensed mode.
        Dim Serial = Needle.Agora.Direct.System.SerialisationDetailsGet
        Dim Shown As String = ""
        WhileShown(Sub(f)
                       Dim About = DirectCast(f, Agora.Needle.frmAbout)
                       Shown = About.lblProductName.Text & "|" & About.lblLicenseInfo.Text
                       About.cmdClose.PerformClick()
                   End Sub,
                   Function()
                       Needle.ShowAbout("Budget Q&A", New Drawing.Icon(Drawing.SystemIcons.Application, 32, 32), True)
                       Return 0
                   End Function)
        ' A label shows a single "&" as a mnemonic, so the product name is shown with it doubled:
        ' "Budget Q&A" becomes "Budget Q&&A".
        Assert.That(Shown, Does.StartWith("Budget Q&&A ("))
        Assert.That(Shown, Does.Contain(" : " & Serial.Licensee & vbCrLf))
        ' The demo marker and licensee number appear exactly when the engine reports demo mode.
        Assert.That(Shown.Contains(Needle.Agora.Translate("@DEMO_MODE") & " / " & Serial.LicenseeNo), [Is].EqualTo(Serial.ModeDemo))
        ' An unset expiry date (Nothing, the Date default) is not looked for. Any other date must
        ' appear in long date form.
        If Serial.ExpiryDate <> Nothing Then Assert.That(Shown, Does.Contain(Serial.ExpiryDate.ToString("D")))
        Assert.That(Shown, Does.Contain(Needle.Agora.Direct.LocalClient.Engine.System.EngineVersion))
    End Sub

    <Test()>
    Public Sub MessageBoxExReturnsTheClickedButton()
        Dim Clicked = WhileShown(Sub(f)
                                     Dim Box = DirectCast(f, Agora.Needle.MessageBoxEx)
                                     ' The buttons sit in the flow panel flpButtons. Skip is
                                     ' second of Save, Skip and Cancel, so Show returns its
                                     ' zero-based index, 1.
                                     Box.Controls.Find("flpButtons", True)(0).Controls.Cast(Of Button).First(Function(b) b.Text = "Skip").PerformClick()
                                 End Sub,
                                 Function() New Agora.Needle.MessageBoxEx("Workbook changed", "Save", New List(Of String)({"Save", "Skip", "Cancel"}), Nothing, 2, 0).Show())
        Assert.That(Clicked, [Is].EqualTo(1))
    End Sub

    ''' <summary>
    ''' A record number typed below the first is brought up to it before it becomes current.
    ''' </summary>
    <Test()>
    Public Sub RecordSelectorKeepsTheTypedRecordInRange()
        Using Selector As New Agora.Needle.RecordSelector
            Selector.RecordCount = 5
            Selector.tbnRecordCurrent.Text = "0"
            ' tbnRecordCurrent_Leave is private, so reflection calls it with a null sender and
            ' null arguments, as leaving the box would. With 5 records, a typed 0 becomes 1.
            GetType(Agora.Needle.RecordSelector).GetMethod("tbnRecordCurrent_Leave", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Selector, {Nothing, Nothing})
            Assert.That(Selector.RecordCurrent, [Is].EqualTo(1))
        End Using
    End Sub

    ''' <summary>
    ''' A write that fails once the file is made still closes it, so the next write succeeds.
    ''' </summary>
    <Test()>
    Public Sub AFailedWriteLeavesTheFileClosed()
        Dim FileName = Path.Combine(mDir, "image.dat")
        ' The same file name is used both times. If the failed call had left a handle open, the
        ' second write could not open the file.
        Assert.That(Needle.ByteArrayToFile(Nothing, FileName), [Is].False)
        Assert.That(Needle.ByteArrayToFile({1, 2}, FileName), [Is].True)
    End Sub

    <Test()>
    Public Sub TheSystemFormHoldsTheSystemIcons()
        Assert.That(Needle.SystemIcons.ImageList.Images.Count, [Is].EqualTo(1))
    End Sub

    <Test()>
    Public Sub FentenoReadsRowsFromTheSampleDatabase()
        ' Logs on with the account that EngineStart creates, before the query is built and run.
        Assert.That(Needle.Agora.User.LogOn("ANNA", "secret1"), [Is].True)
        ' A detail-report query on the sample customer table, with one output column and a filter
        ' of REGION equal to SOUTH.
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_NAME")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "SOUTH", Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        ' The converter writes the SQL into Sql by reference. That text is also the failure
        ' message of the next assert.
        Needle.Agora.Direct.LocalClient.DTO.Query.ConvertQueryToSQL(Query, Sql)
        Dim Rows As Agora.Engine.csDtoRecordSet = Nothing
        Assert.That(Needle.Agora.Fenteno.QueryExecuteAlchemySql(Sql, Rows), [Is].True, Sql)
        ' Only one sample customer is in the SOUTH region, so a single name comes back.
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0))).ToArray(), [Is].EqualTo({"Birch Supplies"}))
        ' A statement against an unknown table gives False rather than an exception.
        Assert.That(Needle.Agora.Fenteno.QueryExecuteAlchemySql("SELECT NOTHING FROM NOWHERE", Rows), [Is].False)
    End Sub

    <Test()>
    Public Sub FentenoOpensRecordsetsOverAdo()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Dim Rs As ADODB.Recordset = Nothing
        ' ORDER BY fixes the row order, so the list compare below can be exact.
        Assert.That(Needle.Agora.Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT CUST_CODE, BALANCE FROM SA_CUSTOMER ORDER BY CUST_CODE"), [Is].True)
        Dim Codes As New List(Of String)
        Do While Not Rs.EOF
            Codes.Add(CStr(Rs.Fields("CUST_CODE").Value))
            Rs.MoveNext()
        Loop
        ' Wrapup is called as soon as reading ends, before the assert, so a failed compare does
        ' not leave the recordset open.
        Needle.Agora.Fenteno.RecordSetWrapup(Rs)
        Assert.That(Codes, [Is].EqualTo({"C001", "C002", "C003"}))
        Needle.Agora.Fenteno.ConnectionClose(Connection)
    End Sub

    <Test()>
    Public Sub NestedTransactionsCommitOnceAndRollBackTogether()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Dim Fenteno = Needle.Agora.Fenteno
        ' There are two begins, then one commit and one rollback. The inner commit does not reach
        ' the database, and the outer rollback undoes the update.
        Fenteno.ConnectionBeginTransaction(Connection)
        Fenteno.ConnectionBeginTransaction(Connection)
        Assert.That(Fenteno.ConnectionExecute(Connection, "UPDATE SA_CUSTOMER SET CUST_NAME = 'Alder Two' WHERE CUST_CODE = 'C001'"), [Is].True)
        Fenteno.ConnectionCommit(Connection)
        Fenteno.ConnectionRollback(Connection)
        Dim Rs As ADODB.Recordset = Nothing
        Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT CUST_NAME FROM SA_CUSTOMER WHERE CUST_CODE = 'C001'")
        ' Read on the same connection after the rollback, the name is the sample's original, not
        ' the updated one.
        Assert.That(CStr(Rs.Fields(0).Value), [Is].EqualTo("Alder Trading"))
        Fenteno.RecordSetWrapup(Rs)
        Fenteno.ConnectionClose(Connection)
    End Sub

    ''' <summary>
    ''' The statement builders of the data layer: values go as parameters (a quote in a name is
    ''' stored as typed), an update or delete touches only the rows its WHERE values select, and a
    ''' statement the database refuses reports False.
    ''' </summary>
    <Test()>
    Public Sub SqlHandlersWriteOnlyTheSelectedRows()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Try
            Dim Insert As New Agora.Needle.SqlHandlerInsert("SA_CUSTOMER")
            ' Values go by position in the table's column order: code, name, region and balance.
            ' The name carries a quote and an ampersand.
            Insert.AddValue("C900") : Insert.AddValue("O'Brien & Sons") : Insert.AddValue("WEST") : Insert.AddValue("0", True)
            Assert.That(Insert.Execute(Connection, "Vision"), [Is].True)

            Dim Update As New Agora.Needle.SqlHandlerUpdate("SA_CUSTOMER")
            Update.AddUpdateValue("REGION", "NORTH")
            ' The WHERE value holds the quote and the ampersand, so the update finds the row only
            ' if both are matched as typed.
            Update.AddWhereValue("CUST_NAME", "O'Brien & Sons")
            Assert.That(Update.Execute(Connection, "Vision"), [Is].True)

            Dim Read As New Agora.Needle.SqlHandlerSelect("SA_CUSTOMER")
            Read.AddSelectColumnName("CUST_CODE")
            Read.AddWhereValue("REGION", "NORTH")
            ' Both WHERE values must hold. NORTH with BALANCE below 100 gives C003 and the new
            ' C900, whose balance is 0, and leaves out C001.
            Read.AddWhereValue("BALANCE", 100, Agora.Needle.SqlHandlerOperator.LessThan)
            Assert.That(Read.Execute(Connection, "Vision"), [Is].True)
            Dim Codes As New List(Of String)
            While Not Read.EOF
                Codes.Add(CStr(Read.GetValue(0)))
                Read.MoveNext()
            End While
            ' Called once the rows are read, before the next handler uses the connection.
            Read.Finish()
            ' Sorted because this SELECT has no ORDER BY.
            Codes.Sort()
            Assert.That(Codes, [Is].EqualTo({"C003", "C900"}))

            Dim Delete As New Agora.Needle.SqlHandlerDelete("SA_CUSTOMER")
            Delete.AddWhereValue("CUST_CODE", "C900")
            Assert.That(Delete.Execute(Connection, "Vision"), [Is].True)
            Dim Rs As ADODB.Recordset = Nothing
            Needle.Agora.Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT CUST_CODE, REGION FROM SA_CUSTOMER ORDER BY CUST_CODE")
            Dim Rows As New List(Of String)
            Do While Not Rs.EOF
                Rows.Add(CStr(Rs.Fields(0).Value) & ":" & CStr(Rs.Fields(1).Value))
                Rs.MoveNext()
            Loop
            Needle.Agora.Fenteno.RecordSetWrapup(Rs)
            ' C900 is gone and the other rows keep their regions, so the update and the delete
            ' touched only the new row.
            Assert.That(Rows, [Is].EqualTo({"C001:NORTH", "C002:SOUTH", "C003:NORTH"}))

            Dim Refused As New Agora.Needle.SqlHandlerDelete("SA_CUSTOMER")
            Refused.AddWhereValue("NO_SUCH_COLUMN", 1)
            ' A WHERE on an unknown column is refused. Execute returns False and keeps the
            ' exception in LastException instead of throwing it.
            Assert.That(Refused.Execute(Connection, "Vision"), [Is].False)
            Assert.That(Refused.LastException, [Is].Not.Null)
        Finally
            ' Runs even when an assert fails part-way, so a leftover C900 cannot affect later
            ' tests on the same database.
            Connection.Execute("DELETE FROM SA_CUSTOMER WHERE CUST_CODE = 'C900'")
            Connection.Close()
        End Try
    End Sub

End Class

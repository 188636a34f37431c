' Windows form that runs queries through the Fenteno object, using the SessionID and BusinessUnit
' values, and shows the results in the lvResults list view. Button handlers fetch the user and
' product lists directly. Other handlers build a csDtoQueryItem with FilterAdd and OutputAdd, or
' take SQL text from TxSQL, and then execute it. Every query handler first calls PageCloseHandle
' to release any open page handle, and on success passes the record set to DisplayResults.
' DisplayResults is the only method that copies _PageNo and _PageHandle from a record set and
' enables the paging buttons, which the next, previous and close handlers and the form's closing
' event then rely on.
Namespace Sample1
Partial Public Class wnSample1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Agora - Get User List Function
    Private Sub cmUseListGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmUseListGet.Click

        ' UBound throws on a null Item array, so an empty reply ends up in the Catch and appears
        ' as a message rather than as an empty list.
        Try
            'Execute UserList function
            Dim DtoUserList As Agora.WS.csDtoUserList = Fenteno.UserListGet(SessionID)

            'Tidy listview
            lvResults.Clear()
            ' ListView.Clear removes the columns as well as the items, so the columns below are
            ' rebuilt on every click; widths are in pixels.
            lvResults.View = View.Details

            'Setup columns
            lvResults.Columns.Add("User", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Category", 80, HorizontalAlignment.Left)

            'List Results
            For iPsn As Integer = 0 To UBound(DtoUserList.Item)
                Dim li As ListViewItem
                li = lvResults.Items.Add(DtoUserList.Item(iPsn).Code)
                li.SubItems.Add(DtoUserList.Item(iPsn).Description)
                li.SubItems.Add(DtoUserList.Item(iPsn).Category.ToString)
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    'Agora - Get Product List Function
    Private Sub cmProductListGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmProductListGet.Click

        'Local variables
        Dim icoProduct As Image

        ' Same UBound rule as the user list: a null Item array raises an exception that the Catch
        ' reports.
        Try
            'Execute ProductList function
            Dim DtoProductList As Agora.WS.csDtoProductList = Fenteno.ProductListGet(SessionID)

            'Tidy imagelist
            ilProducts.Images.Clear()
            ' The image list is emptied before the rows are refilled so icons from an earlier
            ' click cannot be picked up by index, and it is attached again so small icons show in
            ' details view.
            lvResults.SmallImageList = ilProducts

            'Tidy listview
            lvResults.Clear()
            lvResults.View = View.Details

            'Setup columns
            lvResults.Columns.Add("Code", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Version", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Access", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Demo Mode", 80, HorizontalAlignment.Left)

            'List Results
            For iPrd As Integer = 0 To UBound(DtoProductList.Item)
                Dim li As ListViewItem
                li = lvResults.Items.Add(DtoProductList.Item(iPrd).Code)
                li.SubItems.Add(DtoProductList.Item(iPrd).Description)
                li.SubItems.Add(DtoProductList.Item(iPrd).Version)
                ' IIf returns Object and evaluates both arms; both arms are constant strings here,
                ' so only Denied and DemoMode decide the text.
                li.SubItems.Add(IIf(DtoProductList.Item(iPrd).Permissions.Denied, "Denied", "Allowed"))
                li.SubItems.Add(IIf(DtoProductList.Item(iPrd).Permissions.DemoMode, "Demo", ""))
                ' Only products with an icon add an image, so image indexes drift away from row
                ' indexes: if only products 0 and 2 have icons, row 2 gets image 1.
                If Not DtoProductList.Item(iPrd).Branding.IconSmall Is Nothing Then
                    icoProduct = Image.FromStream(New System.IO.MemoryStream(DtoProductList.Item(iPrd).Branding.IconSmall))
                    ilProducts.Images.Add(icoProduct)
                    ' Count - 1 is the index of the image that was just added.
                    li.ImageIndex = ilProducts.Images.Count - 1
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one filter to Query.FilterList, creating the list on first use, and stores FromValue
    ''' and ToValue as a two-element Value array; callers pass an empty ToValue when they filter on
    ''' a single value.
    ''' </summary>
    Private Sub FilterAdd(ByRef Query As Agora.WS.csDtoQueryItem, ByVal CodePath As String, ByVal FromValue As String, ByVal ToValue As String)
        'Add Filter Item Method
        Dim iFlt As Integer

        'Check if need to create filter list
        If Query.FilterList Is Nothing Then Query.FilterList = New Agora.WS.csDtoQueryFilterList

        'Get filter index
        If Query.FilterList.Item Is Nothing Then
            iFlt = 0
        Else
            ' Next free slot: with two filters already present (UBound 1), iFlt becomes 2, and
            ' ReDim Preserve grows the array to three entries while keeping the first two.
            iFlt = UBound(Query.FilterList.Item) + 1
        End If

        'Copy Filter
        ReDim Preserve Query.FilterList.Item(iFlt)
        Query.FilterList.Item(iFlt) = New Agora.WS.csDtoQueryFilterItem()
        Query.FilterList.Item(iFlt).CodePath = CodePath
        ' ReDim without Preserve is enough because the item is new; Value(1) gives indexes 0 and
        ' 1.
        ReDim Query.FilterList.Item(iFlt).Value(1)
        Query.FilterList.Item(iFlt).Value(0) = FromValue
        Query.FilterList.Item(iFlt).Value(1) = ToValue

    End Sub

    ''' <summary>
    ''' Appends one output column in call order, using the same grow-by-one pattern as FilterAdd. By
    ''' default the column has no extraction, no format, Index 1, SortIndex 0 and ascending sort.
    ''' </summary>
    Private Sub OutputAdd(ByRef Query As Agora.WS.csDtoQueryItem, ByVal CodePath As String, Optional ByVal ExtractType As Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE = _
        Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, Optional ByVal DisplayFormat As String = "", Optional ByVal Index As Short = 1, Optional ByVal SortIndex As Short = 0, _
        Optional ByVal SortMode As Agora.WS.LS_QUERY_OUTPUT_SORT = Agora.WS.LS_QUERY_OUTPUT_SORT.IS_ASCENDING, Optional ByVal ReverseSign As Boolean = False, _
        Optional ByVal SegmentOffset As Short = 0, Optional ByVal SegmentLength As Short = 0)
        'Add Output Item Method
        Dim iOps As Integer

        'Check if need to create output list
        If Query.OutputList Is Nothing Then Query.OutputList = New Agora.WS.csDtoQueryOuputList

        'Get output index
        If Query.OutputList.Item Is Nothing Then
            iOps = 0
        Else
            iOps = UBound(Query.OutputList.Item) + 1
        End If

        'Add new output item
        ReDim Preserve Query.OutputList.Item(iOps)
        Query.OutputList.Item(iOps) = New Agora.WS.csDtoQueryOutputItem()

        Query.OutputList.Item(iOps).CodePath = CodePath
        Query.OutputList.Item(iOps).Index = Index
        Query.OutputList.Item(iOps).ExtractType = ExtractType
        Query.OutputList.Item(iOps).SortIndex = SortIndex
        Query.OutputList.Item(iOps).SortMode = SortMode
        Query.OutputList.Item(iOps).Format = DisplayFormat
        ' UseFormats is set as soon as any call passes a format and is never cleared here, so one
        ' formatted column turns formats on for the whole output list.
        If Not DisplayFormat = "" Then Query.OutputList.UseFormats = True
        Query.OutputList.Item(iOps).ReverseSign = ReverseSign
        Query.OutputList.Item(iOps).SegmentOffset = SegmentOffset
        Query.OutputList.Item(iOps).SegmentLength = SegmentLength

    End Sub

    ''' <summary>
    ''' Builds a summary report query on table LA of product SS5 with four filters, six outputs (the
    ''' last two summed) and a grand total, then runs it and lists the rows.
    ''' </summary>
    Private Sub cmExecuteSummaryReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmExecuteSummaryReport.Click

        Dim rs As Agora.WS.csDtoRecordSet = Nothing
        Dim rowid As Integer
        Dim Feedbacks As Agora.WS.csDtoQueryFeedBackList

        'Clear List
        lvResults.Clear()
        lvResults.View = View.Details

        ' Inside the Try, PageCloseHandle runs just before the call, so any page handle from an
        ' earlier result is released and the paging buttons stay off while the new query runs.
        Try
            ' The button is disabled during the call, and the Finally block enables it again on
            ' every path, including the Exit Sub after feedback and any exception.
            cmExecuteSummaryReport.Enabled = False
            Dim Query As New Agora.WS.csDtoQueryItem
            Query.ProductCode = "SS5"
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.TableCode = "LA"
            FilterAdd(Query, "DbC", BusinessUnit, "")
            FilterAdd(Query, "/LA/Ldg", "A", "")
            ' The account filter is a range, with 10000 as the From value and 65000 as the To
            ' value.
            FilterAdd(Query, "/LA/AccCde", "10000", "65000")
            FilterAdd(Query, "/LA/Prd", "BA", "")
            OutputAdd(Query, "/LA/AccCde")
            OutputAdd(Query, "/LA/CA/Nme")
            OutputAdd(Query, "/LA/Prd")
            OutputAdd(Query, "/LA/TrnDte", Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "yyyy/MM/dd")
            OutputAdd(Query, "/LA/BseAmt", Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM, "$##,##0.00;($##,##0.00)")
            OutputAdd(Query, "/LA/OthAmt", Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM, "$##,##0.00;($##,##0.00)")
            ' Totals can only be set after the OutputAdd calls, because the first of those calls
            ' creates Query.OutputList; before that it is Nothing.
            Query.OutputList.Totals = New Agora.WS.csDtoQueryOutputTotalsList
            Query.OutputList.Totals.ShowGrandTotal = True
            ' One subtotal entry, whose OutputIndex array holds the single value 0.
            ReDim Query.OutputList.Totals.Item(0)
            Query.OutputList.Totals.Item(0) = New Agora.WS.csDtoQueryOutputSubTotals
            ReDim Query.OutputList.Totals.Item(0).OutputIndex(0)
            Query.OutputList.Totals.Item(0).OutputIndex(0) = 0

            'Close current Page
            PageCloseHandle()

            'Execute query call
            Feedbacks = Fenteno.QueryExecute(SessionID, Query, rs)

            'Check results
            If Not Feedbacks.Item Is Nothing Then
                ' Any feedback item is treated as failure: each one is shown as its user and
                ' developer messages joined by a line feed, and no results are listed.
                For rowid = 0 To Feedbacks.Item.Length - 1
                    MsgBox(Feedbacks.Item(rowid).UserMessage + Chr(10) + Feedbacks.Item(rowid).DeveloperMessage)
                Next
                cmExecuteSummaryReport.Enabled = True
                Exit Sub
            End If

            'List Results
            DisplayResults(rs)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        Finally
            cmExecuteSummaryReport.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the summary report, but in summary link mode, with only the two summed amounts
    ''' as outputs, no totals and a different period filter value.
    ''' </summary>
    Private Sub cmExecuteSummaryLinkQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmExecuteSummaryLinkQuery.Click

        Dim rs As Agora.WS.csDtoRecordSet = Nothing
        Dim rowid As Integer
        Dim Feedbacks As Agora.WS.csDtoQueryFeedBackList

        'Clear List
        lvResults.Clear()
        lvResults.View = View.Details

        Try
            cmExecuteSummaryLinkQuery.Enabled = False
            Dim Query As New Agora.WS.csDtoQueryItem
            Query.ProductCode = "SS5"
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_LINK
            Query.TableCode = "LA"
            FilterAdd(Query, "DbC", BusinessUnit, "")
            FilterAdd(Query, "/LA/Ldg", "A", "")
            FilterAdd(Query, "/LA/AccCde", "10000", "65000")
            FilterAdd(Query, "/LA/Prd", "PA +0", "")
            OutputAdd(Query, "/LA/BseAmt", Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM)
            OutputAdd(Query, "/LA/OthAmt", Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM)

            'Close current Page
            PageCloseHandle()

            'Execute query call
            Feedbacks = Fenteno.QueryExecute(SessionID, Query, rs)

            'Check results
            If Not Feedbacks.Item Is Nothing Then
                For rowid = 0 To Feedbacks.Item.Length - 1
                    MsgBox(Feedbacks.Item(rowid).UserMessage + Chr(10) + Feedbacks.Item(rowid).DeveloperMessage)
                Next
                cmExecuteSummaryLinkQuery.Enabled = True
                Exit Sub
            End If

            'List Results
            DisplayResults(rs)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        Finally
            cmExecuteSummaryLinkQuery.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same summary report mode as cmExecuteSummaryReport but has no summed outputs, uses
    ''' an account range of 12000 to 71000, adds journal number and line columns, and turns on
    ''' paging.
    ''' </summary>
    Private Sub cmDetailReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDetailReport.Click

        Dim rs As Agora.WS.csDtoRecordSet = Nothing
        Dim rowid As Integer
        Dim Feedbacks As Agora.WS.csDtoQueryFeedBackList

        'Clear List
        lvResults.Clear()
        lvResults.View = View.Details

        Try
            cmDetailReport.Enabled = False
            Dim Query As New Agora.WS.csDtoQueryItem
            Query.ProductCode = "SS5"
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.TableCode = "LA"
            FilterAdd(Query, "DbC", BusinessUnit, "")
            FilterAdd(Query, "/LA/Ldg", "A", "")
            FilterAdd(Query, "/LA/AccCde", "12000", "71000")
            FilterAdd(Query, "/LA/Prd", "BA", "")
            ' PageSize must be set after a FilterAdd call because FilterAdd creates FilterList;
            ' with paging on, DisplayResults picks up the page handle and enables the paging
            ' buttons.
            Query.FilterList.PageSize = 10 'Enable pagination - list only 10 records per page
            OutputAdd(Query, "/LA/AccCde")
            OutputAdd(Query, "/LA/CA/Nme")
            OutputAdd(Query, "/LA/Prd")
            OutputAdd(Query, "/LA/TrnDte", Agora.WS.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "yyyy/MM/dd")
            OutputAdd(Query, "/LA/JnlNo")
            OutputAdd(Query, "/LA/JnlLn")
            ' The empty argument keeps the default IS_NONE extract, so these amounts are formatted
            ' but not summed.
            OutputAdd(Query, "/LA/BseAmt", , "$##,##0.00;($##,##0.00)")
            OutputAdd(Query, "/LA/OthAmt", , "$##,##0.00;($##,##0.00)")

            'Close current Page
            PageCloseHandle()

            'Execute query call
            Feedbacks = Fenteno.QueryExecute(SessionID, Query, rs)

            'Check results
            If Not Feedbacks.Item Is Nothing Then
                For rowid = 0 To Feedbacks.Item.Length - 1
                    MsgBox(Feedbacks.Item(rowid).UserMessage + Chr(10) + Feedbacks.Item(rowid).DeveloperMessage)
                Next
                cmDetailReport.Enabled = True
                Exit Sub
            End If

            'List Results
            DisplayResults(rs)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        Finally
            cmDetailReport.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills TxSQL with a sample statement that the user can edit before cmSqlExecute runs it;
    ''' BusinessUnit is inserted as text at load time, so later changes to it do not show in this
    ''' text.
    ''' </summary>
    Private Sub wnSample1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TxSQL.Text = "SET PAGESIZE 10" + _
                        vbCrLf + "SELECT" + _
                        vbCrLf + "[/LA/AccCde]" + _
                        vbCrLf + ",LookupDesc([/LA/CA/AccTyp] )" + _
                        vbCrLf + ",[/LA/CA/Nme]" + _
                        vbCrLf + ",SUM([/LA/BseAmt]) /*FORMAT=$##,##0.00;($##,##0.00)*/" _
                        & vbCrLf + "FROM [SS5.LA] WHERE" + _
                        vbCrLf + "[DbC]='" & BusinessUnit & "'" & _
                        vbCrLf + "AND [/LA/Ldg]='A'" & _
                        vbCrLf + "AND [/LA/AccCde] IN ('40100' ,'40200') " & _
                        " OR  [/LA/AccCde] LIKE '6%'" & _
                        vbCrLf + "AND [/LA/CA/Nme] NOT LIKE 'One%'" & _
                        vbCrLf + "ORDER BY 1 ASC" & vbCrLf

    End Sub

    ''' <summary>
    ''' Releases any open page handle as the form closes; PageCloseHandle makes no Fenteno call when
    ''' no handle is held.
    ''' </summary>
    Private Sub wnSample1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'If Exit Form check for Page and close record on fenteno server
        PageCloseHandle()
    End Sub

    ''' <summary>
    ''' Sends the trimmed TxSQL text as a query and lists the result through the same feedback and
    ''' DisplayResults path as the built queries.
    ''' </summary>
    Private Sub cmSqlExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSqlExecute.Click

        Dim rs As Agora.WS.csDtoRecordSet = Nothing
        Dim rowid As Integer
        Dim Feedbacks As Agora.WS.csDtoQueryFeedBackList
        Dim ColumnJust As HorizontalAlignment
        Dim ColumnWidth As Integer

        'Clear List
        lvResults.Clear()
        lvResults.View = View.Details

        'Get SQL command to send to Fenteno
        Dim AlriVikQL As String = Trim(TxSQL.Text)

        Try
            PageCloseHandle()

            'Execute query call
            Feedbacks = Fenteno.QueryExecuteSQL(SessionID, AlriVikQL, rs)

            'Check results
            If Not Feedbacks.Item Is Nothing Then
                For rowid = 0 To Feedbacks.Item.Length - 1
                    MsgBox(Feedbacks.Item(rowid).UserMessage + Chr(10) + Feedbacks.Item(rowid).DeveloperMessage)
                Next
                cmExecuteSummaryLinkQuery.Enabled = True
                Exit Sub
            End If

            'List Columns
            If Not rs.Columns.Item Is Nothing Then

                ' Columns are built here as well as in DisplayResults. They stay on screen when
                ' rs.Item is Nothing and DisplayResults is skipped, so a query with no rows still
                ' shows headers; when rows exist, DisplayResults clears them and rebuilds them at
                ' width 100.
                For iCol As Integer = 0 To UBound(rs.Columns.Item)
                    If rs.Columns.Item(iCol).IsNumeric Then
                        ColumnJust = HorizontalAlignment.Right
                    Else
                        ColumnJust = HorizontalAlignment.Left
                    End If
                    ' Width is Length clamped to the range 5 to 15 and scaled by 10 pixels: Length
                    ' 3 gives 50, Length 8 gives 80 and Length 20 gives 150.
                    ColumnWidth = rs.Columns.Item(iCol).Length
                    If ColumnWidth < 5 Then ColumnWidth = 5
                    If ColumnWidth > 15 Then ColumnWidth = 15
                    lvResults.Columns.Add(rs.Columns.Item(iCol).Description, ColumnWidth * 10, ColumnJust)
                Next

            End If

            'Check data availability
            If rs.Item Is Nothing Then
                cmSqlExecute.Enabled = True
                Exit Sub
            End If

            'List Results
            DisplayResults(rs)

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message, MsgBoxStyle.Exclamation)

        Finally
            cmExecuteSummaryLinkQuery.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Requests page _PageNo + 1 of the open paged result; the page may be reported as not ready
    ''' yet.
    ''' </summary>
    Private Sub cmPageNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPageNext.Click

        Dim blnPageReady As Boolean
        Dim rs As Agora.WS.csDtoRecordSet = Nothing
        Dim iIndex As Integer
        Dim objFeedBaks As Agora.WS.csDtoQueryFeedBackList

        Try
            'Check if page handle exists
            If _PageHandle = "" Or _PageNo = 0 Then
                MsgBox("Not possible to get next Page", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Page numbers move only through DisplayResults, which takes _PageNo from rs.Page.No.
            ' This button stays disabled until that runs, or until the page is reported not ready.
            cmPageNext.Enabled = False

            'Get next Page
            objFeedBaks = Fenteno.QueryPageGet(SessionID, _PageHandle, _PageNo + 1, rs, blnPageReady)

            'Check if any Feedback information to display
            If Not objFeedBaks.Item Is Nothing Then
                For iIndex = 0 To objFeedBaks.Item.Length - 1
                    MsgBox(objFeedBaks.Item(iIndex).UserMessage + Chr(10) + objFeedBaks.Item(iIndex).DeveloperMessage)
                Next
                ' After feedback the button stays disabled, so moving forward needs a new result
                ' from DisplayResults.
                cmPageNext.Enabled = False
                Exit Sub
            End If

            'Check if Page is ready
            If Not blnPageReady Then
                MsgBox("Page " + CStr(_PageNo + 1) + " is not ready yet", MsgBoxStyle.Information)
                ' When the page is not ready, the current page and paging state are kept and the
                ' button is enabled again so the user can retry.
                cmPageNext.Enabled = True
                Exit Sub
            End If

            'List Results
            DisplayResults(rs)

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of cmPageNext_Click for page _PageNo - 1; page 1 has no previous page, which is why
    ''' the test is &lt;= 1.
    ''' </summary>
    Private Sub cmPagePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPagePrevious.Click

        Dim blnPageReady As Boolean
        Dim rs As Agora.WS.csDtoRecordSet = Nothing
        Dim iIndex As Integer
        Dim objFeedBaks As Agora.WS.csDtoQueryFeedBackList

        Try
            'Check if page handle exists
            If _PageHandle = "" Or _PageNo <= 1 Then
                MsgBox("Not possible to get previous Page", MsgBoxStyle.Critical)
                Exit Sub
            End If

            cmPagePrevious.Enabled = False

            'Get previous Page
            objFeedBaks = Fenteno.QueryPageGet(SessionID, _PageHandle, _PageNo - 1, rs, blnPageReady)

            'Check if any Feedback information to display
            If Not objFeedBaks.Item Is Nothing Then
                For iIndex = 0 To objFeedBaks.Item.Length - 1
                    MsgBox(objFeedBaks.Item(iIndex).UserMessage + Chr(10) + objFeedBaks.Item(iIndex).DeveloperMessage)
                Next
                cmPagePrevious.Enabled = False
                Exit Sub
            End If

            'Check if Page is ready
            If Not blnPageReady Then
                MsgBox("Page " + CStr(_PageNo) + " is not ready yet", MsgBoxStyle.Information)
                Exit Sub
            End If

            'List Results
            DisplayResults(rs)

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the open paged result at the user's request and returns the paging controls to their
    ''' empty state.
    ''' </summary>
    Private Sub cmPageClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPageClose.Click
        Try
            'Check if page handle exists
            If _PageHandle = "" Then
                Exit Sub
            End If

            'Close current Page
            PageCloseHandle()

            cmPageNext.Enabled = False
            cmPagePrevious.Enabled = False
            cmPageClose.Enabled = False
            lbPageNo.Text = "Page --"
            ' PageCloseHandle resets these only after a call that does not throw, and it catches
            ' its own exceptions, so they are cleared here too; the local state ends up empty even
            ' if the close failed.
            _PageHandle = ""
            _PageNo = 0

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' _PageNo and _PageHandle describe the paged result currently shown; DisplayResults sets them,
    ''' and PageCloseHandle and cmPageClose_Click clear them. A _PageNo of 0 means no page.
    ''' </summary>
    Private _PageNo As Integer
    Private _PageHandle As String
    ''' <summary>
    ''' Releases the page handle, if there is one, and first disables the three paging buttons, even
    ''' when there is nothing to close.
    ''' </summary>
    Private Sub PageCloseHandle()
        'Close current Page
        Dim objFeedBaks As Agora.WS.csDtoQueryFeedBackList
        Dim iIndex As Integer

        cmPageNext.Enabled = False
        cmPagePrevious.Enabled = False
        cmPageClose.Enabled = False

        Try
            'Check if Page handle exists
            If _PageHandle = "" Then
                ' With no handle the method exits here and leaves _PageNo as it was.
                Exit Sub
            End If
            objFeedBaks = Fenteno.QueryPageHandleClose(SessionID, _PageHandle)

            'Check if any Feedback information to display
            If Not objFeedBaks.Item Is Nothing Then
                ' Feedback from the close is shown but does not prevent the reset below.
                For iIndex = 0 To objFeedBaks.Item.Length - 1
                    MsgBox(objFeedBaks.Item(iIndex).UserMessage + Chr(10) + objFeedBaks.Item(iIndex).DeveloperMessage)
                Next
            End If

            'Reset variables
            _PageHandle = ""
            _PageNo = 0

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the list view contents with rs: one column per rs.Columns entry (right-aligned when
    ''' numeric), then one row per record tinted by category, then the paging state and any debug
    ''' SQL. A Nothing rs raises an exception that the Catch reports.
    ''' </summary>
    Private Sub DisplayResults(ByVal rs As Agora.WS.csDtoRecordSet)
        Try
            'Clear List
            lvResults.Clear()
            lvResults.View = View.Details

            'Setup columns
            If Not rs.Columns.Item Is Nothing Then

                Dim colJustification As HorizontalAlignment

                For iCol As Integer = 0 To UBound(rs.Columns.Item)
                    'Set default justification
                    colJustification = HorizontalAlignment.Left
                    If rs.Columns.Item(iCol).IsNumeric Then colJustification = HorizontalAlignment.Right

                    lvResults.Columns.Add(rs.Columns.Item(iCol).Description, 100, colJustification)
                Next

            End If

            'Check data availability
            If rs.Item Is Nothing Then
                ' With no rows the columns stay, and the paging state and buttons are left as the
                ' caller set them.
                Exit Sub
            End If

            'List Results
            For iCrt As Integer = 0 To UBound(rs.Item)
                Dim li As ListViewItem
                ' Value(0) becomes the item text and Value(1) to Value(ColumnCount - 1) become
                ' subitems: with ColumnCount 4 the loop runs iCol from 2 to 4 and adds Value(1),
                ' Value(2) and Value(3).
                li = lvResults.Items.Add(rs.Item(iCrt).Value(0))
                For iCol As Integer = 2 To rs.ColumnCount
                    li.SubItems.Add(CStr(rs.Item(iCrt).Value(iCol - 1)))
                Next
                ' Total rows are tinted: the grand total gray, the first and second subtotal
                ' levels blue and green, and any other non-normal category salmon.
                Select Case rs.Item(iCrt).Category
                    Case Agora.WS.LS_RECORDSET_ROW_CATAGORY.IS_NORMAL
                        'Normal rows keep the default colour

                    Case Agora.WS.LS_RECORDSET_ROW_CATAGORY.IS_GRAND_TOTAL
                        li.BackColor = Color.LightGray

                    Case Agora.WS.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_1
                        li.BackColor = Color.LightBlue

                    Case Agora.WS.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_2
                        li.BackColor = Color.LightGreen

                    Case Else
                        li.BackColor = Color.LightSalmon

                End Select
            Next

            'Check data has page
            If rs.Page.Active Then
                ' Only an active page stores the handle. Next is enabled unless this is the last
                ' page, and Previous is enabled from page 2 onward.
                _PageNo = rs.Page.No
                _PageHandle = rs.Page.Handle
                cmPageNext.Enabled = Not rs.Page.LastPage
                cmPagePrevious.Enabled = rs.Page.No > 1
                cmPageClose.Enabled = True
                lbPageNo.Text = "Page " & rs.Page.No
            Else
                ' _PageHandle is not touched here; callers clear it through PageCloseHandle before
                ' they run a new query.
                _PageNo = 0
                cmPageNext.Enabled = False
                cmPagePrevious.Enabled = False
                cmPageClose.Enabled = False
                lbPageNo.Text = "Page --"
            End If

            'Check if debug info
            If Not rs.Debug Is Nothing Then
                If rs.Debug.Active Then
                    ' The debug SQL text is shown with the query time in the message box title.
                    MsgBox(rs.Debug.SqlStatement, MsgBoxStyle.Information, "Query Time=" & rs.Debug.QueryTimeSec)
                End If
            End If

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name & " " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
End Namespace

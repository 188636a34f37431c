Imports Agora.Engine
Imports Agora.Engine.csDtoQuery
Imports Agora.Engine.csDtoRecordSet

Namespace Sample2
Public Class wnSample1

    Private mPageNo As Integer
    ''' <summary>
    ''' An empty string means no page is open on the server. Together with mPageNo = 0 it is what
    ''' the page movement handlers check before calling PageGet.
    ''' </summary>
    Private mPageHandle As String

    'On the following code the DTO is consumed as string. This is useful when developing external interfaces
    Private Sub wnSample1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The text box is preloaded with a paged statement for the current business unit, so
        ' Execute SQL can run without typing.
        TxSQL.Text = "SET PAGESIZE 10" & vbNewLine & _
        "SELECT" & vbNewLine & _
        "[/LA/AccCde]" & vbNewLine & _
        ",LookupDesc([/LA/CA/AccTyp] )" & vbNewLine & _
        ",[/LA/CA/Nme]" & vbNewLine & _
        ",SUM([/LA/BseAmt]) /*FORMAT=$##,##0.00;($##,##0.00)*/" & vbNewLine & _
        "FROM [SS5.LA] WHERE" & vbNewLine & _
        "[DbC]='" & mdSample.BusinessUnit & "'" & vbNewLine & _
        "AND [/LA/Ldg]='A'" & vbNewLine & _
        "AND [/LA/AccCde] IN ('40100' ,'40200') " & _
        " OR  [/LA/AccCde] LIKE '6%'" & vbNewLine & _
        "AND [/LA/CA/Nme] NOT LIKE 'One%'" & vbNewLine & _
        "ORDER BY 1 ASC" & vbNewLine

    End Sub

    Private Sub wnSample1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing the form releases any page still held on the server.
        PageCloseHandle()
    End Sub

#Region "System Functions not related with Queries"
#Region "List Get Operations"

    'This operation is used to get a user list
    Private Sub cmUseListGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmUseListGet.Click
        Dim i As Short
        Dim oList As Agora.Engine.csDtoUserList
        Dim oLvi As ListViewItem

        Try

            ' When no list or no items come back, the sub returns before Clear, so the ListView
            ' keeps its previous content.
            oList = oAgora.Users.ListGet()
            If oList Is Nothing Then Exit Sub
            If oList.Item Is Nothing Then Exit Sub

            lvResults.Clear()
            lvResults.View = View.Details

            lvResults.Columns.Add("User", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Category", 80, HorizontalAlignment.Left)

            ' UBound is the last index, so the loop covers every item.
            For i = 0 To UBound(oList.Item)
                oLvi = lvResults.Items.Add(oList.Item(i).Code)
                oLvi.SubItems.Add(oList.Item(i).Description)
                oLvi.SubItems.Add(oList.Item(i).Category.ToString)
            Next

        Catch ex As Exception
            ' The error is reported with the class and method name so the failing handler can be
            ' identified.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    'This operation is used to get user product list
    Private Sub cmProductListGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmProductListGet.Click
        Dim i As Short
        Dim oList As Agora.Engine.csDtoProductList
        Dim oLvi As ListViewItem
        Dim oImg As System.Drawing.Image

        Try

            oList = oAgora.Fenteno.Product.ListGet(True)


            ' The images are cleared before the rows are rebuilt, so image indexes count from 0
            ' for this list only.
            ImageList1.Images.Clear()
            lvResults.SmallImageList = ImageList1

            lvResults.Clear()
            lvResults.View = View.Details

            lvResults.Columns.Add("Code", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Version", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Access", 80, HorizontalAlignment.Left)
            lvResults.Columns.Add("Demo Mode", 80, HorizontalAlignment.Left)

            For i = 0 To UBound(oList.Item)

                oLvi = lvResults.Items.Add(oList.Item(i).Code)
                oLvi.SubItems.Add(oList.Item(i).Description)
                oLvi.SubItems.Add(oList.Item(i).Version)
                oLvi.SubItems.Add(IIf(oList.Item(i).Permissions.Denied, "Denied", "Allowed"))
                oLvi.SubItems.Add(IIf(oList.Item(i).Permissions.DemoMode, "Demo", ""))


                If Not oList.Item(i).Branding.IconSmall Is Nothing Then

                    ' The icon bytes are read as an image through a memory stream.
                    oImg = System.Drawing.Image.FromStream(New System.IO.MemoryStream(oList.Item(i).Branding.IconSmall))

                    ImageList1.Images.Add(oImg)
                    ' The row points at the image just added. Products without a small icon get no
                    ' image.
                    oLvi.ImageIndex = ImageList1.Images.Count - 1
                End If
            Next
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region

#End Region

#Region "Query Execution"
    'THIS PART OF THE CODE DEMONSTRATES THE USAGE OF THE QUERY OBJECT IN FENTENO FOR PERFORMING QUERIES
    '======================================
    'THE FOUR MAIN FUNCTIONALITIES DEMONSTRATED ON THE COMING SUBS ARE:

    'a)Execution of a "Summary Report" query
    'b)Execution of a "Summary Link" query
    'c)Execution of a "Detailed Report" query
    'd)Execution of a SQL like statement
    '======================================


    'SUMMARY REPORT QUERY
    Private Sub cmExecuteSummaryReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmExecuteSummaryReport.Click
        Dim i As Integer
        Dim oRsFeedback As csDtoQueryFeedBackList
        Dim oQuery As csDtoQueryItem
        Dim oRS As csDtoRecordSet = Nothing
        Dim mSQL As String


        'The subroutine DisplayResults grabs the recordset and populates
        'it on the listview control
        lvResults.Clear()
        lvResults.View = View.Details


        Try
            ' The button is disabled while the query runs. The Finally block re-enables it on
            ' every exit path, including the early Exit Sub and any exception.
            cmExecuteSummaryReport.Enabled = False

            'The queryItem plays a major role on the Fenteno Query DTO

            'In Summary this item consists of the following properties:
            'a)QueryItem.OutputList
            '  Ia)QueryItem.OutputList.Add
            '  b)QueryItem.OutputList.Totals
            'b)QueryItem.FilterList
            '
            'The following couple of lines define a summary report
            'Initialise the structure:
            oQuery = New csDtoQueryItem(LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")

            'Set a Page
            oQuery.FilterList.PageSize = 10

            'Define the Data Selection Criteria
            'THERE ARE TWO WAYS WITH WHICH A QUERY CAN BE DEFINED.
            'FIRST WE CAN DEFINE THE FILTERS MANUALY AS IT IS DEMONSTRATED BELOW AND ON THE SECOND THROUGH
            'A SQL STATEMENT ON THE "cmExecuteSQL_Click" SUB ROUTINE.
            oQuery.FilterList.Add("DbC", mdSample.BusinessUnit)
            oQuery.FilterList.Add("/LA/Ldg", "A")
            ' Three arguments give a from/to range on the account code.
            oQuery.FilterList.Add("/LA/AccCde", "10000", "68000")
            oQuery.FilterList.Add("/LA/Prd", "BA")
            'Set the columns that you would like to have in the report:
            oQuery.OutputList.Add("/LA/AccCde")
            oQuery.OutputList.Add("/LA/CA/Nme")
            oQuery.OutputList.Add("/LA/Prd")
            ' The second argument is the display format for the date column.
            oQuery.OutputList.Add("/LA/TrnDte", "yyyy/MM/dd")

            'Here the goal is to sum up the amounts. To perform such we pass the
            'extraction type to the oQuery.OutputList.Add method as it is demonstrated on the lines below.
            oQuery.OutputList.Add("/LA/BseAmt", LS_QUERY_OUTPUT_EXTRACT_TYPE.SUM, "$##,##0.00;($##,##0.00)")
            ' Amounts are summed per distinct combination of the non-summed output columns above.
            oQuery.OutputList.Add("/LA/OthAmt", LS_QUERY_OUTPUT_EXTRACT_TYPE.SUM, "$##,##0.00;($##,##0.00)")

            'Apply the output formats
            oQuery.OutputList.UseFormats = True

            'By using the oQuery.OutputList.Totals.ShowGrandTotal = True we state that the Grand Total
            'should be shown under the last row.
            oQuery.OutputList.Totals.ShowGrandTotal = True
            'and we want to see the totals per Account Code and Period
            'This is done calling oQuery.OutputList.Totals.Add method by giving as input parameters:
            'Parameter 1: An oQuery object reference
            'Parameter 2: The Column we like to get the break for, .i.e. "/LA/AccCde"
            'Parameter 3 and 4: The break settings, .i.e. 1 and 0
            oQuery.OutputList.Totals.Add(oQuery, "/LA/AccCde", 1, 0)
            ' A total row is requested at each break of account code and of period, besides the
            ' grand total.
            oQuery.OutputList.Totals.Add(oQuery, "/LA/Prd", 1, 0)

            'Set the oQuery debug mode to true
            oQuery.DebugMode = True

            'Close the Query Handler
            PageCloseHandle()

            'Execute the Query
            oRsFeedback = oAgora.Fenteno.Query.Execute(oQuery, oRS)


            'Check the oRsFeedback for error messages
            If Not oRsFeedback.Item Is Nothing Then
                ' Any feedback item is treated as a failure: all messages are shown and no results
                ' are displayed.
                For i = 0 To oRsFeedback.Item.Length - 1
                    MsgBox(oRsFeedback.Item(i).UserMessage & vbLf & oRsFeedback.Item(i).DeveloperMessage)
                Next
                'There was a QUERY error
                cmExecuteSummaryReport.Enabled = True
                Exit Sub
            End If

            'Query Execution Success. Now show the Report page
            DisplayResults(oRS)

            ' The query built above is turned back into statement text and put in the text box, so
            ' it can be edited or run again through Execute SQL.
            mSQL = ""
            oRsFeedback = oAgora.LocalClient.DTO.Query.ConvertQueryToSQL(oQuery, mSQL)
            TxSQL.Text = mSQL

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            cmExecuteSummaryReport.Enabled = True
        End Try

    End Sub

    'SUMMARY_LINK_REPORT QUERY
    'The "Summary Link Query" does not differ that much from a "Summary Report Query". On this procedure we set:
    'a) The QueryItem.Mode to LS_QUERY_MODE.IS_SUMMARY_LINK
    'b) The QueryItem.OutputList to the summed amounts only
    Private Sub cmExecuteSummaryLinkQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmExecuteSummaryLinkQuery.Click
        Dim i As Integer
        Dim oRsFeedback As csDtoQueryFeedBackList
        Dim oQuery As csDtoQueryItem
        Dim oRS As csDtoRecordSet = Nothing


        'The subroutine DisplayResults grabs the recordset and populates
        'it on the listview control
        lvResults.Clear()
        lvResults.View = View.Details

        Try
            cmExecuteSummaryLinkQuery.Enabled = False

            'ALMOST THE SAME INSTRUCTIONS ARE USED ON THE SUMMARY LINK REPORT. F.E. WE FIRST INITIALIZE THE
            'QUERY OBJECT LIKE ON THE PREVIOUS SUB
            oQuery = New csDtoQueryItem(LS_QUERY_MODE.IS_SUMMARY_LINK, "SS5", "LA")

            'Define the filters
            oQuery.FilterList.Add("DbC", mdSample.BusinessUnit, "")
            oQuery.FilterList.Add("/LA/Ldg", "A", "")
            oQuery.FilterList.Add("/LA/AccCde", "10000", "35000")
            'Set the Link Period
            oQuery.FilterList.Add("/LA/Prd", "PA +0", "")


            'Set the Output columns to be Extracted:
            oQuery.OutputList.Add("/LA/BseAmt", LS_QUERY_OUTPUT_EXTRACT_TYPE.SUM)
            oQuery.OutputList.Add("/LA/OthAmt", LS_QUERY_OUTPUT_EXTRACT_TYPE.SUM)

            'Close the Query Handler
            PageCloseHandle()

            'Execute the Query
            oRsFeedback = oAgora.Fenteno.Query.Execute(oQuery, oRS)
            'Check for query Feedback Message errors:
            If Not oRsFeedback.Item Is Nothing Then
                For i = 0 To oRsFeedback.Item.Length - 1
                    MsgBox(oRsFeedback.Item(i).UserMessage & vbLf & oRsFeedback.Item(i).DeveloperMessage)
                Next
                'There is a QUERY Error
                cmExecuteSummaryLinkQuery.Enabled = True
                Exit Sub
            End If

            DisplayResults(oRS)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            cmExecuteSummaryLinkQuery.Enabled = True
        End Try
    End Sub

    'DETAIL REPORT
    'The "Detailed Report Query" uses the QueryItem.Mode LS_QUERY_MODE.IS_DETAIL_REPORT
    'and lists the single transactions with the chosen columns
    Private Sub cmDetailReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDetailReport.Click
        Dim i As Integer
        Dim oRsFeedback As csDtoQueryFeedBackList
        Dim oQuery As csDtoQueryItem
        Dim oRS As csDtoRecordSet = Nothing


        'The subroutine DisplayResults grabs the recordset and populates
        'it on the listview control
        lvResults.Clear()
        lvResults.View = View.Details


        Try
            cmDetailReport.Enabled = False

            'Initialise the structure:
            oQuery = New csDtoQueryItem(LS_QUERY_MODE.IS_DETAIL_REPORT, "SS5", "LA")



            'Define the Data Selection Criteria
            oQuery.FilterList.Add("DbC", mdSample.BusinessUnit)
            oQuery.FilterList.Add("/LA/Ldg", "A")
            oQuery.FilterList.Add("/LA/AccCde", "12000", "9000")
            oQuery.FilterList.Add("/LA/CA/AccTyp", "C")
            oQuery.FilterList.Add("/LA/Prd", "BA")
            ' Results come back 10 rows per page, which starts a server page that must later be
            ' closed.
            oQuery.FilterList.PageSize = 10


            'Set the columns that you would like to have in the report
            oQuery.OutputList.Add("/LA/AccCde")
            oQuery.OutputList.Add("/LA/CA/Nme")
            oQuery.OutputList.Add("/LA/Prd")
            oQuery.OutputList.Add("/LA/TrnDte", "yyyy/MM/dd")
            oQuery.OutputList.Add("/LA/JnlNo")
            oQuery.OutputList.Add("/LA/JnlLn")
            oQuery.OutputList.Add("/LA/BseAmt", "$##,##0.00;($##,##0.00)")
            oQuery.OutputList.Add("/LA/OthAmt", "$##,##0.00;($##,##0.00)")

            'Close the Query Handler
            PageCloseHandle()

            'Execute the Query
            oRsFeedback = oAgora.Fenteno.Query.Execute(oQuery, oRS)

            'Check for query Feedback Message errors:
            If Not oRsFeedback.Item Is Nothing Then
                For i = 0 To oRsFeedback.Item.Length - 1
                    MsgBox(oRsFeedback.Item(i).UserMessage & vbLf & oRsFeedback.Item(i).DeveloperMessage)
                Next
                'There is a QUERY Error
                cmDetailReport.Enabled = True
                Exit Sub
            End If

            DisplayResults(oRS)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            cmDetailReport.Enabled = True
        End Try
    End Sub

    'PAGE CLOSE HANDLER
    Private Sub PageCloseHandle()
        Dim i As Short
        Dim mRsFeedback As csDtoQueryFeedBackList

        ' The page buttons are turned off even when no page is open. They stay off until
        ' DisplayResults enables them from the next paged recordset.
        cmPageNext.Enabled = False
        cmPagePrevious.Enabled = False
        cmPageClose.Enabled = False

        ' Every query handler calls this before executing, so the previous server page is released
        ' before DisplayResults overwrites mPageHandle with the handle of the new result. An empty
        ' handle means nothing is open on the server, so only the buttons are reset.
        If mPageHandle = "" Then Exit Sub

        Try

            'Closing a query page is REQUIRED. If it is not closed then the page is kept in the server and will
            'take memory from the server
            mRsFeedback = oAgora.Fenteno.Query.PageHandleClose(mPageHandle)
            If Not mRsFeedback.Item Is Nothing Then
                For i = 0 To mRsFeedback.Item.Length - 1
                    MsgBox(mRsFeedback.Item(i).UserMessage & vbLf & mRsFeedback.Item(i).DeveloperMessage)
                Next
            End If
            'Always make page handle "" and mPageNo = 0 so that the methods verification can take place properly
            mPageHandle = ""
            mPageNo = 0
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    'THIS SUB IS AN AUXILARY SUB, WHICH CLEARS THE LISTVIEW FIRST AND THEN GRABS THE RECORDSET
    'DTO OBJECT AND POPULATES THE LISTVIEW ON THE SAME FORM
    Private Sub DisplayResults(ByVal rs As csDtoRecordSet)
        Dim x As Integer
        Dim y As Integer
        Dim oAlign As System.Windows.Forms.HorizontalAlignment
        Dim oItem As ListViewItem

        Try
            lvResults.Clear()
            lvResults.View = View.Details

            ' Debug can be Nothing, and it is active only when the query was run with DebugMode
            ' set.
            If Not rs.Debug Is Nothing Then
                If rs.Debug.Active Then
                    'If QueryItem.DebugMode=True then investigate the Debug DTO.
                    oAgora.Debug.ShowInfo("Query Time=" & rs.Debug.QueryTimeSec, rs.Debug.SqlStatement)
                End If
            End If


            'Add The List Columns
            If Not rs.Columns.Item Is Nothing Then
                ' Column alignment follows the recordset's IsNumeric flag, and every column gets a
                ' fixed width of 100.
                For x = 0 To UBound(rs.Columns.Item)
                    'Numeric columns are right aligned
                    oAlign = System.Windows.Forms.HorizontalAlignment.Left
                    If rs.Columns.Item(x).IsNumeric Then oAlign = System.Windows.Forms.HorizontalAlignment.Right
                    lvResults.Columns.Add(rs.Columns.Item(x).Description, 100, oAlign)
                Next
            End If

            'Set the rows
            If rs.Item Is Nothing Then Exit Sub

            ' Each row's Value is an Object array. Element 0 becomes the item text, and y from 2
            ' to ColumnCount reads elements 1 to ColumnCount-1, so with ColumnCount 4 the row
            ' shows elements 0, 1, 2 and 3. When the recordset has no rows the sub has already
            ' returned, so the page state below is not updated.
            For x = 0 To rs.Item.Length - 1
                oItem = lvResults.Items.Add(rs.Item(x).Value(0).ToString)
                For y = 2 To rs.ColumnCount
                    oItem.SubItems.Add(rs.Item(x).Value(y - 1).ToString)
                Next
                'Color the rows by their category
                Select Case rs.Item(x).Category
                    ' Any category not listed, including ones added later, falls to Case Else and
                    ' is shown in salmon.
                    Case Agora.Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_NORMAL
                        'Regular rows keep the default color
                    Case Agora.Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_GRAND_TOTAL
                        oItem.BackColor = System.Drawing.Color.LightGray
                    Case Agora.Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_1
                        oItem.BackColor = System.Drawing.Color.LightBlue
                    Case Agora.Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_2
                        oItem.BackColor = System.Drawing.Color.LightGreen
                    Case Else
                        oItem.BackColor = System.Drawing.Color.LightSalmon
                End Select
            Next

            'UPDATING THE PAGE COMPONENTS
            If rs.Page.Active Then
                ' The page number and handle kept here are the values PageGet and PageHandleClose
                ' use later. Previous is enabled only from page 2, so page numbers start at 1.
                mPageNo = rs.Page.No
                mPageHandle = rs.Page.Handle
                cmPageNext.Enabled = Not rs.Page.LastPage
                cmPagePrevious.Enabled = (rs.Page.No > 1)
                cmPageClose.Enabled = True
                lbPageNo.Text = ("Page " & rs.Page.No)
            Else
                ' The handle is not cleared here because the query handlers already cleared it
                ' through PageCloseHandle before executing.
                mPageNo = 0
                cmPageNext.Enabled = False
                cmPagePrevious.Enabled = False
                cmPageClose.Enabled = False
                lbPageNo.Text = "Page --"
            End If

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    'SQL STATEMENT EXECUTION
    Private Sub cmExecuteSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmExecuteSQL.Click
        Dim oRsFeedback As csDtoQueryFeedBackList
        Dim oRS As csDtoRecordSet = Nothing
        Dim i As Short
        Dim SQL As String

        ' Whitespace-only text is treated as empty and nothing is executed.
        SQL = Trim(TxSQL.Text)
        If SQL = "" Then Exit Sub

        Try
            cmExecuteSQL.Enabled = False

            'Close the Query Handler
            PageCloseHandle()

            'Execute the SQL statement
            oRsFeedback = oAgora.Fenteno.Query.ExecuteSQL(SQL, oRS)

            'Check for query Feedback Message errors:
            If Not oRsFeedback.Item Is Nothing Then
                For i = 0 To oRsFeedback.Item.Length - 1
                    MsgBox(oRsFeedback.Item(i).UserMessage & vbLf & oRsFeedback.Item(i).DeveloperMessage)
                Next
                'There is a QUERY Error
                cmExecuteSQL.Enabled = True
                Exit Sub
            End If

            DisplayResults(oRS)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            cmExecuteSQL.Enabled = True
        End Try
    End Sub
#End Region

#Region "Page Movement Functions"


    'PAGE MOVEMENT AND PAGE CLOSE OPERATIONS ARE DEMONSTRATED ON THE FOLLOWING SUB ROUTINES

    'NEXT PAGE
    Private Sub cmPageNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPageNext.Click
        Dim pageWasReady As Boolean
        Dim oRS As csDtoRecordSet = Nothing

        Try
            ' The next page is requested as mPageNo + 1. mPageNo itself changes only when
            ' DisplayResults shows the returned page.
            If mPageHandle = "" Or mPageNo = 0 Then
                MsgBox("Not possible to get next Page", MsgBoxStyle.Critical)
                Exit Sub
            Else
                ' The button stays disabled during the request, and DisplayResults re-enables it
                ' unless the page is the last one; a page that is not ready yet re-enables it below.
                cmPageNext.Enabled = False

                Dim oRsFeedBack As csDtoQueryFeedBackList
                'The PageGet method takes the page handle and the page number,
                'returns the recordset of the page and states whether the page is ready
                oRsFeedBack = oAgora.Fenteno.Query.PageGet(mPageHandle, mPageNo + 1, oRS, pageWasReady)

                If Not oRsFeedBack.Item Is Nothing Then
                    Dim i As Short
                    For i = 0 To oRsFeedBack.Item.Length - 1
                        MsgBox(oRsFeedBack.Item(i).UserMessage & vbLf & oRsFeedBack.Item(i).DeveloperMessage)
                    Next
                    'There was an error or the next  page is not ready, or last page was reached
                    cmPageNext.Enabled = False
                    Exit Sub
                End If

                If pageWasReady Then
                    'Page is ready, show results
                    DisplayResults(oRS)
                Else
                    'Cannot get page right now
                    MsgBox("Page " & (mPageNo + 1) & " is not ready yet", MsgBoxStyle.Information)
                    cmPageNext.Enabled = True
                End If
            End If

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    'PREVIOUS PAGE
    Private Sub cmPagePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPagePrevious.Click
        Dim pageWasReady As Boolean
        Dim oRS As csDtoRecordSet = Nothing

        Try
            ' A previous page exists only from page 2 on.
            If mPageHandle = "" Or mPageNo <= 1 Then
                MsgBox("Not possible to get previous Page", MsgBoxStyle.Critical)
            Else
                cmPagePrevious.Enabled = False

                Dim oRsFeedBack As csDtoQueryFeedBackList
                'The PageGet method takes the page handle and the page number,
                'returns the recordset of the page and states whether the page is ready
                oRsFeedBack = oAgora.Fenteno.Query.PageGet(mPageHandle, mPageNo - 1, oRS, pageWasReady)

                If Not oRsFeedBack.Item Is Nothing Then
                    Dim i As Short
                    For i = 0 To oRsFeedBack.Item.Length - 1
                        MsgBox(oRsFeedBack.Item(i).UserMessage & vbLf & oRsFeedBack.Item(i).DeveloperMessage)
                    Next
                    'There was an error or the previous page is not ready
                    cmPagePrevious.Enabled = False
                    Exit Sub
                End If

                If pageWasReady Then
                    'Page is ready, show results
                    DisplayResults(oRS)
                Else
                    'Cannot get page right now
                    MsgBox("Page " & mPageNo & " is not ready yet", MsgBoxStyle.Information)
                End If
            End If

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    'PAGE CLOSE
    Private Sub cmPageClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPageClose.Click

        Try
            If mPageHandle = "" Then Exit Sub
            PageCloseHandle()
            cmPageNext.Enabled = False
            cmPagePrevious.Enabled = False
            cmPageClose.Enabled = False
            lbPageNo.Text = "Page --"
            mPageHandle = ""
            mPageNo = 0
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region

#Region "Edit Query Button Handler"
    ' The following button shows the Fenteno query definition screen to edit the SQL statement
    ' and executes the edited statement afterwards.
    '    *****************************************************************************************
    '       IMPORTANT:ALL FENTENO DTO MUST BE OPERABLE, BEFORE TRYING TO DISPLAY FENTENO FORMS
    '   ******************************************************************************************
    Private Sub cmdEditQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditQuery.Click


        'Initialise the common UI before showing the Fenteno Query screen

        Dim sSettings As String
        ' The path is the parent of the assembly's folder, e.g. an assembly in bin\Debug uses
        ' bin\settings.txt.
        Dim SettingsPath As String
        ' The common UI is initialised on every click, before any query form is created.
        Agora.CommonUI.CommonUIBase.Initialise(oAgora)

        'The query screen settings are kept in settings.txt in the parent folder of the application
        SettingsPath = System.IO.Directory.GetParent(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)).FullName & "\settings.txt"

        ' A missing settings file gives the dialog empty settings. The file is read and written as
        ' UTF-16 (Encoding.Unicode), so both sides must keep the same encoding.
        If System.IO.File.Exists(SettingsPath) Then
            sSettings = System.IO.File.ReadAllText(SettingsPath, System.Text.Encoding.Unicode)
        Else
            sSettings = ""
        End If


        'Show Dialog Form
        Using o As New Agora.CommonUI.QueryDefinitionForm
            ' The current statement text is passed in as the starting definition.
            o.SQL = TxSQL.Text
            'If we have a settings file pass the value
            o.Settings = sSettings

            o.ShowDialog() 'Modal Dialog

            ' The text box, the settings file and the execution are touched only when the dialog is
            ' confirmed. Cancelling leaves all three unchanged.
            If o.Cancelled = False Then

                ' Bare LF line breaks from the dialog are turned into CRLF so the multiline TextBox
                ' shows them as separate lines.
                TxSQL.Text = o.SQL.Replace(vbLf, vbCrLf)
                'Save to settings
                System.IO.File.WriteAllText(SettingsPath, o.Settings, System.Text.Encoding.Unicode)

                'Execute the Query
                cmExecuteSQL_Click(Nothing, Nothing)
            End If
        End Using

    End Sub
#End Region

End Class

End Namespace

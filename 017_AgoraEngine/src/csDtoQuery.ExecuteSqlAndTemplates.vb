' Runs SQL text through the Alchemy query buffer and turns the result into csDtoRecordSet objects,
' with optional paging, UNION ALL splitting, axis transposition, batching, DataSet conversion and
' template loading. ExecuteSQL parses the statement, executes it, then reads the header and rows
' through _TransferDataHeaderGet and _TransferDataRows. When the parser rejects a UNION,
' ExecuteSQL hands the statement to _ExecuteUnionSQL, which cuts it at each UNION ALL and calls
' ExecuteSQL once per part. The _ExecuteAllRows field is shared state that turns paging off while
' those nested calls or a DataSet conversion run. The buffer's TransformAxis flag is read and
' cleared before execution, and ExecuteTransformAxis is applied to the finished record set.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports Agora.Engine.csAlchemyConstants

Partial Public Class csDtoQuery

#Region " Execute Union "
    ' Set while a UNION ALL part or a DataSet conversion runs: ExecuteSQL then fetches all rows
    ' at once, because neither hands a page handle on to its caller.
    Private _ExecuteAllRows As Boolean

    ''' <summary>
    ''' Splits a statement the parser rejected into UNION ALL parts and concatenates their rows. On
    ''' each pass the remaining text is parsed on its own; if that fails, the text before the first
    ''' UNION ALL becomes the current part. Example: "A UNION ALL B UNION ALL C" gives part "A " on
    ''' the first pass and " B " on the second; on the third pass " C" parses alone, so it runs as
    ''' the last part and the loop ends. At most 1000 passes are made.
    ''' </summary>
    Private Function _ExecuteUnionSQL(ByVal SQLstatement As String, ByRef rs As csDtoRecordSet) As csDtoQueryFeedBackList
        Dim bIsOK As Boolean
        Dim FeedBack As New csDtoQueryFeedBackList
        Dim rsItem As New csDtoRecordSet
        Dim AlchemyCode As String
        Dim loc As Integer
        Dim sql2 As String
        Dim sql1 As String
        Dim NoOfRows As Integer
        Dim AlchemyCall As LS_ALCHEMY_QUERY_CHECK

        AlchemyCode = ""
        sql2 = SQLstatement
        sql1 = ""
        NoOfRows = 0
        Try
            rs = Nothing
            ' Makes every nested ExecuteSQL call fetch all rows so that no page handle is left
            ' open per part; the Finally block clears the flag on every exit, including the early
            ' Returns.
            _ExecuteAllRows = True
            For UnionNo As Integer = 1 To 1000

                AlchemyCode = ""
                ' A parse failure of the remaining text is taken to mean at least one more UNION
                ' ALL separator is still in it.
                AlchemyCall = Alchemy.AlchemyBase.AlchemyQueryBufferSet(sql2, AlchemyCode)
                If AlchemyCall = LS_ALCHEMY_QUERY_CHECK.IS_OK Then
                    bIsOK = True
                End If
                If bIsOK Then
                    sql1 = sql2
                Else
                    ' InStr is 1-based and returns 0 when the text is absent, and upper-casing
                    ' makes the search case-insensitive. Left keeps the text before the keyword,
                    ' and Mid skips its 9 characters ("UNION ALL").
                    loc = InStr(sql2.ToUpper, "UNION ALL")
                    If loc = 0 Then
                        FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, "Can not find UNION ALL keyword when expected to")
                        Return FeedBack
                    Else
                        sql1 = Left(sql2, loc - 1)
                        sql2 = Mid(sql2, loc + Len("UNION ALL"))

                    End If
                End If
                ' The probe parse can set TransformAxis. Only these two exact spellings of the
                ' directive are removed from the part, and the flag is cleared so each part runs
                ' untransposed; ExecuteSQL transposes the merged result once, after this method
                ' returns.
                If Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.TransformAxis Then
                    sql1 = Replace(sql1, "SET TRANSFORM ON", "")
                    sql1 = Replace(sql1, "set transform on", "")
                    Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.TransformAxis = False
                End If
                ' The first part's record set becomes rs and fixes the column layout; later parts
                ' are loaded into rsItem and copied onto it.
                If UnionNo = 1 Then
                    FeedBack = ExecuteSQL(sql1, rs)
                    ' Throughout this file a non-Nothing FeedBack.Item means at least one entry
                    ' was added, and it is treated as failure.
                    If FeedBack.Item IsNot Nothing Then Return FeedBack

                Else
                    FeedBack = ExecuteSQL(sql1, rsItem)
                    If FeedBack.Item IsNot Nothing Then Return FeedBack
                    If rsItem.Item IsNot Nothing Then
                        ' Only the column count is compared with the first part; column types and
                        ' headers are not checked.
                        If rsItem.ColumnCount <> rs.ColumnCount Then
                            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, "UNION ALL select statement has different number of columns to the first select statement")
                            Return FeedBack
                        End If
                        Dim CloneItem As csDtoRecordSetItem
                        ' Each row of the part is appended to rs with Add, and its values are
                        ' copied by zero-based column index.
                        For L1 As Integer = 0 To rsItem.Item.Length - 1
                            CloneItem = rs.Add()
                            For c As Integer = 1 To rs.ColumnCount
                                CloneItem.Value(c - 1) = rsItem.Item(L1).Value(c - 1)
                            Next c
                        Next L1

                    End If

                End If
                ' The part that parsed on its own is the last one, so the loop stops after running
                ' it.
                If bIsOK Then Exit For
            Next UnionNo


            ' Returns the feedback of the last part that ran, which holds no entries when every
            ' part succeeded.
            Return FeedBack

        Catch ex As Exception
            ' Exceptions from any part are reported as one internal error; the Finally block still
            ' resets _ExecuteAllRows.
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "SQL UNION ALL internal Error " & ex.Message)
            Return FeedBack
        Finally
            _ExecuteAllRows = False
        End Try

    End Function
#End Region

#Region "Execute Batch"
    ''' <summary>
    ''' Runs each statement in list order through ExecuteSQL and stores its record set and feedback
    ''' at the same index. Paging is refused here: an open page handle is closed, and an error is
    ''' added if the query had no other feedback.
    ''' </summary>
    Public Function ExecuteSQLBatch(ByRef QuerySqlList As csDtoQuerySqlList) As csDtoRecordSetList
        '  This executes a list of sql in a batch and return them as a set with it's values.

        Dim RsList As New csDtoRecordSetList
        ' Sized to the statement count so that result slots line up with QuerySqlList indexes.
        RsList.DefineSize(QuerySqlList.Item.Length)
        Try
            For L1 As Integer = 0 To QuerySqlList.Item.Length - 1
                Dim rs As csDtoRecordSet = Nothing
                Dim FeedBack As csDtoQueryFeedBackList = ExecuteSQL(QuerySqlList.Item(L1).SQLstatement, rs)
                RsList.Item(L1) = rs
                RsList.Feedback(L1) = FeedBack
                If RsList.Item(L1) IsNot Nothing Then
                    ' The handle is closed before the message is added, so no spooler page stays
                    ' registered for a batched query.
                    If RsList.Item(L1).Page.Active Then
                        PageHandleClose(RsList.Item(L1).Page.Handle)
                        If FeedBack IsNot Nothing Then
                            If FeedBack.Item Is Nothing Then FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "Batched Queries do not support paging. query index=" & L1)
                        End If
                    End If
                End If
                If FeedBack IsNot Nothing Then
                    If FeedBack.Item IsNot Nothing Then
                        RsList.ErrorsDetected = True
                        ' With AbortOnErrors set, the statements after the failing one are not run
                        ' and their slots keep what DefineSize gave them.
                        If QuerySqlList.AbortOnErrors Then Return RsList
                    End If
                End If

            Next L1

            Return RsList

        Catch ex As Exception

            ' On an exception the partly filled list is returned without a feedback entry for the
            ' exception itself.
            Return RsList

        End Try

    End Function
#End Region

#Region "ExecuteSQL"
    ''' <summary>
    ''' Works in stages, each with its own Try so that the error text names the stage: parse and
    ''' logon check, output inspection, execution, header read and page sizing, and finally row
    ''' transfer with or without paging. rs is Nothing on failure paths after the parse call, and it
    ''' holds the result or the first page on success.
    ''' </summary>
    Public Function ExecuteSQL(ByVal SQLstatement As String, ByRef rs As csDtoRecordSet) As csDtoQueryFeedBackList
        '== Execute a SQL statement, this will return a record set you will need to define
        Dim bRunPageMode As Boolean
        Dim bPageCloseManual As Boolean
        Dim sAlchemyCode As String
        Dim FeedBack As New csDtoQueryFeedBackList
        Dim rsDto As New csDtoRecordSet
        Dim RowsPerPageNo As Integer
        Dim bIsFormating As Boolean
        Dim bIsUnion As Boolean
        Dim AlchemyCall As LS_ALCHEMY_QUERY_CHECK
        Dim bTransformAxis As Boolean

        sAlchemyCode = ""
        RowsPerPageNo = 0
        bPageCloseManual = False
        bIsFormating = False
        bTransformAxis = False
        Try
            ' Resets the buffer count so the formatting check in the next stage reflects only this
            ' statement.
            Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Buffer.Count = 0
            '== First make sure the user exists (security purposes), fail otherwise
            If Not Alchemy.AlchemyBase.AlchemyUserIsLoggedOn Then
                FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON, "The user is not logged on, or the session has timed out.")
                Return FeedBack
            End If
            rs = Nothing
            AlchemyCall = Alchemy.AlchemyBase.AlchemyQueryBufferSet(SQLstatement, sAlchemyCode)
            If AlchemyCall <> LS_ALCHEMY_QUERY_CHECK.IS_OK Then
                ' This specific parser code is passed back as a reset request instead of as an SQL
                ' error.
                If sAlchemyCode = "System Reset" Then
                    FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RESET_SERVICE_REQUEST, "Request to reset the service")
                    Return FeedBack
                Else
                    ' TransformAxis is read and then cleared on both branches, so it cannot carry
                    ' over to the next statement; the local copy decides whether to transpose at
                    ' the end.
                    bTransformAxis = Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.TransformAxis
                    If bTransformAxis Then
                        Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.TransformAxis = False
                    End If
                    ' This message pattern is the only route into _ExecuteUnionSQL, which calls
                    ' this method again for each part.
                    If sAlchemyCode Like "Syntax error,UNION found at position*" Then
                        FeedBack = _ExecuteUnionSQL(SQLstatement, rs)
                        If bTransformAxis Then ExecuteTransformAxis(rs)
                        Return FeedBack
                    Else
                        FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, sAlchemyCode)
                        Return FeedBack
                    End If
                End If
            Else

                bTransformAxis = Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.TransformAxis
                If bTransformAxis Then
                    Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.TransformAxis = False
                End If

            End If

        Catch ex As Exception
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "SQL internal Error " & ex.Message)
            Return FeedBack
        End Try

        '== Need to now make sure the Alchemy record-set works
        Try

            With Alchemy.AlchemyBase
                If .curAlchemy.QuerySqlBuffer.Buffer.Count <> 0 Then
                    ' Outputs is indexed from 1. One output with a non-empty FormatIs is enough to
                    ' mark the query as formatting, which then affects row transfer and the page
                    ' control.
                    For fc As Short = 1 To .curAlchemy.QuerySqlBuffer.Outputs.Count

                        If .curAlchemy.QuerySqlBuffer.Outputs.Item(fc).FormatIs <> "" Then
                            bIsFormating = True
                            Exit For

                        End If

                    Next fc

                End If

                ' Statements of this type return an empty record set right after parsing and do
                ' not reach the Execute call below.
                If .curAlchemy.QuerySqlBuffer.SQLType = csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_TYPE.IS_EXECUTE Then
                    'this just checks everything was OK.
                    rs = rsDto
                    Return FeedBack

                End If

            End With
        Catch ex As Exception

            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "While preparing error occured  " & ex.Message)
            Return FeedBack

        End Try
        Try

            ' A True result from Execute is handled as failure here; execution succeeded only on
            ' the Else branch.
            If Alchemy.System.Execute Then
                Dim SQLerrorUserFriendly As String = ""
                Dim SQLerrorRaw As String = ""
                Alchemy.System.ExecuteErrorDetails(SQLerrorUserFriendly, SQLerrorRaw)
                If Engine.System.ConnectionFailure Then
                    ' A connection failure gets its own category and a formatted message with the
                    ' product details, followed by the raw error text; other failures join the
                    ' friendly and raw texts with a blank line.
                    SQLerrorUserFriendly = Engine.EngineBase.SystemConnectionFailedMessage(SQLerrorUserFriendly, Alchemy.Product.Description, Alchemy.Product.Code, Alchemy.Product.ConnectionEngine) & SQLerrorRaw
                    FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CONNECTION_FAILED, SQLerrorUserFriendly, "", Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Filters.ProductCode)
                Else
                    FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, SQLerrorUserFriendly & vbLf & vbLf & SQLerrorRaw, "", Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Filters.ProductCode)
                End If
                Return FeedBack

            Else

                ' Debug details are attached only when the buffer is in debug mode; otherwise
                ' rsDto.Debug stays Nothing.
                If Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.DebugMode Then
                    rsDto.Debug = New csDtoRecordDebug
                    rsDto.Debug.Active = True
                    rsDto.Debug.SqlStatement = Alchemy.AlchemyBase.curAlchemy.FeedBackSqlDebug
                    rsDto.Debug.QueryTimeSec = Alchemy.AlchemyBase.curAlchemy.FeedBackQueryTimeSec
                End If

            End If
        Catch ex As Exception
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Execute Query Error " & ex.Message)

            Return FeedBack
        End Try
        Try
            If Not _TransferDataHeaderGet(rsDto, FeedBack) Then
                ' ExitFind is called before returning, on this path and the other failure paths
                ' below, to end the open Alchemy output.
                Alchemy.Output.ExitFind()
                Return FeedBack
            End If

            RowsPerPageNo = 0
            ' Only detail and summary report modes use a page size; all other modes keep 0 and run
            ' unpaged.
            Select Case Alchemy.AlchemyBase.AlchemyQueryModeGet

                Case LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT, LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT

                    RowsPerPageNo = Alchemy.AlchemyBase.curAlchemy.Filter.PageSize
                    ' With no page size set, a default applies: 500 rows in web service mode, 5000
                    ' otherwise. A transposed query keeps 0, so the whole result is present when
                    ' it is transposed.
                    If RowsPerPageNo = 0 Then

                        If Not bTransformAxis Then
                            If Engine.System.WebServiceMode Then
                                RowsPerPageNo = 500
                            Else
                                RowsPerPageNo = 5000
                            End If
                        End If

                    End If
                    ' Union parts and DataSet conversion force an unpaged run, whatever page size
                    ' was chosen above.
                    If _ExecuteAllRows Then RowsPerPageNo = 0
                    If RowsPerPageNo > 0 Then
                        'We will run the first page of the query then run all others optionally.
                        bPageCloseManual = Alchemy.AlchemyBase.curAlchemy.Filter.PageManualClose
                    End If
                Case Else

            End Select
        Catch ex As Exception
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Lookup Transfer-1 Error " & ex.Message)
            Alchemy.Output.ExitFind()
            Return FeedBack
        End Try


        Try
            ' bRunPageMode is not assigned anywhere else in this method, so its value after this
            ' call decides between the paged and unpaged branches.
            If Not _TransferDataRows(rsDto, FeedBack, bRunPageMode, bIsFormating, RowsPerPageNo, True) Then

                Return FeedBack

            Else

                ' Paged path: registers a page handle, stores the first page in PageControl, marks
                ' paging active, then starts the spooler for the remaining rows.
                If bRunPageMode Then
                    '== Open
                    PageControl.Details = PageControlQueryRegister("", RowsPerPageNo, bPageCloseManual)
                    PageControl.Active = True
                    PageControl.FormatingPresent = bIsFormating
                    rsDto.Page.Active = True
                    rsDto.Page.RowsPerPage = RowsPerPageNo
                    rsDto.Page.LastPage = False
                    rsDto.Page.No = 1
                    rsDto.Page.Handle = PageControl.Details.Handle
                    rsDto.Page.ManualClose = bPageCloseManual
                    rs = rsDto

                    PageControl.rsFirstPage = rsDto


                    Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = True

                    '== Set up the transformStream
                    If Engine.System.WebServiceMode Then
                        ' In web service mode the spooler runs on a background thread at
                        ' below-normal priority, so the caller gets the first page back without
                        ' waiting for the rest.
                        PageControl.Thread = New System.Threading.Thread(AddressOf _PageControlTransferSpoolerThread)
                        PageControl.Thread.Name = "Spool Page Handle " & PageControl.Details.Handle

                        PageControl.Thread.Priority = ThreadPriority.BelowNormal
                        PageControl.Thread.Start()
                    Else
                        ' Outside web service mode the spooler runs on the calling thread, so this
                        ' method returns only after it finishes.
                        _PageControlTransferSpoolerThread()
                    End If
                Else
                    ' Unpaged path: rsDto already holds every row, so it is returned as the last
                    ' and only page.
                    Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False
                    rsDto.Page.Active = False
                    rsDto.Page.LastPage = True
                    rs = rsDto

                End If
                ' The transpose works on whatever rs holds at this point; in paged mode that is
                ' the first page.
                If bTransformAxis Then ExecuteTransformAxis(rs)

            End If
        Catch ex As Exception
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Loop Tranfer-2 Error " & ex.Message)
            ' Paging is switched off again, because an exception may have occurred after it was
            ' set on above.
            Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False
            Alchemy.Output.ExitFind()
            Return FeedBack
        End Try

        Return FeedBack

    End Function

    ''' <summary>
    ''' Runs a query unpaged and converts the result into a DataSet named "Table" with a single
    ''' DataTable "Row". Column metadata and debug details are stored in ExtendedProperties, and the
    ''' Alchemy field types are mapped to .NET column types.
    ''' </summary>
    Public Function ExecuteSqlDotNetDataSet(ByVal SQLstatement As String, ByRef rs As DataSet) As csDtoQueryFeedBackList


        Dim FeedBack As New csDtoQueryFeedBackList
        Dim rsDto As New csDtoRecordSet
        Dim ds1 As DataColumn
        Try


            ' rs gets an empty DataSet at once, so callers see an empty DataSet, not Nothing, when
            ' the query fails.
            rs = New DataSet()

            ' The flag is cleared in a Finally block so that an exception inside ExecuteSQL cannot
            ' leave later queries running without paging.
            _ExecuteAllRows = True
            Try
                FeedBack = ExecuteSQL(SQLstatement, rsDto)
            Finally
                _ExecuteAllRows = False
            End Try
            If FeedBack.Item IsNot Nothing Then
                Return FeedBack
            End If

            Dim rs2 As Data.DataSet
            rs2 = New Data.DataSet("Table")

            Dim dt As Data.DataTable = rs2.Tables.Add("Row")


            ds1 = New DataColumn()

            rs2.ExtendedProperties("ProductCode") = rsDto.ProductCode
            If rsDto.Debug Is Nothing Then
                rs2.ExtendedProperties("Debug.Active") = False
                rs2.ExtendedProperties("Debug.QueryTimeSec") = 0
                rs2.ExtendedProperties("Debug.SqlStatement") = ""
            Else
                rs2.ExtendedProperties("Debug.Active") = rsDto.Debug.Active
                rs2.ExtendedProperties("Debug.QueryTimeSec") = rsDto.Debug.QueryTimeSec
                rs2.ExtendedProperties("Debug.SqlStatement") = rsDto.Debug.SqlStatement
            End If

            For L2 As Integer = 0 To rsDto.Columns.Item.Length - 1

                ' Each column is added under a temporary unique name and then renamed to its
                ' CodePath; a duplicate CodePath makes the rename throw, which the outer Catch
                ' reports.
                ds1 = dt.Columns.Add("C" & L2)
                ds1.ExtendedProperties.Add("CodePath", rsDto.Columns.Item(L2).CodePath)
                ds1.ExtendedProperties.Add("Header", rsDto.Columns.Item(L2).Header)
                ds1.ExtendedProperties.Add("Description", rsDto.Columns.Item(L2).Description)
                ds1.ExtendedProperties.Add("DescriptionWithPath", rsDto.Columns.Item(L2).DescriptionWithPath)
                ds1.ExtendedProperties.Add("Length", rsDto.Columns.Item(L2).Length)
                ds1.ExtendedProperties.Add("IsNumeric", rsDto.Columns.Item(L2).IsNumeric)
                ds1.Caption = rsDto.Columns.Item(L2).DescriptionWithPath


                ds1.ColumnName = rsDto.Columns.Item(L2).CodePath
                ds1.MaxLength = rsDto.Columns.Item(L2).Length

                ds1.ReadOnly = True
                ' Short and long integers map to Int16 and Int32, currency and percent to Decimal,
                ' every date and time kind to DateTime, and period and unknown kinds to String.
                ' The "DataType" property keeps the engine's own type name, which lets these
                ' shared .NET types be told apart.
                Select Case rsDto.Columns.Item(L2).DataType

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                        ds1.DataType = GetType(String)
                        ds1.ExtendedProperties.Add("DataType", "String")
                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
                        ds1.DataType = System.Type.GetType("System.Double")
                        ds1.ExtendedProperties.Add("DataType", "Double")
                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
                        ds1.DataType = System.Type.GetType("System.Decimal")
                        ds1.ExtendedProperties.Add("DataType", "Currency")
                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                        ds1.DataType = System.Type.GetType("System.Int16")
                        ds1.ExtendedProperties.Add("DataType", "Short")
                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
                        ds1.DataType = System.Type.GetType("System.Int32")
                        ds1.ExtendedProperties.Add("DataType", "Integer")
                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
                        ds1.DataType = System.Type.GetType("System.Single")
                        ds1.ExtendedProperties.Add("DataType", "Single")

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                        ds1.DataType = System.Type.GetType("System.Decimal")
                        ds1.ExtendedProperties.Add("DataType", "Percent")
                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                        ds1.DataType = System.Type.GetType("System.DateTime")
                        ds1.ExtendedProperties.Add("DataType", "Date")

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
                        ds1.DataType = System.Type.GetType("System.DateTime")
                        ds1.ExtendedProperties.Add("DataType", "DateTime")

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                        ds1.DataType = System.Type.GetType("System.DateTime")
                        ds1.ExtendedProperties.Add("DataType", "DateTimeSec")

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
                        ds1.DataType = System.Type.GetType("System.DateTime")
                        ds1.ExtendedProperties.Add("DataType", "Time")

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                        ds1.DataType = System.Type.GetType("System.DateTime")
                        ds1.ExtendedProperties.Add("DataType", "TimeSec")

                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                        ds1.DataType = System.Type.GetType("System.String")
                        ds1.ExtendedProperties.Add("DataType", "Period")

                    Case Else

                        ds1.DataType = System.Type.GetType("System.String")
                        ds1.ExtendedProperties.Add("DataType", "??")


                End Select



            Next L2




            ' Values are copied by column index. A row whose values cannot be stored in the column
            ' types is dropped by the empty Catch, so the table can hold fewer rows than rsDto,
            ' with no feedback entry for the dropped rows.
            For L1 As Integer = 0 To rsDto.Item.Length - 1

                Dim dr As DataRow
                Try
                    dr = dt.NewRow()

                    For L2 As Integer = 0 To rsDto.Columns.Item.Length - 1

                        dr.Item(L2) = rsDto.Item(L1).Value(L2)

                    Next L2
                    dt.Rows.Add(dr)

                Catch
                End Try

            Next L1


            rs = rs2

        Catch ex As Exception
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Loop Tranfer-2 Error " & ex.Message)
            Return FeedBack
        End Try

        Return FeedBack

    End Function

    ''' <summary>
    ''' Transposes a record set: source row i becomes column "C" &amp; (i+1), and source column j
    ''' becomes row j. Example: 3 rows by 2 columns give 2 rows by 3 columns named C1 to C3. Returns
    ''' True and leaves rs as it was when there is nothing to transpose; on an exception it returns
    ''' False and leaves rs unchanged.
    ''' </summary>
    Private Function ExecuteTransformAxis(ByRef rs As csDtoRecordSet) As Boolean

        '== Seems to be a bug using with select agency, geo.party, sum(amount)
        Dim ds As New csDtoRecordSet
        Dim Rows As Integer
        Dim Columns As Integer
        Dim C1 As csDtoRecordSetColumnItem

        Try
            If rs Is Nothing Then Return True
            If rs.Item Is Nothing Then Return True
            Rows = rs.Item.Length - 1
            Columns = rs.ColumnCount - 1

            ds.ProductCode = rs.ProductCode
            ds.QueryMode = rs.QueryMode
            ds.Page = rs.Page
            ds.Debug = rs.Debug
            ' The new column count equals the old row count; page and debug data are carried over
            ' from the source.
            ds.ColumnCount = rs.Item.Length

            For L1 As Integer = 0 To rs.Item.Length - 1
                C1 = ds.Columns.Add()
                C1.CodePath = "C" & L1 + 1
                C1.Description = "C" & L1 + 1
                C1.DescriptionWithPath = "C" & L1 + 1
                ' Every new column copies its type, header, numeric flag and length from the first
                ' source column.
                C1.DataType = rs.Columns.Item(0).DataType
                C1.Header = rs.Columns.Item(0).Header
                C1.IsNumeric = rs.Columns.Item(0).IsNumeric
                C1.Length = rs.Columns.Item(0).Length
                C1.Length = rs.Columns.Item(0).Length
            Next L1
            Dim ds1 As csDtoRecordSetItem

            ' One empty row is added for each source column before any values are written into
            ' them.
            For L1 As Integer = 0 To rs.Columns.Item.Length - 1
                ds1 = ds.Add()

            Next L1
            For L1 As Integer = 0 To rs.Item.Length - 1
                For L2 As Integer = 0 To rs.Columns.Item.Length - 1
                    ' Swapping the two indexes does the transpose: value (row L1, column L2) moves
                    ' to (row L2, column L1).
                    ds.Item(L2).Value(L1) = rs.Item(L1).Value(L2)

                Next L2
            Next L1

        Catch
            Return False
        End Try

        rs = ds
        Return True

    End Function

#End Region

#Region " TemplateGetDataSet, TemplateLoad, "
    ''' <summary>
    ''' Opens a template with a COMMAND TEMPLATE OPEN statement, executes it, and returns the result
    ''' as a DataSet. It returns Nothing when parsing fails, when Execute returns True, or after an
    ''' exception has been shown in a warning window.
    ''' </summary>
    Public Function TemplateGetDataSet(ByVal TemplateCode As String) As DataSet

        '== Execute a SQL statement, this will return a record set you will need to define

        Dim sAlchemyCode As String = ""
        Dim bRowsSelected As Boolean

        Try
            ' Clears the buffer so that the template command is its only content.
            Alchemy.System.QueryBufferClear()
            Dim AlchemyCall As LS_ALCHEMY_QUERY_CHECK
            AlchemyCall = Alchemy.System.QueryBufferSet("COMMAND TEMPLATE OPEN " & TemplateCode, sAlchemyCode)

            If AlchemyCall <> LS_ALCHEMY_QUERY_CHECK.IS_OK Then
                Return Nothing
            End If

            bRowsSelected = Alchemy.System.Execute()
            ' As in ExecuteSQL, a True result from Execute is handled as failure.
            If bRowsSelected Then
                Return Nothing
            End If


            Return TransferResultToDataSet()
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.[GetType]().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Parses a template-open command without executing it, then builds a csDtoQueryItem from the
    ''' buffer through TransferAlchemyToQuery. A template that is not found and a template that
    ''' fails to parse get different feedback codes, and both carry the template code.
    ''' </summary>
    Public Function TemplateLoad(ByVal TemplateCode As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

        '== Execute a SQL statement, this will return a record set you will need to define

        Dim FeedBack As New csDtoQueryFeedBackList
        Dim sAlchemyCode As String = ""

        Try
            Alchemy.System.QueryBufferClear()
            Dim AlchemyCall As LS_ALCHEMY_QUERY_CHECK
            AlchemyCall = Alchemy.System.QueryBufferSet("COMMAND TEMPLATE OPEN " & TemplateCode, sAlchemyCode)
            If AlchemyCall <> LS_ALCHEMY_QUERY_CHECK.IS_OK Then

                If AlchemyCall = LS_ALCHEMY_QUERY_CHECK.IS_TEMPLATE_NOT_FOUND Then
                    FeedBack.Add(80, Engine.Language.TransMes("@NOT_FOUND_CODE", TemplateCode, Nothing, Nothing, Nothing, Nothing), "Template code " & TemplateCode & " not found", TemplateCode)
                    Return FeedBack
                Else
                    FeedBack.Add(81, Engine.Language.TransMes("@TEMPLATE", Nothing, Nothing, Nothing, Nothing, Nothing) & " " & TemplateCode, "Template code " & TemplateCode & " has some errors", TemplateCode)
                    Return FeedBack
                End If
            Else
                pQueryItem = TransferAlchemyToQuery()
            End If
        Catch ex As Exception
            ' The product code for the error is taken from pQueryItem only when it holds a value,
            ' which may be the caller's own value if the exception occurred before the assignment.
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal Error " & ex.Message, "", If(pQueryItem Is Nothing, "", pQueryItem.ProductCode))
        End Try
        Return FeedBack

    End Function

#End Region

End Class

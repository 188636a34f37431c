Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Partial Public Class csDtoQuery

  ' Internals

  ' Helper Functions -------------------------------------------------------------------------
  Private Function _TransferDataRowsBuildTransferXML(ByRef xRs As csDtoRecordSet, ByRef xQueryFeedBackList As csDtoQueryFeedBackList) As Boolean

    Try
      With Alchemy.AlchemyBase
        Dim x As New System.Xml.Serialization.XmlSerializer(GetType(csDtoRecordSet))
        ' FileMode.Create replaces an existing file of that name, and FileShare.None blocks other
        ' access until Close.
        Dim writer As New System.IO.FileStream(.curAlchemy.QuerySqlBuffer.BulkTransfer.OutputFilename, FileMode.Create, FileAccess.Write, FileShare.None)
        Try
          x.Serialize(writer, xRs)
        Finally
          writer.Close()
        End Try
        ' The rows now live in the XML file, so xRs is emptied and returns no data to the caller.
        xRs._Count = 0
        xRs.Item = Nothing
      End With
      Return True
    Catch ex As Exception
      xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & "  " & ex.Message)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Returns the 32-byte SHA-256 digest of the UTF-8 bytes as 44 Base64 characters, or an empty
  ''' string on failure.
  ''' </summary>
  Private Function HashSHA(ByRef StringBuffer As String) As String

    Try
      ' Convert the string into an array of bytes.
      Dim MessageBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(StringBuffer)

      ' Create a new instance of the SHA256Managed object.
      Dim Sha As New SHA256Managed()

      ' Hash the message
      Dim HashValue() As Byte = Sha.ComputeHash(MessageBytes)

      ' Convert the hash to a printable string.
      Return Convert.ToBase64String(HashValue)
    Catch
      Return ""
    End Try

  End Function

  ''' <summary>
  ''' Builds "[columns/rows][model hash][content hash]". With 3 columns and 120 rows it starts
  ''' "[3/120]", followed by two 44-character Base64 values. On failure it returns the exception
  ''' text and leaves xRs as passed.
  ''' </summary>
  Private Function _DataRowsHashCalculation(ByRef xRs As csDtoRecordSet, ByVal SetAsResult As Boolean) As String


    Dim StringMd As String = ""
    Dim HashMd As String
    Dim RowMd As String
    Dim tString As String
    Dim col, row As Integer
    Try

      ' 1. model
      StringMd = Val(xRs.QueryMode) & xRs.ProductCode

      ' The model part covers the column definitions in order, so renaming, retyping or reordering
      ' a column changes the hash even when the data is equal.
      For col = 0 To xRs.Columns.Item.Length - 1
        With xRs.Columns.Item(col)
          StringMd = StringMd & .CodePath & .DataType & .Description & .DescriptionWithPath & xif(.IsNumeric, "1", "0") & .Length & .Header
        End With
      Next

      ' 1b
      StringMd = HashSHA(StringMd)

      ' 2. content
      HashMd = ""
      RowMd = ""
      For row = 0 To xRs.Item.Length - 1
        RowMd = ""
        For col = 0 To xRs.Columns.Item.Length - 1
          With xRs.Item(row)
            Select Case xRs.Columns.Item(col).DataType
              ' Dates go through fixed patterns rather than ToString, so the text does not follow
              ' the current culture's date format.
              Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                RowMd = RowMd & Format(xRs.Item(row).Value(col), "yyyyMMdd")
              Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                RowMd = RowMd & Format(xRs.Item(row).Value(col), "yyyyMMdd hh:mm:ss")
              Case Else
                RowMd = RowMd & xRs.Item(row).Value(col).ToString()
            End Select
          End With
        Next

        ' Each row is hashed on its own and the 44-character results are joined. For 120 rows that
        ' gives 5280 characters, which are hashed once more below.
        HashMd = HashMd & HashSHA(RowMd)
      Next

      ' 2b
      HashMd = HashSHA(HashMd)

      ' 3 final calc
      tString = "[" & xRs.Columns.Item.Length & "/" & xRs.Item.Length & "][" & StringMd & "][" & HashMd & "]"

      If SetAsResult Then
        Dim rs As New csDtoRecordSet
        Dim row3 As csDtoRecordSetItem
        Dim col3 As csDtoRecordSetColumnItem

        rs.QueryMode = xRs.QueryMode
        rs.ProductCode = xRs.ProductCode
        rs.Debug = xRs.Debug
        If xRs.Debug Is Nothing Then
          rs.Debug = New csDtoRecordDebug
          rs.Debug.SqlStatement = tString
        Else
          ' The hash goes in front of any existing debug SQL, separated by a blank line.
          rs.Debug.SqlStatement = tString & vbLf & vbLf & xRs.Debug.SqlStatement
        End If

        ' create column
        col3 = rs.Columns.Add
        col3.CodePath = "Hash"
        col3.Description = "Hash"
        col3.DescriptionWithPath = "Hash"
        col3.Header = "Hash"
        col3.DataType = csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
        rs.ColumnCount = 1

        ' Page information is carried over so paging still works on the replacement recordset.
        rs.Page = xRs.Page

        ' create row
        row3 = rs.Add
        row3.Value(0) = tString
        ' The caller's recordset is replaced last, so an exception anywhere above leaves xRs
        ' untouched.
        xRs = rs

      End If

      Return tString

    Catch ex As Exception
      Return ex.Message
    End Try

  End Function


  Private Function _TransferDataRows(ByRef xRs As csDtoRecordSet, ByRef xQueryFeedBackList As csDtoQueryFeedBackList, ByRef MoreDataToFollow As Boolean, ByVal FormatingPresent As Boolean, ByRef PageSize As Integer, ByVal IsFirstFetch As Boolean) As Boolean

    ' Transfers and Formats values from the output buffer into the xRs Result Set.
    ' Sets the Column Header Description and Text Length form the SQl to the Query
    ' Column Header Description and Text Length in the xRs

    Dim ColCount, ColCount2 As Short
    Dim Row As Integer
    Dim IsBulkTransfer As Boolean = Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.BulkTransfer.Active
    Dim IsHashCalculateOnFetch As Boolean = Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.HashMode

    ' Exit Conditions
    ' PageSize = 0                    Fetch All Rows into the xRs
    ' PageSize > 0                    Fetch No More than PageSize Rows

    Try

      ColCount2 = Alchemy.Output.FieldCount           ' Number of Columns returned by the Query
      ' This becomes True only when a page fills before Eof outside hash mode. Every other exit
      ' leaves it False.
      MoreDataToFollow = False
      While Alchemy.Output.Eof = False                 ' First cycle through all available Records

        Dim row4 As csDtoRecordSetItem = xRs.Add
        For ColCount = 1 To ColCount2
          ' Output columns are 1-based while row values are 0-based, so column N is stored at
          ' index N-1. Outputs.Item takes the 1-based number.
          row4.Value(ColCount - 1) = Alchemy.Output.Value(ColCount)

          ' Column specific Formating required - never otherwise
          ' First check if a Formatting directive is present
          If FormatingPresent Then
            Select Case Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Outputs.Item(ColCount).FormatIs
              Case "" ' next not requested
              ' This is a string range. It matches "IsPeriod" and names beginning with it that
              ' sort at or below "IsPeriod~", so period variants share one branch.
              Case "IsPeriod" To "IsPeriod~"
                ' DTO.Period requested
                '  need to convert aggregated period column Row.Value(Colcount) into DTO.Period()
                _FormatPeriod(row4, ColCount)
              ' A value that fails to format keeps the value as read, and the row goes on.
              Case Else
                ' simple Formatting requested
                Try
                  ' Empty values are left as they are rather than passed to Format.
                  If row4.Value(ColCount - 1).ToString = "" Then
                  Else
                    row4.Value(ColCount - 1) = Format(row4.Value(ColCount - 1), Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Outputs.Item(ColCount).FormatIs)
                  End If
                  'column must be string
                  If xRs.Columns.Item(ColCount - 1).DataType <> csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING Then
                    xRs.Columns.Item(ColCount - 1).DataType = csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                    xRs.Columns.Item(ColCount - 1).Length = row4.Value(ColCount - 1).ToString.Length
                    If xRs.Columns.Item(ColCount - 1).Length < 10 Then
                      xRs.Columns.Item(ColCount - 1).Length = 10
                    End If
                  End If
                  ' The column length only grows, ending at the longest formatted value seen.
                  If xRs.Columns.Item(ColCount - 1).Length < row4.Value(ColCount - 1).ToString.Length Then
                    xRs.Columns.Item(ColCount - 1).Length = row4.Value(ColCount - 1).ToString.Length
                  End If
                Catch
                End Try
            End Select
          End If
        Next

        ' Transfer Data yes or no
        If IsBulkTransfer Then

          ' Bulk Transfer mode -> empty the data
          PageSize = 0

          ' records are written to either file or table for bulk transfers
          Select Case Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.BulkTransfer.Mode

            ' Row = 0 holds only while the first fetched row is handled. The file and table
            ' builders receive it as their first-row flag.
            Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE.IS_FILE
              ' default Action ^BulkTransferFile
              If _TransferDataRowsBuildTransferFile(xRs, xQueryFeedBackList, (Row = 0)) = False Then
                ' Only file mode holds an open writer to close on failure. ExitFind ends the fetch
                ' in both modes.
                Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.BulkTransfer.fw.Close()
                Alchemy.Output.ExitFind()
                Return False
              End If

            Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE.IS_TABLE
              ' Bulk Transfer Into Table
              If _TransferDataRowsBuildTransferTable(xRs, xQueryFeedBackList, (Row = 0)) = False Then
                Alchemy.Output.ExitFind()
                Return False
              End If

          End Select

        End If

        ' In bulk mode PageSize was set to zero at the first row, so this page limit never applies
        ' and every remaining row is read. PageSize is ByRef, so the caller's copy becomes zero
        ' too.
        Row += 1
        If PageSize > 0 Then
          ' page max reached
          If Row >= PageSize Then
            ' In hash mode the page limit is ignored. The loop runs on to Eof so the hash covers
            ' every row, and MoreDataToFollow stays False.
            If IsHashCalculateOnFetch Then
              ' no eof test !
            Else
              ' The cursor is advanced here, and Exit While skips the MoveNext at the loop end, so
              ' the next page starts on the row whose Eof was just tested.
              Alchemy.Output.MoveNext()       ' verify if More Data To Follow
              MoreDataToFollow = Not (Alchemy.Output.Eof)
              Exit While
            End If
          End If
        End If

        Alchemy.Output.MoveNext()

      End While

      If IsBulkTransfer Then
        ' Closure Bulktransfer file, table, Xml-File
        With Alchemy.AlchemyBase
          Select Case .curAlchemy.QuerySqlBuffer.BulkTransfer.Mode

            Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE.IS_FILE
              .curAlchemy.QuerySqlBuffer.BulkTransfer.fw.Close()
              ' xRs contains nor data to be returned

            Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE.IS_XML
              ' XML mode writes nothing per row. The rows build up in xRs and are serialized here
              ' as one document after Eof.
              If _TransferDataRowsBuildTransferXML(xRs, xQueryFeedBackList) = False Then
                Return False
              End If

            Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_OUTPUT_MODE.IS_TABLE
              If _TransferDataRowsBuildTransferTableClose(xQueryFeedBackList) = False Then
                Return False
              End If

          End Select
        End With
      End If

      ' Hash Calculation
      If IsHashCalculateOnFetch Then
        ' The hash recordset replaces xRs through ByRef, so the caller receives one hash row
        ' instead of the fetched rows.
        _DataRowsHashCalculation(xRs, True)
      End If

    Catch ex As Exception
      xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & "  " & ex.Message)
      Alchemy.Output.ExitFind()
      Return False
    End Try
    Return True

  End Function

  ' GetPage ( Handle = String, PageNo as integer)
  Public Function PageGet(ByVal Handle As String, ByVal PageNo As Integer, ByRef rs As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList

    Dim xQueryFeedBackList As New csDtoQueryFeedBackList
    Dim LastPageNo As Integer
    Dim PageControlQueryCompleted As Boolean
    Dim PageControlQueryAborted As Boolean
    Dim PageControlQuery_FileNameBase As String = ""
    Dim fn As String
    Try

      PageWasReady = False
      rs = Nothing
      If PageControlQueryGetDetails(Handle, LastPageNo, PageControlQueryCompleted, PageControlQueryAborted, PageControlQuery_FileNameBase) = False Then
        xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "PageGet, invalid query page handle or handle has already been closed " & Handle)
        Return xQueryFeedBackList
      End If
      If PageControlQueryAborted Then
        xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "This query page handle has been aborted/closed " & Handle, "", Handle)
        Return xQueryFeedBackList
      End If
      ' A page past the last written one is an error only once the query is completed. Otherwise
      ' it may still be on its way.
      If PageNo > LastPageNo Then
        If PageControlQueryCompleted Then
          ' too many pages are requested because Then requesting Page page is more than available
          xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "The Last Query Page is " & LastPageNo & " but a request for Page " & PageNo & " exceeded this." & vbLf & "Use the property LastPage to detect the Last Page." & vbLf & "The query page handle will be automatically release now.")
          ' Asking past the end of a completed query releases the handle, so later calls with it
          ' fail.
          PageControlQueryRelease(Handle)
          Return xQueryFeedBackList
        Else
          ' Page most probably not yet loaded
          If Engine.System.WebServiceMode Then
            ' Asynchrone PrePaging if DBMS is set WebserviceMode
            PageWasReady = False
            ' In web service mode no error is added. The caller gets PageWasReady False and has to
            ' ask again.
            Return xQueryFeedBackList
          Else
            ' retrieve and write first page into spool-file
            If _PageControlTransferPage(True) Then
              ' A True result means the transfer stopped early, so no further pages are expected.
              PageControl.Details.Completed = True
            Else
              ' Note: this could have been the Last Page
              PageControl.Details.Completed = Not (PageControl.MoreDataToFollow)
            End If
            ' update page control Details()
            PageControlQueryCompleted = PageControl.Details.Completed
            If PageControlQueryGetDetails(Handle, LastPageNo, PageControlQueryCompleted, PageControlQueryAborted, PageControlQuery_FileNameBase) = False Then
              xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "PageGet, invalid query page handle or handle has already been closed " & Handle)
              Return xQueryFeedBackList
            End If
            ' final check if page requested counts
            If PageNo > LastPageNo Then
              ' too many pages are requested because then Requesting Page page is more than available
              xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "The Last Query Page is " & LastPageNo & " but a request for Page " & PageNo & " exceeded this." & vbLf & "Use the property LastPage to detect the Last Page." & vbLf & "The query page handle in localhost most will be automatically release now.")
              PageControlQueryRelease(Handle)
              Return xQueryFeedBackList
            Else
              PageWasReady = True
            End If
          End If
        End If
      End If

      ' This must match the name built in _PageControlTransferSpoolerWritePage. Page 12 reads
      ' FileNameBase & "000000012D.dat".
      fn = PageControlQuery_FileNameBase & Format(PageNo, "000000000") & "D.dat"
      Dim fs As New FileStream(fn, FileMode.Open)
      Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
      Try
        rs = formatter.Deserialize(fs)
      Finally
        fs.Close()
      End Try
      PageWasReady = True

      ' Release page control if this was the Last Page
      If PageControlQueryCompleted And PageNo = LastPageNo Then
        ' The handle is released after the last page is read, unless the page asks for a manual
        ' close through PageHandleClose.
        If rs.Page.ManualClose = False Then
          PageControlQueryRelease(Handle)
        End If
      End If

    Catch ex As Exception
      xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "PageGet Error " & ex.Message & vbLf & "PageNo =" & PageNo & " Handle=" & Handle)
      ' Any error while reading a page, including a missing spool file, also releases the handle.
      PageControlQueryRelease(Handle)
    End Try
    Return xQueryFeedBackList

  End Function

  Public Function PageHandleClose(ByVal Handle As String) As csDtoQueryFeedBackList

    Dim xQueryFeedBackList As New csDtoQueryFeedBackList
    Try
      If PageControlQueryRelease(Handle) = False Then
        xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "PageHandleClose, invalid query page handle or handle has already been closed " & Handle)
      End If
      ' ExitFind runs even when the handle was unknown or already closed.
      Alchemy.Output.ExitFind()
    Catch ex As Exception
      xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "PageHandleClose Error " & ex.Message & vbLf & " Handle=" & Handle)
      Alchemy.Output.ExitFind()
    End Try
    Return xQueryFeedBackList

  End Function

  ' Main Page Control functions, which control query paging, even if the db connection is already closed
  Friend Function _PageControlTransferPage(ByVal LocalClientMode As Boolean) As Boolean
    ' Localhost Client Mode
    '       Transfers a single page into the page spool file.
    '       Calling Function issues loop
    '         here no loop because data providers gui
    '         performs cyclic loops until page is filled
    ' Mode Server
    '       returns when first Page is filled with data
    ' Returns True if Function was aborted early

    Try
      With PageControl
        Dim PageSize As Integer
        ' Recordset 
        .rs.Item = Nothing
        .rs._Count = 0
        ' This is a local copy. Bulk mode zeroes PageSize through ByRef, and that must not change
        ' Details.PageSize.
        PageSize = .Details.PageSize
        ' Transfer Data to .rs recordset
        If _TransferDataRows(.rs, .FeedBackList, .MoreDataToFollow, .FormatingPresent, PageSize, True) = False Then
          .Details.Aborted = True
          Return True
        End If
        ' Terminate Function if complete first Page is not filed
        If .Details.Aborted Then Return True
        ' Write Page
        .rs.Page.No = .Details.PageCount + 1
        .rs.Page.LastPage = Not (.MoreDataToFollow)
        _PageControlTransferSpoolerWritePage(.rs, .Details.FileNameBase, .rs.Page.No)
        ' The count rises only after the page file is written, so a failed write leaves it
        ' matching the files on disk.
        .Details.PageCount = .Details.PageCount + 1
        .Details.LastActivity = Now
      End With
      Return False
    Catch
      ' Any exception counts as an early stop.
      Return True
    End Try

  End Function

  Friend Sub _PageControlTransferSpoolerThread()

    ' Steps:
    ' 1. Transfer First Page to spool because this will come from cache and return first actual Row
    '    into the overall Row count.
    ' 2. if data providers, gui page content is ready then Loop until Page is filled
    ' 3. loops until last page is filled
    ' 4. if this thread is terminated by user abort (destroy), then closes query, releases cursor and locks
    ' If data providers then _TransferDataRows is not performed here but by data providers gui

    Try
      ' Set Flag
      Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = True
      With PageControl
        .FeedBackList = New csDtoQueryFeedBackList

        ' Transfer First Page into the spool-file
        .rsFirstPage.Page.Handle = .Details.Handle
        ' The first page was fetched beforehand into rsFirstPage and is always spooled as page 1.
        ' Later pages are numbered from 2.
        .rsFirstPage.Page.No = 1
        .rsFirstPage.Page.LastPage = False
        ' Prepare .rs Container for Detail Lines and Page info
        .rs = New csDtoRecordSet
        .rs.ProductCode = .rsFirstPage.ProductCode
        .rs.QueryMode = .rsFirstPage.QueryMode
        .rs.Page.Active = True
        .rs.Page.No = 1
        .rs.Page.RowsPerPage = .rsFirstPage.Page.RowsPerPage
        .rs.Page.LastPage = .rsFirstPage.Page.LastPage
        .rs.Page.Handle = .rsFirstPage.Page.Handle
        .rs.Page.ManualClose = .rsFirstPage.Page.ManualClose
        ' Later pages take the column definitions of the first page, so all pages describe the
        ' same columns.
        .rs.Columns = .rsFirstPage.Columns
        .rs.ColumnCount = .rsFirstPage.ColumnCount
        ' now Transfer First Page
        _PageControlTransferSpoolerWritePage(.rsFirstPage, .Details.FileNameBase, .rs.Page.No)
        .Details.PageCount = 1

        ' now Transfer all Remaining Pages into the spool-file
        If Engine.System.WebServiceMode Then
          ' transfer all data into the pages    or until first loop
          Do
            ' Transfer Data Pages only upto first Page which is filled by system
            If _PageControlTransferPage(False) Then Exit Do
          Loop Until .MoreDataToFollow = False
          ' Completed is also set after an abort, because the loop ends on an early stop as well.
          .Details.Completed = True
        Else
          ' Localhost Mode, prepaging - first Page was filled by system and the logic followed
          If _PageControlTransferPage(True) Then
            ' this was the Last Page
            .Details.Completed = True
          Else
            ' Note: this could have been the Last Page
            .Details.Completed = Not (.MoreDataToFollow)
          End If
        End If
        ' check if .Detail.Aborted = true, close releaes resources and locks
        If .Details.Aborted Then
          ' An aborted query releases its handle and ends the fetch here.
          PageControlQueryRelease(.Details.Handle)
          Alchemy.Output.ExitFind()
        End If

      End With
      ' everything done
      Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False


    Catch ex As Exception
      ' The flag is reset on the error path too, so paging is not left marked active.
      Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False
      ' Completed is set so PageGet reports requests past the last written page as errors instead
      ' of expecting more pages.
      With PageControl.Details
        ' indicate error
        .Completed = True
        If .Aborted Then
          PageControlQueryRelease(.Handle)
          Alchemy.Output.ExitFind()
        End If
      End With
    End Try

  End Sub

  Friend Sub _PageControlTransferSpoolerWritePage(ByRef xRs As csDtoRecordSet, ByVal FileNameBase As String, ByVal PageCount As Integer)

    ' serializaable lightwait object
    Dim fn As String = FileNameBase & Format(PageCount, "000000000") & "D.dat"
    ' FileMode.Create overwrites an existing spool file for the same page number.
    Dim fs As New FileStream(fn, FileMode.Create)
    Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

    Try
      formatter.Serialize(fs, xRs)
    Finally
      fs.Close()
    End Try

  End Sub

  ' Validate SQl DataObject to Query DataObject and allows the retrieve of the SQL for Debugging
  Public Function Validate(ByVal pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
    Return TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_ALL, False)
  End Function

  Public Function ValidateSQL(ByVal SQLstatement As String) As csDtoQueryFeedBackList
    ' just validates SQL statement no session locking 
    ' plus VB6 complaint
    Dim FeedBackList As New csDtoQueryFeedBackList
    Dim SqlStatementMsg As String = ""
    Try
      ' With suppression on, AlchemyQueryBufferSet only checks the statement. Finally turns it off
      ' again on every exit.
      Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = True
      If Alchemy.AlchemyBase.AlchemyQueryBufferSet(SQLstatement, SqlStatementMsg) <> csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK Then
        FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, SqlStatementMsg)
      End If
    Catch ex As Exception
      FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "SQL internal Error " & ex.Message)
    Finally
      Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = False
    End Try
    Return FeedBackList
  End Function

  ' Converts SQl Line to Query DataObject and updates Information of the Query DataObject by this Function
  Public Function ConvertSQLToQuery(ByVal SQLstatement As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Dim FeedBackList As New csDtoQueryFeedBackList
    Try
      ' The caller receives a new empty item even when the SQL is rejected.
      pQueryItem = New csDtoQueryItem
      Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = True
      Dim SqlStatementMsg As String = ""
      If Alchemy.AlchemyBase.AlchemyQueryBufferSet(SQLstatement, SqlStatementMsg) <> csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK Then
        FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, SqlStatementMsg)
        Return FeedBackList
      End If
      pQueryItem = TransferAlchemyToQuery()
    Catch ex As Exception
      FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "SQL internal Error " & ex.Message)
    Finally
      Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = False
    End Try
    Return FeedBackList

  End Function

  ' Converts SQl Line to Query DataObject and updates Information of the Query DataObject by this Function
  Public Function ConvertSQLToQueryBatch(ByRef pQuerySqlList As csDtoQuerySqlList, ByRef pQueryList As csDtoQueryList) As csDtoQueryFeedBackList
    Dim FeedBackList As New csDtoQueryFeedBackList
    Try
      pQueryList = New csDtoQueryList
      Dim x As Integer
      For x = 0 To pQuerySqlList.Item.Length - 1
        Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = True
        Dim SqlStatementMsg As String = ""
        If Alchemy.AlchemyBase.AlchemyQueryBufferSet(pQuerySqlList.Item(x).SQLstatement, SqlStatementMsg) <> csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK Then
          FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, SqlStatementMsg)
          ' With AbortOnErrors off, a rejected statement still gets an entry, an empty one as
          ' ConvertSQLToQuery gives, so pQueryList stays index-aligned with pQuerySqlList.
          If pQuerySqlList.AbortOnErrors Then
            Return FeedBackList
          End If
          pQueryList.Add()
          Continue For
        End If
        Dim y As csDtoQueryItem = pQueryList.Add()
        ' Add creates the slot, which is then replaced by the converted query.
        pQueryList.Item(pQueryList.Item.Length - 1) = TransferAlchemyToQuery()
      Next
    Catch ex As Exception
      FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "SQL internal Error " & ex.Message)
    Finally
      Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = False
    End Try
    Return FeedBackList
  End Function


  Public Function ConvertSQLToQueryNoValidationBatch(ByVal sql As String(), ByRef query As csDtoQueryItem()) As csDtoQueryFeedBackList

    Dim FeedBackList As New csDtoQueryFeedBackList
    Try
      ' query stays Nothing for null or empty input.
      query = Nothing
      If sql Is Nothing Then
        Return FeedBackList
      End If
      If sql.Length = 0 Then
        Return FeedBackList
      End If
      ReDim query(sql.Length - 1)
      Dim parser As New AlriVikqlParser()
      ' An exception stops the loop, leaving the entry for the failing statement and all later
      ' ones as Nothing.
      For i As Integer = 0 To sql.Length - 1
        query(i) = parser.ParseQueryDTO(sql(i))
      Next
    Catch ex As Exception
      FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message)
    End Try
    Return FeedBackList
  End Function


  Public Function ConvertSQLToQueryNoValidation(ByVal sql As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
    ' converts SQL to Query DTO but w/o validation
    ' valid is: servertable, columns, joins
    ' not valid is: parameters content, column mapping, 
    ' must be done later on function: validate above

    Dim FeedBackList As New csDtoQueryFeedBackList
    Try
      Dim parser As New AlriVikqlParser()
      ' On a parse exception, query keeps the value the caller passed in.
      query = parser.ParseQueryDTO(sql)

    Catch ex As Exception
      FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message)
    End Try
    Return FeedBackList
  End Function


End Class

Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports Agora.AlchemyApi
Imports Agora.DtoApi

#Region " SelmelorClassLib Engine 7.0"
Partial Public Class csDtoQuery

#Region " Helper Formatting Methods "

    ''' <summary>
    ''' Reformats a period value inside a record set row, and sends fetched rows one at a time
    ''' either into a database table or into a delimited text file. The two transfer methods each
    ''' handle only the row at Item(0) and then empty the record set, so they are called once per
    ''' row. The first call is made with FirstRow set so that setup runs first: for a table, opening
    ''' the connection, building the table and compiling the insert statements; for a file, opening
    ''' the writer. The table connection, command, compiled insert list and file writer are kept on
    ''' curAlchemy.QuerySqlBuffer.BulkTransfer and shared across these calls. After the last row,
    ''' the close method runs the table post-SQL and closes the connection.
    ''' </summary>
    Private Sub _FormatPeriod(ByRef xRsItem As csDtoRecordSetItem, ByRef Col As Short)
        Dim strFormat As String
        Dim strYear As String
        Dim strMonth As String

        Try

            ' if nothing in this value then dont bother doing anyhting
            If xRsItem.Value(Col - 1).ToString = "" Then
                Exit Sub
            End If
            ' if value is 0 then set it to the default NULL PERIOD 0000000 = 0000:000
            strFormat = xRsItem.Value(Col - 1).ToString
            If strFormat = "0" Then
                strFormat = "0000000"
            End If
            ' Period values are read as seven characters, with the first four as the year and the
            ' last three as the month. For example, "1234567" gives year "1234" and month "567".
            strYear = Left(strFormat, 4)
            strMonth = Right(strFormat, 3)

            ' Outputs is indexed by Col while the row values are indexed by Col - 1, so Col is a
            ' 1-based output position. strFormat is reused here to hold that output's format
            ' string instead of the value.
            strFormat = Me.Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Outputs.Item(Col).FormatIs
            ' Like with no wildcards needs a full match, so "IsPeriod:YY" does not match
            ' "IsPeriod:YYYY". The class [-., /\] matches exactly one separator character. If no
            ' pattern matches, the cell keeps its raw seven-character value.
            Select Case True

                Case strFormat Like "IsPeriod:YYYY[-., /\]MMM"
                    ' Len("IsPeriod:YYYY#") is 14, which is the position of the separator
                    ' character after the nine-character prefix and YYYY. For example, with
                    ' "IsPeriod:YYYY-MMM", "1234567" becomes "1234-567".
                    xRsItem.Value(Col - 1) = strYear & Mid(strFormat, Len("IsPeriod:YYYY#"), 1) & strMonth

                Case strFormat Like "IsPeriod:YYYY[-., /\]MM"
                    ' Two-digit month forms take the last two characters of the three-character
                    ' month, so "567" gives "67" and the result is "1234/67" for a "/" separator.
                    xRsItem.Value(Col - 1) = strYear & Mid(strFormat, Len("IsPeriod:YYYY#"), 1) & Right(strMonth, 2)

                Case strFormat Like "IsPeriod:MMM[-., /\]YYYY"
                    ' For month-first layouts the separator index is computed from the month token
                    ' length instead. "IsPeriod:MMM#" has length 13, which is the separator
                    ' position after MMM.
                    xRsItem.Value(Col - 1) = strMonth & Mid(strFormat, Len("IsPeriod:MMM#"), 1) & strYear

                Case strFormat Like "IsPeriod:MM[-., /\]YYYY"
                    xRsItem.Value(Col - 1) = Right(strMonth, 2) & Mid(strFormat, Len("IsPeriod:MM#"), 1) & strYear

                Case strFormat Like "IsPeriod:YYYYMMM"
                    xRsItem.Value(Col - 1) = strYear & strMonth

                Case strFormat Like "IsPeriod:YYYY"
                    xRsItem.Value(Col - 1) = strYear

                Case strFormat Like "IsPeriod:YY"
                    xRsItem.Value(Col - 1) = Right(strYear, 2)

                Case strFormat Like "IsPeriod:MMM"
                    xRsItem.Value(Col - 1) = strMonth

                Case strFormat Like "IsPeriod:MM"
                    xRsItem.Value(Col - 1) = Right(strMonth, 2)

                Case strFormat Like "IsPeriod:YY[-., /\]MMM"
                    xRsItem.Value(Col - 1) = Right(strYear, 2) & Mid(strFormat, Len("IsPeriod:YY#"), 1) & strMonth

                Case strFormat Like "IsPeriod:YY[-., /\]MM"
                    xRsItem.Value(Col - 1) = Right(strYear, 2) & Mid(strFormat, Len("IsPeriod:YY#"), 1) & Right(strMonth, 2)

                Case strFormat Like "IsPeriod:MMM[-., /\]YY"
                    xRsItem.Value(Col - 1) = strMonth & Mid(strFormat, Len("IsPeriod:MMM#"), 1) & Right(strYear, 2)

                Case strFormat Like "IsPeriod:MM[-., /\]YY"
                    xRsItem.Value(Col - 1) = Right(strMonth, 2) & Mid(strFormat, Len("IsPeriod:MM#"), 1) & Right(strYear, 2)

            End Select

        Catch

        End Try

    End Sub

#End Region

#Region " BulkTransfer Helper Methods "

    ''' <summary>
    ''' Runs TablePostSQL once after all rows are inserted, then closes the bulk transfer
    ''' connection. Returns True on success. Returns False, with a system error added to the
    ''' feedback list, when a statement other than a DROP TABLE fails or anything else throws.
    ''' </summary>
    Private Function _TransferDataRowsBuildTransferTableClose(ByRef xQueryFeedBackList As csDtoQueryFeedBackList) As Boolean

        Dim strSql As String = String.Empty
        Dim strContent As String = String.Empty
        Dim iC As Short
        Dim sqlList() As String
        Dim iI As Integer

        Try

            With Me.Alchemy.AlchemyBase

                ' get the close sql from the syntax buffer
                If .curAlchemy.QuerySqlBuffer.BulkTransfer.TablePostSQL <> "" Then
                    strSql = .curAlchemy.QuerySqlBuffer.BulkTransfer.TablePostSQL
                    ' Control tags are resolved before splitting, so tags can expand into text
                    ' that contains statement separators.
                    Me.Alchemy.AlchemyBase.AlchemyControlTagsResolveAll(strSql)
                    ' sqlList is reset to a single empty slot. The loop below reads the split
                    ' statements from index 1 up to the count left in iC.
                    ReDim sqlList(0)
                    sqlList(0) = ""
                    ' A GO line is appended so the final statement ends with the same separator as
                    ' the others.
                    Me.Alchemy.AlchemyBase.AlchemySqlSplitStatement(strSql & vbLf & "GO" & vbLf, sqlList, iC, True)

                    For iI = 1 To iC
                        strSql = sqlList(iI).Trim
                        If strSql <> "" Then
                            Try
                                Me.Engine.EngineBase.sql_IDbCommandExecute(.curAlchemy.QuerySqlBuffer.BulkTransfer.idbCommand, strSql)
                            Catch xERR As Exception
                                ' A failing statement containing DROP TABLE, in any letter case,
                                ' is skipped and execution continues. Any other failure closes the
                                ' connection and stops the remaining statements.
                                If InStr(strSql.ToUpper, "DROP TABLE") = 0 Then
                                    .curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
                                    xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message & vbLf & strSql)
                                    Return False
                                End If
                            End Try
                        End If
                    Next iI
                End If
                ' terminate a transaction
                .curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
                Return True

            End With

        Catch xERR As Exception

            ' strSql holds whatever statement was last being prepared, so the report shows where
            ' it stopped. Errors from closing the connection are ignored so the False result is
            ' always returned.
            xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message & vbLf & strSql)
            Try
                Me.Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
            Catch
            End Try
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Inserts the row at xRs.Item(0) into the transfer table. When FirstRow is set it first
    ''' reopens the connection, optionally generates DROP/CREATE/INSERT SQL from the column types,
    ''' runs the prepare SQL and compiles the insert template into TableInsertSQLList. Every call
    ''' then fills the {fvN} placeholders from the row and executes each compiled statement. Returns
    ''' False after reporting to the feedback list on any failure.
    ''' </summary>
    Private Function _TransferDataRowsBuildTransferTable(ByRef xRs As csDtoRecordSet, ByRef xQueryFeedBackList As csDtoQueryFeedBackList, _
                                                         ByVal FirstRow As Boolean) As Boolean

        Dim strSql As String = String.Empty
        Dim strCreateLine As String
        Dim strInsertFields As String
        Dim iI As Integer
        Dim jI As Integer
        Dim iC As Short
        Dim sqlList() As String
        Dim strVal As String = String.Empty
        Dim connEngine As csEngineConstants.LS_CONNECTION
        Dim conDetails As csConnectionDetails

        Try

            With Me.Alchemy.AlchemyBase

                If FirstRow Then

                    Try
                        ' Any connection left from an earlier transfer is closed first. Errors are
                        ' ignored so a connection that was never opened does not stop setup.
                        .curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
                    Catch
                    End Try

                    Try

                        Dim strServer As String
                        connEngine = csEngineConstants.LS_CONNECTION.IS_NONE

                        strServer = .curAlchemy.QuerySqlBuffer.BulkTransfer.TableConnection
                        Me.Alchemy.AlchemyBase.AlchemyControlTagsResolveAll(strServer)

                        ' A blank TableConnection falls back to the current connection: the pool's
                        ' active one when pooling is active, otherwise the listed connection at
                        ' AlchemyConnectionIndex. When TableConnection is given, connEngine stays
                        ' IS_NONE, so generated SQL takes the Case Else branches below (nvarchar,
                        ' datetime and {ts'...'} literals).
                        If Trim(strServer) = "" Then

                            connEngine = Me.Alchemy.AlchemyBase.AlchemyConnectionEngine

                            If Me.Alchemy.AlchemyBase.AlchemyConnectionPoolActive() Then

                                strServer = Me.Alchemy.AlchemyBase.AlchemyConnectionPoolActiveConnectionString("")
                                connEngine = Me.Alchemy.AlchemyBase.AlchemyConnectionPoolActiveEngine(Me.Alchemy.AlchemyBase.Engine.Connection.GetEngine(Me.Alchemy.AlchemyBase.AlchemyConnectionIndex))

                            Else

                                Me.Alchemy.AlchemyBase.Engine.Connection.ListFind("", Me.Alchemy.AlchemyBase.AlchemyConnectionIndex)
                                strServer = Me.Alchemy.AlchemyBase.Engine.Connection.ListConnectionString
                                connEngine = Me.Alchemy.AlchemyBase.Engine.Connection.ListEngine

                            End If

                        End If

                        ' Any failure while parsing or opening the connection is reported as an
                        ' invalid connection string and ends the transfer.
                        conDetails = New csConnectionDetails
                        conDetails.EngineType = connEngine
                        Me.Alchemy.AlchemyBase.Engine.EngineBase.ec.dbLib.sql_IdbConnectionStringComDeparse(conDetails, "", strServer, csEngineConstants.LS_CONNECTION.IS_NONE)
                        Me.Alchemy.AlchemyBase.Engine.EngineBase.ec.dbLib.sql_IDbConnectionOpen(conDetails)

                    Catch xERR As Exception
                        xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message & vbLf & "Connection string is invalid")
                        Return False
                    End Try

                    ' build a create table sql from this just returned record set
                    If .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQL.Trim = "" And .curAlchemy.QuerySqlBuffer.BulkTransfer.TableName.Trim <> "" Then

                        strCreateLine = ""
                        strInsertFields = ""
                        For iI = 0 To xRs.Columns.Item.Length - 1

                            If strCreateLine <> "" Then strCreateLine = strCreateLine & ","
                            If strInsertFields <> "" Then strInsertFields = strInsertFields & ","

                            ' Columns are named C1, C2, and so on by position, matching the {fv1},
                            ' {fv2} placeholders. For example, a 20-character string, a double and
                            ' a date on MSSQL give "C1 nvarchar(20), C2 double precision, C3
                            ' datetime" and "VALUES ( '{fv1}', {fv2}, '{fv3}')".
                            strCreateLine = strCreateLine & "C" & iI + 1 & " "
                            Select Case xRs.Columns.Item(iI).DataType

                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                                    Select Case connEngine
                                        Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                                            ' Lengths over 4000 use plain varchar. Shorter strings
                                            ' and periods use varchar2 on Oracle and nvarchar on
                                            ' other engines.
                                            If xRs.Columns.Item(iI).Length > 4000 Then
                                                strCreateLine = strCreateLine & " varchar(" & xRs.Columns.Item(iI).Length & ")" & vbLf
                                            Else
                                                strCreateLine = strCreateLine & " varchar2(" & xRs.Columns.Item(iI).Length & ")" & vbLf
                                            End If
                                        Case Else
                                            If xRs.Columns.Item(iI).Length > 4000 Then
                                                strCreateLine = strCreateLine & " varchar(" & xRs.Columns.Item(iI).Length & ")" & vbLf
                                            Else
                                                strCreateLine = strCreateLine & " nvarchar(" & xRs.Columns.Item(iI).Length & ")" & vbLf
                                            End If
                                    End Select
                                    ' String and period placeholders are wrapped in single quotes,
                                    ' so the value substituted later becomes a string literal.
                                    strInsertFields = strInsertFields & " '{fv" & iI + 1 & "}'"

                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                                    strCreateLine = strCreateLine & " double precision" & vbLf
                                    strInsertFields = strInsertFields & " {fv" & iI + 1 & "}"

                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                                    strCreateLine = strCreateLine & " int" & vbLf
                                    strInsertFields = strInsertFields & " {fv" & iI + 1 & "}"

                                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                                    Select Case connEngine
                                        Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                                            strCreateLine = strCreateLine & " date" & vbLf
                                        Case Else
                                            strCreateLine = strCreateLine & " datetime" & vbLf
                                    End Select
                                    ' The date literal form depends on the engine: quoted for
                                    ' MSSQL, wrapped in # for Access, and the ODBC {ts '...'}
                                    ' escape for all others.
                                    Select Case connEngine
                                        Case csEngineConstants.LS_CONNECTION.IS_MSSQL
                                            strInsertFields = strInsertFields & " '{fv" & iI + 1 & "}'"
                                        Case csEngineConstants.LS_CONNECTION.IS_ACCESS
                                            strInsertFields = strInsertFields & " #{fv" & iI + 1 & "}#"
                                        Case Else
                                            strInsertFields = strInsertFields & " {ts'{fv" & iI + 1 & "}'}"
                                    End Select

                                Case Else
                                    ' Any other type becomes a varchar of the column length with a
                                    ' quoted value.
                                    strCreateLine = strCreateLine & " varchar(" & xRs.Columns.Item(iI).Length & ")" & vbLf
                                    strInsertFields = strInsertFields & " '{fv" & iI + 1 & "}'"

                            End Select

                        Next iI

                        ' DROP and CREATE are put in front of any existing TablePrepareSQL, so
                        ' configured preparation runs after the table exists. A failing DROP is
                        ' ignored below, so a missing table does not stop the transfer.
                        strSql = "DROP TABLE " & .curAlchemy.QuerySqlBuffer.BulkTransfer.TableName & vbLf & "GO" & vbLf
                        strSql = strSql & "CREATE TABLE " & .curAlchemy.QuerySqlBuffer.BulkTransfer.TableName & _
                            " (" & strCreateLine & ")" & vbLf & "GO" & vbLf
                        .curAlchemy.QuerySqlBuffer.BulkTransfer.TablePrepareSQL = strSql & .curAlchemy.QuerySqlBuffer.BulkTransfer.TablePrepareSQL

                        strSql = "INSERT INTO " & .curAlchemy.QuerySqlBuffer.BulkTransfer.TableName & _
                            " VALUES (" & strInsertFields & ")" & vbLf
                        ' The generated template is stored back into TableInsertSQL. A later
                        ' FirstRow call on the same buffer therefore skips generation but still
                        ' runs the DROP/CREATE now held in TablePrepareSQL.
                        .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQL = strSql
                        strSql = ""

                    End If

                    If .curAlchemy.QuerySqlBuffer.BulkTransfer.TablePrepareSQL <> "" Then

                        strSql = .curAlchemy.QuerySqlBuffer.BulkTransfer.TablePrepareSQL
                        Me.Alchemy.AlchemyBase.AlchemyControlTagsResolveAll(strSql)
                        ReDim sqlList(0)
                        sqlList(0) = ""
                        Me.Alchemy.AlchemyBase.AlchemySqlSplitStatement(strSql & vbLf & "GO" & vbLf, sqlList, iC, True)
                        ' Prepare statements run in split order. As in the close method, only
                        ' failures of statements without DROP TABLE abort.
                        For iI = 1 To iC
                            strSql = sqlList(iI).Trim
                            If strSql <> "" Then

                                Try
                                    Me.Alchemy.AlchemyBase.Engine.EngineBase.sql_IDbCommandExecute(.curAlchemy.QuerySqlBuffer.BulkTransfer.idbCommand, strSql)
                                Catch xERR As Exception
                                    If InStr(strSql.ToUpper, "DROP TABLE") = 0 Then
                                        .curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
                                        xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message & vbLf & strSql)
                                        Return False
                                    End If
                                End Try

                            End If
                        Next iI

                    End If

                    ' compile the insert sql
                    strSql = .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQL & vbLf & "GO" & vbLf
                    Me.Alchemy.AlchemyBase.AlchemyControlTagsResolveAll(strSql)
                    ' The insert template is resolved and split once, on the first row. Every
                    ' later row reuses TableInsertSQLList, so the per-row work is only placeholder
                    ' substitution.
                    Me.Alchemy.AlchemyBase.AlchemySqlSplitStatement(strSql, .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQLList, .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQLListCount, True)

                End If

                ' now put data in the table
                For iI = 1 To .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQLListCount

                    If .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQLList(iI).Trim <> String.Empty Then

                        strSql = .curAlchemy.QuerySqlBuffer.BulkTransfer.TableInsertSQLList(iI).Trim

                        ' build out the insert sql with data
                        For jI = 0 To xRs.Item(0).Value.Length - 1

                            If xRs.Columns.Item(jI).IsNumeric Then
                                strVal = xRs.Item(0).Value(jI).ToString
                                ' Decimal commas become points so the literal parses as SQL, for
                                ' example "12,5" becomes "12.5". An empty numeric value becomes 0
                                ' so the unquoted placeholder still forms a valid literal.
                                If InStr(strVal, ",", CompareMethod.Binary) <> 0 Then
                                    strVal = Replace(strVal, ",", ".")
                                End If
                                If strVal = "" Then strVal = "0"
                            Else
                                Select Case xRs.Columns.Item(jI).DataType
                                    Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                                        ' Dates are written as yyyy-MM-dd, and date-times as
                                        ' yyyy-MM-dd HH:mm:ss, to fit inside the quoted, #-wrapped
                                        ' or {ts} forms built above.
                                        strVal = Format(xRs.Item(0).Value(jI), "yyyy-MM-dd")
                                    Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                                        strVal = Format(xRs.Item(0).Value(jI), "yyyy-MM-dd HH:mm:ss")
                                    Case Else
                                        strVal = xRs.Item(0).Value(jI)
                                        ' Only values that contain a single quote are passed
                                        ' through AlchemyQuote before being put between the
                                        ' template's quotes.
                                        If InStr(strVal, "'") <> 0 Then strVal = Me.Alchemy.AlchemyBase.AlchemyQuote(strVal, False)
                                End Select
                            End If

                            ' The closing brace is part of the search text, so replacing {fv1}
                            ' leaves {fv10} and {fv11} untouched.
                            strSql = strSql.Replace("{fv" & jI + 1 & "}", strVal)

                        Next jI

                        ' execute the insert sql 
                        Try
                            ' On failure the filled statement is reported, the connection is
                            ' closed and False is returned. Remaining statements for this row are
                            ' not run.
                            Me.Alchemy.AlchemyBase.Engine.EngineBase.sql_IDbCommandExecute(.curAlchemy.QuerySqlBuffer.BulkTransfer.idbCommand, strSql)
                        Catch xERR As Exception
                            xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message & vbLf & strSql)
                            .curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
                            Return False
                        End Try

                    End If

                Next iI

                ' ready for another dataset
                xRs._Count = 0
                ' Clearing the count and items empties the record set, so each call handles just
                ' one row and the next fetched row is again at Item(0).
                xRs.Item = Nothing
                Return True

            End With

        Catch xERR As Exception

            ' Unexpected errors are reported with the last statement text. The connection close is
            ' attempted with its errors ignored.
            xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message & vbLf & strSql)
            Try
                Me.Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.BulkTransfer.iDbCon.Close()
            Catch
            End Try
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Appends the row at xRs.Item(0) to the output text file. On the first row it opens the writer
    ''' on OutputFilename with append set to False, so an existing file is overwritten, using the
    ''' encoding in BulkTransfer.enc. The writer stays in BulkTransfer.fw for later calls and is not
    ''' closed here.
    ''' </summary>
    Private Function _TransferDataRowsBuildTransferFile(ByRef xRs As csDtoRecordSet, ByRef xQueryFeedBackList As csDtoQueryFeedBackList, _
                                                        ByVal FirstRow As Boolean) As Boolean

        Dim iI As Integer

        Try

            With Me.Alchemy.AlchemyBase

                ' when we need to output the text file as it comes back!
                If FirstRow Then
                    .curAlchemy.QuerySqlBuffer.BulkTransfer.fw = My.Computer.FileSystem.OpenTextFileWriter(.curAlchemy.QuerySqlBuffer.BulkTransfer.OutputFilename, False, .curAlchemy.QuerySqlBuffer.BulkTransfer.enc)
                End If

                ' builld the content
                For iI = 0 To xRs.Item(0).Value.Length - 1

                    ' this is write out the records to the file
                    If iI = xRs.Item(0).Value.Length - 1 Then
                        .curAlchemy.QuerySqlBuffer.BulkTransfer.fw.WriteLine((xRs.Item(0).Value(iI)))
                    Else
                        .curAlchemy.QuerySqlBuffer.BulkTransfer.fw.Write(xRs.Item(0).Value(iI))
                        .curAlchemy.QuerySqlBuffer.BulkTransfer.fw.Write(.curAlchemy.QuerySqlBuffer.BulkTransfer.Delimiter)
                    End If

                Next iI

                ' ready for another dataset
                xRs._Count = 0
                ' As in the table transfer, the record set is emptied so the next row arrives at
                ' Item(0).
                xRs.Item = Nothing

                Return True

            End With

        Catch xERR As Exception
            ' Errors are reported without closing the writer, which stays open in BulkTransfer.fw.
            xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "  " & xERR.Message)
            Return False
        End Try

    End Function

#End Region

End Class

#End Region

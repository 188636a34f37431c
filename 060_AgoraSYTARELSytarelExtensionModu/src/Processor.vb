' Balances worksheet values into a budget table by building SQL text and running it through
' oAgora.Fenteno on the shared connection. BalanceByWorksheetConsolidated creates two temporary
' tables and opens a transaction. For each worksheet of Wb it computes the current budget
' balances, then writes into a new-records table the rows needed to move those balances to the
' worksheet values. It flushes the non-zero rows into the budget table and calls Cleardown to
' regroup that table when it already held rows for the version. The builders share state through
' fields, so VirtualWorksheetTable, the table names and the column counts must hold values before
' the per-worksheet calls run. Most interface overrides return fixed values or do nothing, while
' Persist and Restore delegate to the budget table handler.
Imports System.Xml
Imports Agora.Engine.csEngineConstants

''' <summary>
''' The SQL steps all run on Connection.Object, so temporary tables, budget table changes and
''' transactions share one connection.
''' </summary>
Public Class Processor
    Inherits SytarelExtensionModuleBase

#Region "Private Variables"



    ''' <summary>
    ''' Wb supplies the worksheets looped over, the file Guid and FileStatusGuid written into new
    ''' rows, and the budget whose Version is stamped on balance-only rows and used in the row
    ''' count.
    ''' </summary>
    Private Wb As VbmBudgetFileItemHelperWorkbook


    ''' <summary>
    ''' Written as LastUpdatedUserName on every row the three balancing builders insert into the
    ''' new-records table.
    ''' </summary>
    Private UserName As String
    ''' <summary>
    ''' The workbook table is only read, through VirtualWorksheetTable. The balances and new-records
    ''' tables are created and dropped by TemporaryTablesCreate and TemporaryTablesRemove. The
    ''' cleardown table exists only inside Cleardown.
    ''' </summary>
    Private TemporaryTableNameWorkbook As String
    Private TemporaryTableNameBalances As String
    Private TemporaryTableNameNewRecords As String
    Private TemporaryTableNameCleardown As String

    Private IsInitialised As Boolean

    ''' <summary>
    ''' Balances are read from this table, new rows are flushed into it, and Cleardown empties and
    ''' refills it.
    ''' </summary>
    Private BudgetTableName As String
    ''' <summary>
    ''' The three counts set how many numbered columns each builder emits. For example, CountAmount
    ''' 3 yields Amount1, Amount2 and Amount3. The join conditions and the flush filter name
    ''' AccountCode1 to AccountCode5 and Amount1 to Amount5 directly, so those columns must exist
    ''' whatever the counts are.
    ''' </summary>
    Private CountAccountCode As Integer
    Private CountAnalysisCode As Integer
    Private CountAmount As Integer
    ''' <summary>
    ''' Holds a parenthesised derived table selecting the workbook temporary table's rows for the
    ''' current file Guid and worksheet. It is rebuilt at the top of each worksheet iteration and
    ''' spliced as table text into FROM and NOT EXISTS clauses.
    ''' </summary>
    Private VirtualWorksheetTable As String
#End Region

#Region " Methods "

    Public Sub New()

    End Sub

    Public Overrides Sub Initialise()
    End Sub
#End Region

#Region " Interface Method and Properties "

    ''' <summary>
    ''' Returns every mandatory field name as an empty string.
    ''' </summary>
    Public Overrides Function DataSendMandatoryDataGet() As SytarelExtensionModuleDataSendMandatoryData
        Dim DataSendMandatoryData As New SytarelExtensionModuleDataSendMandatoryData

        DataSendMandatoryData.HeaderFieldName = ""
        DataSendMandatoryData.LastFieldName = ""
        DataSendMandatoryData.WorkbookIdFieldName = ""
        DataSendMandatoryData.WorksheetIdFieldName = ""
        Return DataSendMandatoryData
    End Function


    ''' <summary>
    ''' Rejects every definition name, and leaves the ByRef DefinitionName unchanged.
    ''' </summary>
    Public Overrides Function IsDataSendDefinitionAllowed(ByRef DefinitionName As String) As Boolean

        Return False
    End Function

    ''' <summary>
    ''' Reports version 0 and marks the detail as already initialised.
    ''' </summary>
    Public Overrides Function ProfileDetailGet() As SytarelExtensionModuleProfileDetail
        Dim ProfileDetail As New SytarelExtensionModuleProfileDetail

        ProfileDetail.Version = 0
        ProfileDetail.IsInitialised = True

        Return ProfileDetail
    End Function


    ''' <summary>
    ''' Returns an empty message for every profile, detail and index.
    ''' </summary>
    Public Overrides Function ValidateProfileDetailItem(ByVal CurrentProfile As VbmProfileItem, ByVal CurrentDetail As SytarelExtensionModuleProfileDetail, ByVal Index As Integer) As String
        Return ""
    End Function


    Public Overrides Sub ProfileDetailItemRefresh(ByVal CurrentProfile As VbmProfileItem, ByRef CurrentDetail As SytarelExtensionModuleProfileDetail)
        'Nothing to do
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty list, unlike AdjustmentWorkbookCommandsGet, so callers
    ''' must test for Nothing before iterating.
    ''' </summary>
    Public Overrides Function ProfileActionsGet() As System.Collections.Generic.List(Of Agora.Console.Command)
        Return Nothing
    End Function


    ''' <summary>
    ''' Always reports the ledger as unchanged.
    ''' </summary>
    Public Overrides Function IsProfileLedgerChanged(ByVal OriginalDetail As SytarelExtensionModuleProfileDetail, ByVal CurrentDetail As SytarelExtensionModuleProfileDetail) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Deletes nothing and returns False for any workbook and profile.
    ''' </summary>
    Public Overrides Function DeleteWorkbookLedgerData(ByVal WorkbookGuid As String, ByVal Profile As VbmProfileItem, ByVal FentenoProfileDetailEditItem As SytarelExtensionModuleProfileDetail, ByVal IsPreserveData As Boolean) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Deletes nothing and returns False for any Guid.
    ''' </summary>
    Public Overrides Function DeleteWorkbook(ByVal WorkbookGuid As String) As Boolean
        Return False
    End Function


    ''' <summary>
    ''' With no Return statement the function ends with the Boolean default, so it returns False.
    ''' </summary>
    Public Overrides Function DeleteLedgerData(ByVal Profile As VbmProfileItem, ByVal FentenoProfileDetailEditItem As SytarelExtensionModuleProfileDetail) As Boolean
    End Function
#End Region

#Region " Private Methods "
#Region " Setup methods "
    ''' <summary>
    ''' Gets the engine's create script for the named table and, for dBase, strips the primary key
    ''' clause. Any other engine, or a dBase script lacking either marker, logs a warning and
    ''' returns an empty string. Callers then pass that empty string to ConnectionExecute as the
    ''' statement.
    ''' </summary>
    Private Function GetCreateTableScriptForTemporaryTable(ByVal TemporaryTableName As String) As String

        Dim CreateTableScript As String = Connection.Database.GetCreateTableScriptForTemporaryTable(TemporaryTableName)
        Dim PosStart As Integer
        Dim PosEnd As Integer

        ' Only the dBase case can return a script. When a marker is missing, its inner Ifs fall
        ' out of the Select and reach the warning after it.
        Select Case oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine
            Case LS_CONNECTION.IS_DBASE
                PosStart = CreateTableScript.ToUpper.IndexOf("PRIMARY KEY")
                If PosStart <> -1 Then
                    ' Both searches run on the upper-cased script, so the markers match in any
                    ' letter case. Remove then cuts the original text at the same positions.
                    PosEnd = CreateTableScript.ToUpper.IndexOf("TAG SYTAREL,")
                    If PosEnd <> -1 Then
                        ' Cuts from the start of "PRIMARY KEY" through the end of "TAG SYTAREL,",
                        ' whose length is 12, so the temporary table gets no primary key clause.
                        ' For example, PosStart 40 and PosEnd 100 remove 72 characters.
                        Return CreateTableScript.Remove(PosStart, ((PosEnd + "TAG SYTAREL,".Length) - PosStart))
                    End If
                End If

            Case Else
                oAgora.Debug.Warning("Unhandled database type", oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine.ToString)
                Return ""

        End Select

        oAgora.Debug.Warning("Error mutating create table script")
        Return ""
    End Function

    ''' <summary>
    ''' Creates the balances table, then the new-records table, stopping at the first failed
    ''' statement. BalanceByWorksheetConsolidated calls it once, before its loop and before its
    ''' transaction begins.
    ''' </summary>
    Private Function TemporaryTablesCreate() As Boolean
        Dim CreateTableScriptBalances As String = GetCreateTableScriptForTemporaryTable(TemporaryTableNameBalances)

        If oAgora.Fenteno.ConnectionExecute(Connection.Object, CreateTableScriptBalances) = False Then
            Return False
        End If

        Dim CreateTableScriptNewRecords As String = GetCreateTableScriptForTemporaryTable(TemporaryTableNameNewRecords)

        If oAgora.Fenteno.ConnectionExecute(Connection.Object, CreateTableScriptNewRecords) = False Then
            Return False
        End If

        Return True
    End Function

    Private Function TemporaryTablesRemove() As Boolean

        ' Drops the two tables in creation order and returns False at the first failed DROP. If
        ' the balances drop fails, the new-records table is not attempted.
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, "DROP TABLE " & TemporaryTableNameBalances) = False Then
            Return False
        End If
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, "DROP TABLE " & TemporaryTableNameNewRecords) = False Then
            Return False
        End If

        Return True
    End Function

    Private Function TemporaryTableBalancesClear() As Boolean

        ' Empties the balances table so each worksheet's balances start fresh.
        ' BalanceByWorksheetConsolidated calls it before computing balances for every worksheet.
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, "DELETE FROM " & TemporaryTableNameBalances) = False Then
            oAgora.Debug.Warning("Couldn't clear balances table", TemporaryTableNameBalances)
            Return False
        Else
            oAgora.Fenteno.ConnectionFix(Connection.Object)
            Return True
        End If
    End Function

    Private Function BudgetTableClear() As Boolean

        ' Deletes every row of the budget table. Cleardown calls it only after the grouped copy
        ' exists in the cleardown table, so the rows can be written back.
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, "DELETE FROM " & BudgetTableName) = False Then
            oAgora.Debug.Warning("Couldn't clear budget table", BudgetTableName)
            Return False
        Else
            oAgora.Fenteno.ConnectionFix(Connection.Object)
            Return True
        End If
    End Function

    Private Function UpdateNewRecordsTable() As Boolean
        Dim ErrorData As Exception
        Dim Sql As New System.Text.StringBuilder

        ' Numbers the new-records rows with the engine's record number, RECNO on dBase and ROWNUM
        ' on Oracle, replacing the 0 each builder wrote into LineNumber. Other engines skip the
        ' update and return True, so their rows keep LineNumber 0.
        Select Case oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine
            Case LS_CONNECTION.IS_DBASE
                Sql.Append("UPDATE " & TemporaryTableNameNewRecords & vbCrLf)
                Sql.Append("SET LineNumber=RECNO()")

            Case LS_CONNECTION.IS_ORACLE
                Sql.Append("UPDATE " & TemporaryTableNameNewRecords & vbCrLf)
                Sql.Append("SET LineNumber=ROWNUM")

            Case Else
                Return True
        End Select

        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, Sql.ToString, ErrorData) = False Then
            oAgora.Debug.Warning("Couldn't Update New Records Table", Sql.ToString)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Consolidates the budget table. It builds a grouped copy in the cleardown table, empties the
    ''' budget table, copies the grouped rows back and drops the cleardown table. Commit or rollback
    ''' happens only when ConnectionBeginTransaction returned True. Any failed step or exception
    ''' jumps to Exit_Bad, which rolls back and returns False.
    ''' </summary>
    Private Function Cleardown() As Boolean
        Dim IsTransaction As Boolean

        IsTransaction = oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            'Call cleardown temp table create method
            If CleardownCreateTemporaryTable() = False Then
                GoTo Exit_Bad
            End If

            'Truncate Budget Table
            If BudgetTableClear() = False Then
                GoTo Exit_Bad
            End If

            Dim ErrorData As Exception
            Dim Sql As New System.Text.StringBuilder


            ' SELECT * with no column list relies on the cleardown table's columns being in the
            ' budget table's column order.
            Sql.Append("INSERT INTO " & BudgetTableName & vbCrLf)
            Sql.Append("SELECT *" & vbCrLf)
            Sql.Append(" FROM " & Me.TemporaryTableNameCleardown & vbCrLf)

            ErrorData = Nothing
            If oAgora.Fenteno.ConnectionExecute(Connection.Object, Sql.ToString, ErrorData) = False Then
                oNeedle.Debug.Diagnostic(ErrorData.ToString)
                GoTo Exit_Bad
            End If

            ' A failed drop is treated like a failed copy and sends control to the rollback.
            If oAgora.Fenteno.ConnectionExecute(Connection.Object, "DROP TABLE " & TemporaryTableNameCleardown) = False Then
                GoTo Exit_Bad
            End If


        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.ToString)
            GoTo Exit_Bad

        End Try

        If IsTransaction = True Then
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
        End If

        Return True

' Reached only by GoTo, since the success path returns True above it.
Exit_Bad:
        If IsTransaction = True Then
            oAgora.Fenteno.ConnectionRollback(Connection.Object)
        End If


        Return False
    End Function

    ''' <summary>
    ''' Creates the cleardown table and fills it from the budget table with INSERT ... SELECT.
    ''' </summary>
    Private Function CleardownCreateTemporaryTable() As Boolean

        'create temp table
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, GetCreateTableScriptForTemporaryTable(TemporaryTableNameCleardown)) = False Then
            Return False
        End If


        'Insert records into temp table 
        Dim ErrorData As Exception
        Dim Sql As System.Text.StringBuilder
        Dim SqlSub As System.Text.StringBuilder
        Dim SqlFull As System.Text.StringBuilder


        Sql = New System.Text.StringBuilder
        SqlSub = New System.Text.StringBuilder

        'Build String For Amount

        Sql.Append("BudgetVersion ,")
        ' With CountAccountCode 2 this yields "BudgetVersion ,AccountCode1, AccountCode2, Period,
        ' WorkbookGuid, WorksheetCodeName, LineNumber, ". The trailing comma lets the next column
        ' follow directly in both uses.
        For i As Integer = 1 To CountAccountCode
            Sql.Append("AccountCode" & i.ToString & ", ")
        Next
        Sql.Append("Period, ")
        Sql.Append("WorkbookGuid, ")
        Sql.Append("WorksheetCodeName, ")
        ' LineNumber is in the grouping key, so rows that differ only in LineNumber stay separate
        ' rather than being summed together.
        Sql.Append("LineNumber, ")

        SqlSub.Append("SELECT " & Sql.ToString)


        ' Each amount becomes SUM(AmountN) AS AmountN, keeping the column name. For example, two
        ' rows sharing every grouped column, with Amount1 100 and -30, become one row with Amount1
        ' 70.
        Dim LineSub As String = "SUM({amt}) AS {amt}, "

        ' Every amount column is summed. The columns in Sql start the grouping key.
        For i As Integer = 1 To CountAmount
            SqlSub.Append(Replace(LineSub, "{amt}", "Amount" & i.ToString))
        Next

        ' Here the analysis codes follow the amounts, matching the budget column order. In the
        ' GROUP BY they come after the key columns instead.
        For i As Integer = 1 To CountAnalysisCode
            SqlSub.Append("AnalysisCode" & i.ToString & ", ")
        Next


        SqlSub.Append("WorkbookStatusGuid, ")
        SqlSub.Append("LastUpdatedUserName, ")
        ' LastUpdatedDateTime is a literal of the current time rather than a grouped column, so
        ' every consolidated row gets the same timestamp.
        SqlSub.Append(ValueFormatForSql(Now) & " AS LastUpdatedDateTime")


        SqlFull = New System.Text.StringBuilder

        SqlFull.Append("INSERT INTO " & TemporaryTableNameCleardown & vbCrLf)
        SqlFull.Append(SqlSub.ToString & vbCrLf)
        SqlFull.Append("FROM " & BudgetTableName & vbCrLf)
        ' The GROUP BY reuses the column list from the start of the SELECT and adds the other
        ' selected columns that are not summed.
        Dim GroupBy As New System.Text.StringBuilder(Sql.ToString)
        For i As Integer = 1 To CountAnalysisCode
            GroupBy.Append("AnalysisCode" & i.ToString & ", ")
        Next
        GroupBy.Append("WorkbookStatusGuid, LastUpdatedUserName")
        SqlFull.Append("GROUP BY " & GroupBy.ToString)


        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, SqlFull.ToString, ErrorData) = False Then
            oNeedle.Debug.Diagnostic(ErrorData.ToString)
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' Accepts the info-file step without collecting anything and reports success.
    ''' </summary>
    Public Overrides Function PostTransferProcessingInfoFileCollect(ByRef GEMInfoFileDetail As System.Collections.Generic.List(Of Integer), ByVal TemporaryTableName As String, ByVal WorkbookCurrent As VbmBudgetFileItemHelperWorkbook, ByVal UserName As String, ByVal Profile As VbmProfileItem, ByVal ProfileItems As SytarelExtensionModuleProfileDetail, ByVal Budget As VbmBudgetItem, ByVal WorksheetCodeName As String) As Boolean
        Return True
    End Function
    Public Overrides Function PostTransferProcessingStart(ByVal TemporaryTableName As String, ByVal WorkbookCurrent As VbmBudgetFileItemHelperWorkbook, ByVal UserName As String, ByVal Profile As VbmProfileItem, ByVal ProfileItems As SytarelExtensionModuleProfileDetail, ByVal Budget As VbmBudgetItem, ByVal Values As System.Collections.ArrayList) As Boolean
        ' Logs a warning and returns False for any input.
        oAgora.Debug.Warning("Generic processing is not currently supported")
        Return False
    End Function

    Public Overrides Function DeleteLedgerData(ByVal WorkbookGuids As List(Of String)) As Boolean
        ' The list overload of DeleteLedgerData likewise logs a warning and returns False.
        oAgora.Debug.Warning("Generic processing is not currently supported")
        Return False
    End Function

    ''' <summary>
    ''' For each worksheet the steps run in this order: clear balances, compute balances, write
    ''' differences for matching keys, add worksheet-only rows, add balance-only reversals, then
    ''' flush. Each later step reads the balances table and VirtualWorksheetTable set earlier in the
    ''' same iteration.
    ''' </summary>
    Private Function BalanceByWorksheetConsolidated() As Boolean
        Dim IsTransaction As Boolean
        Dim WorksheetCodeName As String

        Try
            'create temp tables
            If TemporaryTablesCreate() = False Then
                ' Failure here returns before any transaction starts, so there is nothing to roll
                ' back.
                Return False
            End If


            ' Commit and rollback below run only when this returned True.
            IsTransaction = oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            For wsi As Integer = 0 To Wb.Workbook.Worksheets.Count - 1

                'set worksheet name
                WorksheetCodeName = Wb.Workbook.Worksheets(wsi).CodeName

                ' For example, file Guid G and worksheet S give text selecting the workbook
                ' table's rows WHERE WorkbookGuid = G AND WorksheetCodeName = S, with both values
                ' formatted by ValueFormatForSql.
                VirtualWorksheetTable = "(SELECT * FROM " & TemporaryTableNameWorkbook & " WHERE WorkbookGuid = " & ValueFormatForSql(Wb.File.Guid) & " AND WorksheetCodeName = " & ValueFormatForSql(WorksheetCodeName) & " )"

                'Cleardown TT
                If TemporaryTableBalancesClear() = False Then
                    GoTo Exit_Bad
                End If

                If Me.CreateBalancesForBalanceByWorksheetConsolidated(WorksheetCodeName) = False Then
                    GoTo Exit_Bad
                End If

                ' Traced for one key: a budget Amount1 total of 100 against a worksheet Amount1 of
                ' 150 gives a difference row of 50. A worksheet row with no balance is copied as
                ' is, and a balance of 80 with no worksheet row gives -80. After the flush the
                ' budget sums are 150 and 0.
                If Me.CreateNewRecordsWithDifferentAmountsForBalanceByWorksheetConsolidated(WorksheetCodeName) = False Then
                    GoTo Exit_Bad
                End If

                'New Records For Worksheet Values Without Balances
                If Me.UpdateNewRecordsWithUniqueWorkbookRecordsForBalanceByWorksheetConsolidated(WorksheetCodeName) = False Then
                    GoTo Exit_Bad
                End If

                'New Records For Balances Without Values In Worksheet
                If Me.UpdateNewRecordsWithUniqueBalanceRecordsForBalanceByWorksheetConsolidated(WorksheetCodeName) = False Then
                    GoTo Exit_Bad
                End If

                If Me.FlushNewRecordsToBudgetTableForBalanceByWorksheetConsolidated(WorksheetCodeName) = False Then
                    GoTo Exit_Bad
                End If
            Next

            If IsTransaction = True Then
                oAgora.Fenteno.ConnectionFix(Connection.Object)
            End If

            If IsTransaction = True Then
                oAgora.Fenteno.ConnectionCommit(Connection.Object)
            End If

            TemporaryTablesRemove()

            Return True

        Catch ex As Exception
            ' The exception is logged and execution continues past End Try into Exit_Bad, so it
            ' rolls back and drops the tables like any failed step.
            oAgora.Debug.Warning(ex.Message)

        End Try


' Reached by GoTo from a failed step or by falling through from the Catch; the success path
' returns before it.
Exit_Bad:
        If IsTransaction = True Then
            oAgora.Fenteno.ConnectionRollback(Connection.Object)
        End If

        TemporaryTablesRemove()

        Return False

    End Function


    ''' <summary>
    ''' Fills the balances table with one row per distinct key among the budget rows for the current
    ''' file Guid and worksheet. The key is the account codes, Period, WorkbookGuid,
    ''' WorksheetCodeName and analysis codes. Each amount is a correlated subquery summing that
    ''' amount over the budget rows that match the key.
    ''' </summary>
    Private Function CreateBalancesForBalanceByWorksheetConsolidated(ByVal WorksheetCodeName As String) As Boolean

        Dim Sql As System.Text.StringBuilder
        Dim SqlSub As System.Text.StringBuilder
        Dim SqlSubWhere As System.Text.StringBuilder
        Dim LineSub As String
        Dim SubQuerySql As System.Text.StringBuilder
        Dim ErrorData As Exception

        'Create sub where join string.
        SqlSubWhere = New System.Text.StringBuilder
        ' The correlated match uses AccountCode1 to AccountCode5, Period, WorkbookGuid and
        ' WorksheetCodeName but not the analysis codes. The sum therefore covers every
        ' analysis-code combination for that account and period.
        SqlSubWhere.Append("WHERE A.AccountCode1 = Z.AccountCode1" & vbCrLf)
        SqlSubWhere.Append("  AND A.AccountCode2 = Z.AccountCode2" & vbCrLf)
        SqlSubWhere.Append("  AND A.AccountCode3 = Z.AccountCode3" & vbCrLf)
        SqlSubWhere.Append("  AND A.AccountCode4 = Z.AccountCode4" & vbCrLf)
        SqlSubWhere.Append("  AND A.AccountCode5 = Z.AccountCode5" & vbCrLf)
        SqlSubWhere.Append("  AND A.Period = Z.Period" & vbCrLf)
        SqlSubWhere.Append("  AND A.WorkbookGuid = Z.WorkbookGuid" & vbCrLf)
        SqlSubWhere.Append("  AND A.WorksheetCodeName = Z.WorksheetCodeName" & vbCrLf)


        'Build String For Amount
        LineSub = "(SELECT SUM({amt}) FROM " & Me.BudgetTableName & " Z " & SqlSubWhere.ToString & ") AS {amt}"


        'Build string for subquery
        Sql = New System.Text.StringBuilder
        ' DISTINCT collapses budget rows sharing a key, so each key gets one balances row however
        ' many budget rows contributed.
        Sql.Append("SELECT DISTINCT ")
        For i As Integer = 1 To CountAccountCode
            Sql.Append("AccountCode" & i.ToString & ", ")
        Next
        Sql.Append("Period, ")
        Sql.Append("WorkbookGuid, ")
        Sql.Append("WorksheetCodeName, ")
        For i As Integer = 1 To CountAnalysisCode
            Sql.Append("AnalysisCode" & i.ToString)
            If i = CountAnalysisCode Then
            Else
                Sql.Append(", ")
            End If
        Next

        Sql.Append(vbCrLf)
        Sql.Append("FROM " & Me.BudgetTableName & " M" & vbCrLf)
        Sql.Append("WHERE WorkbookGuid=" & ValueFormatForSql(Wb.File.Guid) & vbCrLf)
        Sql.Append("  AND WorksheetCodeName=" & ValueFormatForSql(WorksheetCodeName))

        ' The select order is Period, WorkbookGuid, WorksheetCodeName, account codes, analysis
        ' codes, then amounts. The INSERT has no column list, so the balances table's columns must
        ' be in this order.
        SubQuerySql = New System.Text.StringBuilder
        SubQuerySql.Append("A.Period, ")
        SubQuerySql.Append("A.WorkbookGuid, ")
        SubQuerySql.Append("A.WorksheetCodeName, ")
        For i As Integer = 1 To CountAccountCode
            SubQuerySql.Append("A.AccountCode" & i.ToString & ", ")
        Next
        For i As Integer = 1 To CountAnalysisCode
            SubQuerySql.Append("A.AnalysisCode" & i.ToString & ", ")
        Next

        For i As Integer = 1 To CountAmount
            SubQuerySql.Append(Replace(LineSub, "{amt}", "Amount" & i.ToString))
            ' The last amount gets no trailing comma because the FROM clause follows.
            If i = CountAmount Then
            Else
                SubQuerySql.Append(", ")
            End If
            SubQuerySql.Append(vbCrLf)
        Next

        SqlSub = New System.Text.StringBuilder
        SqlSub.Append("INSERT INTO " & Me.TemporaryTableNameBalances & vbCrLf)
        SqlSub.Append("    SELECT " & SubQuerySql.ToString)
        SqlSub.Append("    FROM   (" & Sql.ToString & ") A " & vbCrLf)


        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, SqlSub.ToString, ErrorData) = False Then
            oNeedle.Debug.Diagnostic(ErrorData.ToString)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Inserts one new-records row per pair of balances row and worksheet row with equal account
    ''' codes 1 to 5, Period, WorkbookGuid and WorksheetCodeName. Each amount is set to worksheet
    ''' minus balance. For example, a worksheet Amount1 of 150 against a balance of 100 writes 50,
    ''' which brings the budget total to 150 once added.
    ''' </summary>
    Private Function CreateNewRecordsWithDifferentAmountsForBalanceByWorksheetConsolidated(ByVal WorksheetCodeName As String) As Boolean

        Dim SelectSql As System.Text.StringBuilder
        Dim Sql As System.Text.StringBuilder
        Dim LineSub As String
        Dim ErrorData As Exception

        'Generate select Statement
        SelectSql = New System.Text.StringBuilder
        ' BudgetVersion and the analysis codes come from the worksheet row B, and the account
        ' codes and Period from the balance A. WorkbookGuid, WorksheetCodeName, status, user and
        ' time are literals from this run.
        SelectSql.Append("    SELECT B.BudgetVersion ,")
        For i As Integer = 1 To CountAccountCode
            SelectSql.Append("A.AccountCode" & i.ToString & ", ")
        Next
        SelectSql.Append("A.Period, ")
        SelectSql.Append(ValueFormatForSql(Wb.File.Guid) & " AS WorkbookGuid, ")
        SelectSql.Append(ValueFormatForSql(WorksheetCodeName) & " AS WorksheetCodeName, ")
        ' LineNumber starts at 0 in all three builders. UpdateNewRecordsTable renumbers it before
        ' the flush on dBase and Oracle.
        SelectSql.Append("0 AS LineNumber, ")

        'Build String For Amount
        LineSub = "(B.{amt}-A.{amt}) AS {amt}, "


        For i As Integer = 1 To CountAmount
            SelectSql.Append(Replace(LineSub, "{amt}", "Amount" & i.ToString))

        Next

        'Continue to build string for select statement
        For i As Integer = 1 To CountAnalysisCode
            SelectSql.Append("B.AnalysisCode" & i.ToString & ", ")
        Next
        SelectSql.Append(ValueFormatForSql(Me.Wb.File.FileStatusGuid) & " AS WorkbookStatusGuid, ")
        SelectSql.Append(ValueFormatForSql(Me.UserName) & " AS LastUpdatedUserName, ")
        SelectSql.Append(ValueFormatForSql(Now) & " AS LastUpdatedDateTime")


        'Build string for insertion into new records table
        Sql = New System.Text.StringBuilder
        ' The new-records inserts have no column list, so all three builders emit the same column
        ' order. The flush relies on that order too when it copies with SELECT *.
        Sql.Append("INSERT INTO " & TemporaryTableNameNewRecords & vbCrLf)
        Sql.Append(SelectSql.ToString & vbCrLf)
        Sql.Append("    FROM " & Me.TemporaryTableNameBalances & " A, " & Me.VirtualWorksheetTable & " B " & vbCrLf)
        Sql.Append("    WHERE A.AccountCode1 = B.AccountCode1" & vbCrLf)
        Sql.Append("      AND A.AccountCode2 = B.AccountCode2" & vbCrLf)
        Sql.Append("      AND A.AccountCode3 = B.AccountCode3" & vbCrLf)
        Sql.Append("      AND A.AccountCode4 = B.AccountCode4" & vbCrLf)
        Sql.Append("      AND A.AccountCode5 = B.AccountCode5" & vbCrLf)
        Sql.Append("      AND A.Period = B.Period")
        Sql.Append("      AND A.WorkbookGuid = B.WorkbookGuid" & vbCrLf)
        Sql.Append("      AND A.WorksheetCodeName = B.WorksheetCodeName" & vbCrLf)

        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, Sql.ToString, ErrorData) = False Then
            oNeedle.Debug.Diagnostic(ErrorData.ToString)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Copies worksheet rows that have no matching balances row, with their amounts unchanged,
    ''' since with no existing balance the full worksheet value is the change needed. Here
    ''' WorkbookStatusGuid is kept from the worksheet row, while the other two builders write the
    ''' file's FileStatusGuid.
    ''' </summary>
    Private Function UpdateNewRecordsWithUniqueWorkbookRecordsForBalanceByWorksheetConsolidated(ByVal WorksheetCodeName As String) As Boolean

        Dim Sql As System.Text.StringBuilder
        Dim SqlSub As System.Text.StringBuilder
        Dim LineSub As String
        Dim ErrorData As Exception

        'Generate select Statement
        SqlSub = New System.Text.StringBuilder
        SqlSub.Append("    SELECT A.BudgetVersion ,")
        For i As Integer = 1 To CountAccountCode
            SqlSub.Append("A.AccountCode" & i.ToString & ", ")
        Next
        SqlSub.Append("A.Period, ")
        SqlSub.Append(ValueFormatForSql(Wb.File.Guid) & " AS WorkbookGuid, ")
        SqlSub.Append(ValueFormatForSql(WorksheetCodeName) & " AS WorksheetCodeName, ")
        SqlSub.Append("0 AS LineNumber, ")


        'Build String For Amount
        LineSub = "A.{amt}, "

        For i As Integer = 1 To CountAmount
            SqlSub.Append(Replace(LineSub, "{amt}", "Amount" & i.ToString))
        Next

        'Continue to build string for select statement
        For i As Integer = 1 To CountAnalysisCode
            SqlSub.Append("A.AnalysisCode" & i.ToString & ", ")
        Next
        SqlSub.Append("A.WorkbookStatusGuid, ")
        SqlSub.Append(ValueFormatForSql(Me.UserName) & " AS LastUpdatedUserName, ")
        SqlSub.Append(ValueFormatForSql(Now) & " AS LastUpdatedDateTime")


        'Build string for insertion into new records table
        Sql = New System.Text.StringBuilder
        Sql.Append("INSERT INTO " & TemporaryTableNameNewRecords & vbCrLf)
        Sql.Append(SqlSub.ToString & vbCrLf)
        Sql.Append("    FROM " & Me.VirtualWorksheetTable & " A" & vbCrLf)
        ' NOT EXISTS keeps a worksheet row only when no balances row matches it on every listed
        ' column, analysis codes included.
        Sql.Append("    WHERE NOT EXISTS ( SELECT 1 FROM " & TemporaryTableNameBalances & " X " & vbCrLf)
        Sql.Append("                       WHERE A.AccountCode1 = X.AccountCode1" & vbCrLf)
        Sql.Append("                         AND A.AccountCode2 = X.AccountCode2" & vbCrLf)
        Sql.Append("                         AND A.AccountCode3 = X.AccountCode3" & vbCrLf)
        Sql.Append("                         AND A.AccountCode4 = X.AccountCode4" & vbCrLf)
        Sql.Append("                         AND A.AccountCode5 = X.AccountCode5" & vbCrLf)
        Sql.Append("                         AND A.Period = X.Period")
        Sql.Append("                         AND A.WorkbookGuid = X.WorkbookGuid")
        Sql.Append("                         AND A.WorksheetCodeName = X.WorksheetCodeName")
        For i As Integer = 1 To CountAnalysisCode
            Sql.Append("                         AND X.AnalysisCode" & i.ToString & " = A.AnalysisCode" & i.ToString & vbCrLf)
        Next
        Sql.Append("                      )")

        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, Sql.ToString, ErrorData) = False Then
            oNeedle.Debug.Diagnostic(ErrorData.ToString)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds reversing rows for balances with no worksheet row. Each amount is negated so the
    ''' flushed row cancels the balance: a balance of 80 yields -80 and the budget total becomes 0.
    ''' BudgetVersion comes from the budget because the balances rows carry no BudgetVersion column.
    ''' </summary>
    Private Function UpdateNewRecordsWithUniqueBalanceRecordsForBalanceByWorksheetConsolidated(ByVal WorksheetCodeName As String) As Boolean

        Dim Sql As System.Text.StringBuilder
        Dim SqlSub As System.Text.StringBuilder
        Dim LineSub As String
        Dim ErrorData As Exception

        'Generate select Statement
        SqlSub = New System.Text.StringBuilder
        SqlSub.Append("    SELECT " & CStr(Wb.Budget(Connection).Version) & " AS BudgetVersion ,")
        For i As Integer = 1 To CountAccountCode
            SqlSub.Append("A.AccountCode" & i.ToString & ", ")
        Next
        SqlSub.Append("A.Period, ")
        SqlSub.Append(ValueFormatForSql(Wb.File.Guid) & " AS WorkbookGuid, ")
        SqlSub.Append(ValueFormatForSql(WorksheetCodeName) & " AS WorksheetCodeName, ")
        SqlSub.Append("0 AS LineNumber, ")


        'Build String For Amount
        LineSub = "-A.{amt} AS {amt}, "

        For i As Integer = 1 To CountAmount
            SqlSub.Append(Replace(LineSub, "{amt}", "Amount" & i.ToString))
        Next

        'Continue to build string for select statement
        For i As Integer = 1 To CountAnalysisCode
            SqlSub.Append("A.AnalysisCode" & i.ToString & ", ")
        Next
        SqlSub.Append(ValueFormatForSql(Me.Wb.File.FileStatusGuid) & " AS WorkbookStatusGuid, ")
        SqlSub.Append(ValueFormatForSql(Me.UserName) & " AS LastUpdatedUserName, ")
        SqlSub.Append(ValueFormatForSql(Now) & " AS LastUpdatedDateTime")


        'Build string for insertion into new records table
        Sql = New System.Text.StringBuilder
        Sql.Append("INSERT INTO " & Me.TemporaryTableNameNewRecords & vbCrLf)
        Sql.Append(SqlSub.ToString & vbCrLf)
        Sql.Append("    FROM " & Me.TemporaryTableNameBalances & " A" & vbCrLf)

        Sql.Append("    WHERE NOT EXISTS ( SELECT 1 FROM " & VirtualWorksheetTable & " X " & vbCrLf)

        Sql.Append("                       WHERE A.AccountCode1 = X.AccountCode1" & vbCrLf)
        Sql.Append("                         AND A.AccountCode2 = X.AccountCode2" & vbCrLf)
        Sql.Append("                         AND A.AccountCode3 = X.AccountCode3" & vbCrLf)
        Sql.Append("                         AND A.AccountCode4 = X.AccountCode4" & vbCrLf)
        Sql.Append("                         AND A.AccountCode5 = X.AccountCode5" & vbCrLf)
        Sql.Append("                         AND A.Period = X.Period")
        Sql.Append("                         AND A.WorkbookGuid = X.WorkbookGuid")
        Sql.Append("                         AND A.WorksheetCodeName = X.WorksheetCodeName")

        ' This condition sits inside the NOT EXISTS subquery, so a worksheet row counts as a match
        ' only when the balance's five amounts do not sum to zero. For example, a balance that is
        ' all zeros passes this insert and is then dropped by the flush filter. A balance of 10
        ' and -10 passes both.
        Sql.Append("                         AND (-A.Amount1 + -A.Amount2 + -A.Amount3 + -A.Amount4 + -A.Amount5) <> 0" & vbCrLf)


        For i As Integer = 1 To CountAnalysisCode
            Sql.Append("                         AND X.AnalysisCode" & i.ToString & " = A.AnalysisCode" & i.ToString & vbCrLf)
        Next
        Sql.Append("                      )")

        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, Sql.ToString, ErrorData) = False Then
            oNeedle.Debug.Diagnostic(ErrorData.ToString)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Numbers the new-records rows and counts the budget rows for this version before adding
    ''' anything. It then copies every new-records row with a non-zero amount into the budget table,
    ''' and runs Cleardown when the count was above zero.
    ''' </summary>
    Private Function FlushNewRecordsToBudgetTableForBalanceByWorksheetConsolidated(ByVal WorksheetCodeName As String) As Boolean

        If UpdateNewRecordsTable() = False Then
            Return False
        End If

        Dim Sql As System.Text.StringBuilder
        Dim ErrorData As Exception

        'check if any balancing records exist
        Dim RowSet As ADODB.Recordset

        Dim FoundRows As Boolean

        Sql = New System.Text.StringBuilder
        Sql.Append("SELECT COUNT(*) FROM " & BudgetTableName & " WHERE Version = " & Me.Wb.Budget(Connection).Version)

        RowSet = Nothing

        ' A failed count is logged in the Catch and leaves FoundRows False, so the insert still
        ' runs but Cleardown is skipped.
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            ' Open a recordset onto the budget cube
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, RowSet, Sql.ToString, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)


            FoundRows = False
            If RowSet Is Nothing = False Then
                ' FoundRows needs both a returned row and a positive count in it; a zero count
                ' leaves it False.
                If RowSet.RecordCount > 0 AndAlso CLng(RowSet.Fields(0).Value) > 0 Then
                    FoundRows = True
                End If
            End If
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        Sql = New System.Text.StringBuilder
        Sql.Append("INSERT INTO " & Me.BudgetTableName & vbCrLf)
        ' SELECT * relies on the new-records table having the budget table's column order.
        Sql.Append("    SELECT *" & vbCrLf)
        Sql.Append("    FROM " & Me.TemporaryTableNameNewRecords & vbCrLf)
        ' A row is copied when any of the five amounts is non-zero.
        Sql.Append("    WHERE Amount1 <> 0 " & vbCrLf)
        Sql.Append("       OR Amount2 <> 0 " & vbCrLf)
        Sql.Append("       OR Amount3 <> 0 " & vbCrLf)
        Sql.Append("       OR Amount4 <> 0 " & vbCrLf)
        Sql.Append("       OR Amount5 <> 0 " & vbCrLf)



        ErrorData = Nothing
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, Sql.ToString, ErrorData) = False Then
            oNeedle.Debug.Diagnostic(ErrorData.ToString)
            Return False
        End If

        ' The count was taken before the insert, so the first load into a version with no budget
        ' rows is not regrouped.
        If FoundRows = True Then
            'Call Cleardown() function
            If Cleardown() = False Then
                Return False
            End If

        End If

        Return True

    End Function

#End Region


    Public Overrides Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean
        ' Backup is delegated to the budget table handler on the connection's database.
        Return Connection.Database.TableHandlers.BudgetTable.Persist(Writer, WorkingFolder)
    End Function

    Public Overrides Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean
        ' Restore is delegated to the same handler, passing BackupVersion and WorkingFolder
        ' through unchanged.
        Return Connection.Database.TableHandlers.BudgetTable.Restore(Reader, BackupVersion, WorkingFolder)
    End Function


    Public Overrides Function GemForAlriVikynchronisationVersion() As String
        ' Returns a fixed version string for every call.
        Return "6.3.2.0.9"
    End Function


    Public Overrides Sub Finish()
        'Nothing to do
    End Sub

    Public Overrides Function BalanceMethodChangeEffectMessageGet(ByVal CurrentMethod As FentenoConfigurationPostTransferMethod, ByVal NewMethod As FentenoConfigurationPostTransferMethod) As String
        ' Returns the same fixed message for any pair of methods.
        Return "Not written yet"
    End Function

    Public Overrides Function BalanceMethodChangeDoWork(ByVal CurrentMethod As FentenoConfigurationPostTransferMethod, ByVal NewMethod As FentenoConfigurationPostTransferMethod, ByRef IsRemoveAdjustmentGroups As Boolean) As Boolean
        ' Logs a warning and returns False, leaving IsRemoveAdjustmentGroups unchanged.
        oAgora.Debug.Warning("Not written yet")
        Return False
    End Function

    Public Overrides Function DeleteAllTransactions() As Boolean
        ' Logs a warning and returns False without deleting anything.
        oAgora.Debug.Warning("Not written yet")
        Return False
    End Function
#End Region

#Region " Adjustment Methods "

    Public Overrides Function AdjustmentWorkbookCommandsGet() As System.Collections.Generic.List(Of Agora.Console.Command)
        ' Returns a new empty list, so callers get no adjustment commands and need no Nothing
        ' check.
        Return New List(Of Agora.Console.Command)
    End Function

#End Region

End Class

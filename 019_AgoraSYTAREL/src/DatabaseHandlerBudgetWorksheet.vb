''' <summary>
''' Maps worksheet rows (code name, workbook guid, transfer file name) between a table and
''' VbmBudgetWorksheet objects. Reads go through GetResultSingle or GetResultList, which build
''' objects with ReadHelper and wrap up the recordset in a Finally block. Each write opens a
''' transaction on the connection. Unless IsBatchMode is set, each write also records a
''' BudgetWorksheet last-update entry through the system table handler before committing, and a
''' failure there rolls the write back. UpdateWorksheets replaces a workbook's sheets by deleting
''' every row for its guid and inserting the given list. The two list searches work on objects in
''' memory and do not touch the database.
''' </summary>
Public Class DatabaseHandlerBudgetWorksheet
    Inherits DatabaseHandlerBase

    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmWorksheet")
    End Sub

    ''' <summary>
    ''' The recordset must be positioned on a row. CStr on a DBNull field throws, and the calling
    ''' Catch turns that into Nothing. SheetName is not assigned here.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetWorksheet

        Dim oWorksheet As New VbmBudgetWorksheet

        With oWorksheet
            .CodeName = CStr(rs.Fields("CodeName").Value).TrimEnd
            .WorkbookGuid = CStr(rs.Fields("WorkbookGuid").Value).TrimEnd
            .TransferFileName = CStr(rs.Fields("TransferFileName").Value).TrimEnd
        End With

        Return oWorksheet

    End Function

    ''' <summary>
    ''' Only the first row is used. Nothing is returned both when no row matches and when the read
    ''' fails. The Finally runs even after the early Return, so the recordset is wrapped up on every
    ''' path.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetWorksheet

        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)
            If rs.EOF Then
                Return Nothing
            End If
            Return ReadHelper(rs)
        Catch ex As System.Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try

    End Function

    ''' <summary>
    ''' No matching rows give an empty list, while a failure gives Nothing, so callers must check
    ''' for both.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetWorksheet)

        Dim oReturnValue As New List(Of VbmBudgetWorksheet)
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)
            Do Until rs.EOF
                oReturnValue.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop
            Return oReturnValue
        Catch ex As System.Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try

    End Function

    ''' <summary>
    ''' IsBatchMode keeps its default of False here, so every Add also writes the last-update entry.
    ''' </summary>
    Public Function Add(ByVal Item As VbmBudgetWorksheet) As Boolean
        Return DatabaseInsert(Item)
    End Function

    ''' <summary>
    ''' With IsBatchMode True the last-update write is skipped and the commit covers only the INSERT
    ''' of the three fields.
    ''' </summary>
    Public Function DatabaseInsert(ByVal Item As VbmBudgetWorksheet, Optional ByVal IsBatchMode As Boolean = False) As Boolean

        Call oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim oInsert As New Agora.Needle.SqlHandlerInsert(TableName)
            oInsert.AddValue(Item.CodeName)
            oInsert.AddValue(Item.WorkbookGuid)
            oInsert.AddValue(Item.TransferFileName)

            If Not oInsert.Execute(Connection.Object, Connection.FentenoProductCode) Then
                GoTo ErrorExit
            End If

            If Not IsBatchMode Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorksheet) = False Then
                    GoTo ErrorExit
                End If
            End If

            Call oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As System.Exception
            Call oAgora.Debug.Warning(ex.Message)
            GoTo ErrorExit
        End Try

ErrorExit:

        Call oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Removes every worksheet row of the workbook, in its own transaction.
    ''' </summary>
    Public Function Delete(ByVal WorkbookGuid As String, Optional ByVal IsBatchMode As Boolean = False) As Boolean

        Call oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim oDelete As New Agora.Needle.SqlHandlerDelete(TableName)
            oDelete.AddWhereValue("WorkbookGuid", WorkbookGuid)
            If Not oDelete.Execute(Connection.Object, Connection.FentenoProductCode) Then
                GoTo ErrorExit
            End If
            If Not IsBatchMode Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorksheet) = False Then
                    GoTo ErrorExit
                End If
            End If
            Call oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            Call oAgora.Debug.Warning(ex.Message)
            GoTo ErrorExit
        End Try

ErrorExit:

        Call oAgora.Fenteno.ConnectionRollback(Connection.Object)

        Return False

    End Function

    ''' <summary>
    ''' Narrows the delete to the one sheet whose WorkbookGuid and CodeName both match.
    ''' </summary>
    Public Function Delete(ByVal WorkbookGuid As String, ByVal CodeName As String, Optional ByVal IsBatchMode As Boolean = False) As Boolean

        Call oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim oDelete As New Agora.Needle.SqlHandlerDelete(TableName)
            oDelete.AddWhereValue("WorkbookGuid", WorkbookGuid)
            oDelete.AddWhereValue("CodeName", CodeName)
            If Not oDelete.Execute(Connection.Object, Connection.FentenoProductCode) Then
                GoTo ErrorExit
            End If
            If Not IsBatchMode Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorksheet) = False Then
                    GoTo ErrorExit
                End If
            End If
            Call oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            Call oAgora.Debug.Warning(ex.Message)
            GoTo ErrorExit
        End Try

ErrorExit:

        Call oAgora.Fenteno.ConnectionRollback(Connection.Object)

        Return False

    End Function

    ''' <summary>
    ''' The row is chosen by the item's WorkbookGuid and CodeName; Index plays no part.
    ''' </summary>
    Public Function Update(ByVal Index As Integer, ByVal Item As VbmBudgetWorksheet) As Boolean
        Return DatabaseUpdate(Item)
    End Function

    ''' <summary>
    ''' Only TransferFileName is changed. There is no batch option, so the last-update entry is
    ''' always written and its failure rolls the update back.
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Item As VbmBudgetWorksheet) As Boolean

        Call oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim oUpdate As New Agora.Needle.SqlHandlerUpdate(TableName)
            oUpdate.AddUpdateValue("TransferFileName", Item.TransferFileName)
            oUpdate.AddWhereValue("WorkbookGuid", Item.WorkbookGuid)
            oUpdate.AddWhereValue("CodeName", Item.CodeName)

            If Not oUpdate.Execute(Connection.Object, Connection.FentenoProductCode) Then
                GoTo ErrorExit
            End If

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorksheet) Then
                GoTo ErrorExit
            End If

            Call oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            Call oAgora.Debug.Warning(ex.Message)
            GoTo ErrorExit
        End Try

ErrorExit:

        Call oAgora.Fenteno.ConnectionRollback(Connection.Object)

        Return False

    End Function

    Public Function FindByWorkbookGuid(ByVal WorkbookGuid As String) As List(Of VbmBudgetWorksheet)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE WorkbookGuid=" & oAgora.Fenteno.ValueFormatForSql(WorkbookGuid))
    End Function

    Public Function FindByWorkbookGuidAndCodeName(ByVal WorkbookGuid As String, ByVal CodeName As String) As VbmBudgetWorksheet
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE WorkbookGuid=" & oAgora.Fenteno.ValueFormatForSql(WorkbookGuid) & " AND CodeName=" & oAgora.Fenteno.ValueFormatForSql(CodeName))
    End Function

    ''' <summary>
    ''' The delete runs first, then each item is inserted in list order, and IsBatchMode is passed
    ''' on to each call. An empty list leaves the workbook with no rows. The first failed step jumps
    ''' to the rollback. An exception is logged through oNeedle.Debug.Diagnostic and then falls
    ''' through to the same rollback and False. Delete and DatabaseInsert each begin and then commit
    ''' or roll back their own transaction on the same connection inside this outer one.
    ''' </summary>
    Public Function UpdateWorksheets(ByVal WorkbookGuid As String, ByVal BudgetWorksheets As List(Of VbmBudgetWorksheet), Optional ByVal IsBatchMode As Boolean = False) As Boolean

        Try

            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            If Not Delete(WorkbookGuid, IsBatchMode) Then
                GoTo ErrorExit
            End If

            For iCount As Integer = 0 To BudgetWorksheets.Count - 1
                If Not DatabaseInsert(BudgetWorksheets(iCount), IsBatchMode) Then
                    GoTo ErrorExit
                End If
            Next

            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True

        Catch ex As System.Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

ErrorExit:

        oAgora.Fenteno.ConnectionRollback(Connection.Object)

        Return False

    End Function

    ''' <summary>
    ''' Entries with an empty CodeName are skipped, so searching for "" returns Nothing even when
    ''' such entries exist. The first match in list order is returned.
    ''' </summary>
    Public Function FindByCodeName(ByVal Worksheets As List(Of VbmBudgetWorksheet), ByVal CodeName As String) As VbmBudgetWorksheet

        For iCount As Integer = 0 To Worksheets.Count - 1
            If Worksheets(iCount).CodeName <> "" Then
                If Worksheets(iCount).CodeName = CodeName Then
                    Return Worksheets(iCount)
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Unlike FindByCodeName, empty names are not skipped, and the first entry whose SheetName
    ''' equals SheetName is returned. Objects read from the database get no SheetName from
    ''' ReadHelper.
    ''' </summary>
    Public Function FindBySheetName(ByVal Worksheets As List(Of VbmBudgetWorksheet), ByVal SheetName As String) As VbmBudgetWorksheet

        For iCount As Integer = 0 To Worksheets.Count - 1
            If Worksheets(iCount).SheetName = SheetName Then
                Return Worksheets(iCount)
            End If
        Next

        Return Nothing

    End Function

End Class

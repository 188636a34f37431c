' Deletes a budget together with its cost centres, workbook files and stored files, after listing
' those dependents in a report and asking the user to confirm. A budget-restructure system message
' is added before any work, and the outer Finally block clears system messages on every exit path.
' Removal runs in one transaction: stored files, then workbooks, then each cost centre and its
' user links, then the budget's user links and the budget itself. A handler returning False or
' throwing leads to rollback, and HelpClick serves as the report window's help callback.
Option Strict Off
Option Explicit On

Imports Agora.Needle
Imports Agora.Common.Type
Imports Microsoft.VisualBasic

Module BudgetHelper

    ''' <summary>
    ''' Returns True only after the commit, pack and connection reset complete. It returns False for
    ''' an unknown guid, a declined confirmation or any failed deletion step.
    ''' </summary>
    Public Function Delete(ByVal Connection As TreeItemConnection, ByVal Guid As String) As Boolean

        Dim SystemMessage As VbmSystemMessageItem = New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)

        Try

            ' The message is added before the lookup, so even an early return below passes through
            ' the Finally that calls DeleteAll.
            Connection.Database.TableHandlers.SystemMessage.Add(SystemMessage)

            Dim BudgetItem As VbmBudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(Guid)

            If BudgetItem Is Nothing Then
                SytarelMain.oAgora.Debug.Warning("Can't Find guid", Guid)
                Return False
            End If

            '--------------------------------------------------------------------------
            ' LOOK UP BUDGET COMPONENTS SO WE CAN OUTPUT AN ACCURATE DELETION MESSAGE
            '--------------------------------------------------------------------------

            Dim GroupArray As List(Of VbmBudgetGroupItem) = Connection.Database.TableHandlers.BudgetGroup.FindArrayBudgetGroup(BudgetItem.Guid)
            Dim WorkbookArray As List(Of VbmBudgetFileItemHelperWorkbook) = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindArrayWorkbookFile(GroupArray)
            Dim StoredFileArray As List(Of VbmBudgetFileItemHelperStoredFile) = Connection.Database.TableHandlers.BudgetFileStoredFile.FindArrayStoredFile(GroupArray)

            ' Or evaluates all three tests, and a file list that is present but empty still
            ' counts. For example, zero groups with two empty file lists still shows the report
            ' with only the heading line.
            If Not StoredFileArray Is Nothing _
            Or Not WorkbookArray Is Nothing _
            Or GroupArray.Count <> 0 Then

                Dim sb As Text.StringBuilder = New Text.StringBuilder

                sb.Append(SytarelMain.oAgora.Translate("@DELETED_ALSO") & vbNewLine)

                'Cost Centres

                If GroupArray.Count <> 0 Then

                    sb.Append(vbNewLine)
                    sb.Append(SytarelMain.oAgora.Translate("@BGT_CCENTRES") & " :" & vbNewLine)

                    For i As Int32 = 0 To GroupArray.Count - 1

                        sb.Append(GroupArray(i).Name & vbNewLine)

                    Next

                End If

                'Workbooks

                If Not WorkbookArray Is Nothing Then

                    If WorkbookArray.Count <> 0 Then

                        sb.Append(vbNewLine)
                        sb.Append(SytarelMain.oAgora.Translate("@WORKBOOKS") & " :" & vbNewLine)

                        For I As Int32 = 0 To WorkbookArray.Count - 1

                            sb.Append(WorkbookArray(I).File.Name & vbNewLine)

                        Next

                    End If

                End If

                'Files

                If Not StoredFileArray Is Nothing Then

                    If StoredFileArray.Count <> 0 Then

                        sb.Append(vbNewLine)
                        sb.Append(SytarelMain.oAgora.Translate("@FILE_STORE") & " :" & vbNewLine)

                        For I As Int32 = 0 To StoredFileArray.Count - 1

                            sb.Append(StoredFileArray(I).File.Name & vbNewLine)

                        Next

                    End If

                End If

                Dim WindowLayoutFile As WindowMetricDetail

                ' The connection index is appended to the layout key, so index 2 yields
                ' wmProfileDeleteReport2 and each connection keeps separate window metrics.
                WindowLayoutFile = New WindowMetricDetail("SYTAREL", "wmProfileDeleteReport" & Connection.AlchemyConnectionIndex.ToString)

                SytarelMain.oNeedle.Report(SytarelMain.oAgora.Translate("@DEL_REPORT"), WindowLayoutFile, sb.ToString, AddressOf HelpClick)

            End If

            ' Any answer other than Yes returns before the transaction begins, so nothing has been
            ' changed yet.
            If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DELETE_GEN?", "@BGT_BUDGET", BudgetItem.Name), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> DialogResult.Yes Then

                Return False

            End If

            Try

                ' Every delete below shares this transaction, so a failure part-way leaves no
                ' partial removal once the rollback after the inner Try runs.
                SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

                'SYTAREL Audit Flag

                Dim BudgetIsAudit As Boolean = BudgetItem.IsAudit

                'Stored File 

                If Not StoredFileArray Is Nothing Then
                    For I As Int32 = 0 To StoredFileArray.Count - 1
                        ' Exit Try leaves the inner Try without reaching the commit, so control
                        ' falls to the rollback after it.
                        If Not Connection.Database.TableHandlers.BudgetFileStoredFile.Delete(StoredFileArray(I), BudgetIsAudit) Then Exit Try
                    Next
                End If

                'Workbook

                If Not WorkbookArray Is Nothing Then
                    For I As Int32 = 0 To WorkbookArray.Count - 1
                        If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Delete(WorkbookArray(I), BudgetIsAudit, False) Then Exit Try
                    Next
                End If

                ' Cost Center

                If Not GroupArray Is Nothing Then
                    Dim GroupItem As VbmBudgetGroupItem

                    For I As Int32 = 0 To GroupArray.Count - 1

                        GroupItem = GroupArray(I)

                        ' Each cost centre row is deleted before its user links, which are looked
                        ' up by the group's guid.
                        If Not Connection.Database.TableHandlers.BudgetGroup.Delete(GroupItem, BudgetIsAudit) Then Exit Try

                        If Not Connection.Database.TableHandlers.BudgetUser.Delete(GroupItem.Guid, False) Then Exit Try

                    Next

                End If

                'Budget

                If Not Connection.Database.TableHandlers.BudgetUser.Delete(BudgetItem.Guid, False) Then Exit Try
                ' The budget row goes last, after every dependent row that references its guid has
                ' been removed.
                If Not Connection.Database.TableHandlers.Budget.Delete(BudgetItem) Then Exit Try

                'We are not auditing Budget Deletion but we shall audit associate data
                SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

                ' Packing and the connection reset run only after the commit succeeds.
                FoxProException.PackAfterBudgetDelete(Connection)

                Connection.Reset(False)

                Return True

            Catch Ex As Exception
                ' A thrown exception is only logged here and then falls through to the same
                ' rollback as a failed step.
                SytarelMain.oAgora.Debug.Warning(Ex.Message)
            End Try

            ' This line is reached either through Exit Try or after a caught exception. The
            ' successful path has already returned True.
            SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
            Return False

        Finally

            ' This runs on every exit, including the early returns for a missing guid or a
            ' declined confirmation.
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()

        End Try

    End Function

    Public Sub HelpClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Opens the budget manager help topic when the user clicks help in the deletion report
        ' window.
        SytarelMain.oAgora.HelpDisplay("SYTAREL:BudgetManager")
    End Sub

End Module

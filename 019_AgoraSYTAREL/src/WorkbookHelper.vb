''' <summary>
''' Deletes and moves budget workbooks. Callers get True only when every step succeeded.
''' </summary>
Module WorkbookHelper

    ''' <summary>
    ''' Delete Workbook
    ''' </summary>
    ''' <param name="Connection"></param>
    ''' <param name="Workbooks"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 'Auditing
    ''' - Audited
    '''
    ''' 'Delete Permissions
    ''' - Disallows users currrently using
    ''' - Creates an audit message
    ''' - Does not write a deleted record
    ''' </remarks>
    Public Function Delete(ByVal Connection As TreeItemConnection, ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean

        ' A failed step uses Exit Try to leave the inner block. The Finally then clears the
        ' system messages, and control falls through to the rollback below. Exceptions reach
        ' the same rollback through the Catch. Only the Return True path skips the rollback.
        Try

            'Exit doe nothing
            If Workbooks Is Nothing Then Return False
            ' A null or empty list returns before any lock message or transaction exists, so
            ' there is nothing to clean up.
            If Workbooks.Count = 0 Then Return False

            'Lock Tables
            Try

                'Lock Workbooks
                Dim lockMessageItem As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
                ' This message is added before the transaction begins, so a rollback does not
                ' remove it. The Finally removes it with DeleteAll, which clears every system
                ' message, not just this one.
                Connection.Database.TableHandlers.SystemMessage.Add(lockMessageItem)

                'Begin Transaction
                SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

                'Set variables
                Dim groups As New List(Of String)

                'Delete individual workbooks
                For i As Integer = 0 To Workbooks.Count - 1

                    'Delete item from file record
                    If Not Connection.Database.TableHandlers.BudgetUser.Delete(Workbooks(i).File.Guid, True) Then Exit Try

                    'Delete BudgetFileWorkbookFile Table
                    If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Delete(Workbooks(i), True, False) Then Exit Try

                    'Delete UserDefinedFieldsBudgetItemValue record
                    If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.DeleteObject(Workbooks(i).Workbook.Guid) Then Exit Try

                    'Store Group
                    If groups.IndexOf(Workbooks(i).File.BudgetGroupGuid) = -1 Then
                        'Add to list
                        groups.Add(Workbooks(i).File.BudgetGroupGuid)
                    End If

                Next i

                'Re-order budgetfiles
                For i As Integer = 0 To groups.Count - 1
                    ' Groups are deduplicated above, so each group is reordered once. For
                    ' example, three workbooks from two groups give two OrderFix calls. This
                    ' runs after all deletes so each group's gaps are closed in one pass.
                    Connection.Database.TableHandlers.BudgetFile.OrderFix(groups(i), VbmBudgetFileType.Workbook, True)
                Next

                'Update last update fields
                Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.User)
                ' One stamp is written for each kind of record removed above: user, budget
                ' file and user-defined field.
                Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile)
                Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.UserDefinedField)

                'Update Synchronisation System Table
                Connection.WriteSynchronisationRecord()

                'Commit changes
                SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

                'Update Display
                If Not Connection.EnsureDisplayIsUpToDate Then Return False

                'Exit
                Return True

            Finally
                'System Message
                Connection.Database.TableHandlers.SystemMessage.DeleteAll()
            End Try

        Catch ex As Exception
            'Write Progress
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        'Rollback
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)

        'Error
        Return False

    End Function

    ''' <summary>
    ''' Delete workbook
    ''' </summary>
    ''' <param name="Connection"></param>
    ''' <param name="Guid"></param>
    ''' <param name="IsShowGui"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal Connection As TreeItemConnection, ByVal Guid As String, Optional ByVal IsShowGui As Boolean = True) As Boolean

        'Check
        Dim item = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)
        ' An unknown guid returns before any prompt or transaction.
        If item Is Nothing Then
            'Write Progress
            SytarelMain.oAgora.Debug.Warning("Can't Find guid", Guid)
            Return False
        End If

        'Are you sure?
        If IsShowGui Then
            ' Any answer other than Yes, including closing the dialog, cancels. With IsShowGui
            ' False, the delete runs without asking.
            If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DELETE_GEN?", "@FILE", item.File.Name), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> System.Windows.Forms.DialogResult.Yes Then
                Return False
            End If
        End If

        'Populate List
        Dim items As New List(Of VbmBudgetFileItemHelperWorkbook)
        ' A single workbook goes through the list overload so it shares the same transaction
        ' and rollback.
        items.Add(item)

        'Exit
        Return Delete(Connection, items)

    End Function

    ''' <summary>
    ''' WorkbookMove
    ''' </summary>
    ''' <param name="Connection"></param>
    ''' <param name="Guid"></param>
    ''' <param name="BudgetGroupGuid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WorkbookMove(ByVal Connection As TreeItemConnection, ByVal Guid As String, ByVal BudgetGroupGuid As String) As Boolean

        'Find item
        Dim item = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)
        If item Is Nothing Then
            'Write Progress
            SytarelMain.oAgora.Debug.Warning("Can't find workbook", Guid)
            Return False
        End If

        'Clone Item
        Dim before As VbmBudgetFileItemHelperWorkbook = item.Clone
        'Find workbook Group
        Dim group = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(BudgetGroupGuid)
        If group Is Nothing Then
            'Write Progress
            SytarelMain.oAgora.Debug.Warning("Can't find budget group", BudgetGroupGuid)
            Return False
        End If
        'Have we actually changed
        If item.File.BudgetGroupGuid = group.Guid Then
            'Write Progress
            SytarelMain.oAgora.Debug.Warning("Workbook is already in target group", Guid, BudgetGroupGuid)
            Return False
        End If
        'Get Workbook Count
        Dim count As Integer = group.ChildCountFile(Connection, VbmBudgetFileType.Workbook)

        ' The clone in before keeps the old group. It is used for the audit diff and for
        ' reordering the source group.
        Try
            'Update File
            item.File.BudgetGroupGuid = BudgetGroupGuid
            ' The item is not yet in the target group, so it is placed last. For example, a
            ' group with 4 workbooks gives DisplayIndex 5.
            item.File.DisplayIndex = count + 1

            'Log Audit Message
            If Not Connection.Database.TableHandlers.Auditing.LogUpdate(item, before, Nothing) Then Return False

            'Update table
            Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(item, VbmAuditMessageStyle.IsInvalid, False, Nothing)

            'Reorder Files
            Connection.Database.TableHandlers.BudgetFile.OrderFix(before.File.BudgetGroupGuid, VbmBudgetFileType.Workbook, False)

        Catch ex As Exception
            'Write Progress
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        'Exit
        Return True
    End Function

End Module

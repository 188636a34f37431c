Option Strict Off
Option Explicit On

Imports Agora.Needle

''' <summary>
''' Deletes a budget group (cost centre) with all that it holds, as BudgetHelper does for a budget.
''' </summary>
Module BudgetGroupHelper

    ''' <summary>
    ''' Deletes the group, its groups at every depth, their workbooks and stored files and their user
    ''' rows in one transaction. With IsShowGui the user confirms first. Other users are held off by
    ''' the restructure system message while this runs.
    ''' </summary>
    Public Function Delete(ByVal Connection As TreeItemConnection, ByVal Guid As String, ByVal IsShowGui As Boolean) As Boolean

        Try
            Connection.Database.TableHandlers.SystemMessage.Add(New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress))

            Dim GroupItem As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
            If GroupItem Is Nothing Then
                SytarelMain.oAgora.Debug.Warning("Can't Find guid", Guid)
                Return False
            End If

            Dim GroupArray As List(Of VbmBudgetGroupItem) = Connection.Database.TableHandlers.BudgetGroup.FindArrayBudgetGroup(GroupItem.Guid)
            GroupArray.Insert(0, GroupItem)
            Dim WorkbookArray As List(Of VbmBudgetFileItemHelperWorkbook) = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindArrayWorkbookFile(GroupArray)
            Dim StoredFileArray As List(Of VbmBudgetFileItemHelperStoredFile) = Connection.Database.TableHandlers.BudgetFileStoredFile.FindArrayStoredFile(GroupArray)

            If IsShowGui AndAlso SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DELETE_GEN?", "@BGT_CCENTRE", GroupItem.Name), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> DialogResult.Yes Then
                Return False
            End If

            Try
                SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

                Dim BudgetIsAudit As Boolean = GroupItem.Budget(Connection).IsAudit

                If StoredFileArray IsNot Nothing Then
                    For I As Integer = 0 To StoredFileArray.Count - 1
                        If Not Connection.Database.TableHandlers.BudgetFileStoredFile.Delete(StoredFileArray(I), BudgetIsAudit) Then Exit Try
                    Next
                End If

                If WorkbookArray IsNot Nothing Then
                    For I As Integer = 0 To WorkbookArray.Count - 1
                        If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Delete(WorkbookArray(I), BudgetIsAudit, False) Then Exit Try
                    Next
                End If

                ' The deepest groups go first, the group itself last.
                For I As Integer = GroupArray.Count - 1 To 0 Step -1
                    If Not Connection.Database.TableHandlers.BudgetGroup.Delete(GroupArray(I), BudgetIsAudit) Then Exit Try
                    If Not Connection.Database.TableHandlers.BudgetUser.Delete(GroupArray(I).Guid, False) Then Exit Try
                Next

                SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
                Connection.Reset(False)
                Return True

            Catch Ex As Exception
                SytarelMain.oAgora.Debug.Warning(Ex.Message)
            End Try

            SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
            Return False

        Finally
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try

    End Function

End Module

' Deletes or moves stored-file records in the budget tree through a TreeItemConnection's table
' handlers. Delete finds a record by guid, can ask the user to confirm, then removes it and
' renumbers its budget group's stored files in one transaction. StoredFileMove finds a record by
' file guid and appends it to another group's order. Both log a warning and return False on any
' failure.
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Console.Library.Tools
Imports System.IO

Module StoredFileHelper

    Public Function Delete(ByVal Connection As TreeItemConnection, ByVal Guid As String, Optional ByVal IsShowGui As Boolean = True) As Boolean

        Dim oItem As VbmBudgetFileItemHelperStoredFile

        oItem = Connection.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(Guid)
        If oItem Is Nothing Then
            SytarelMain.oAgora.Debug.Warning("Can't Find guid", Guid)
            Return False
        End If

        ' Passing IsShowGui as False deletes without a prompt, and only a Yes answer continues.
        If IsShowGui Then
            If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DELETE_GEN?", "@FILE", oItem.File.Name), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return False
            End If
        End If

        Try
            ' The delete and the order fix share this transaction, so a failed delete leaves the
            ' display indexes untouched.
            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            If Not Connection.Database.TableHandlers.BudgetFileStoredFile.Delete(oItem) Then
                ' Exit Try skips the commit and falls through to the rollback below.
                Exit Try
            End If

            Connection.Database.TableHandlers.BudgetFile.OrderFix(oItem.File.BudgetGroupGuid, VbmBudgetFileType.StoredFile)

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

            ' The deletion is already committed here, so False from the display refresh does not
            ' mean the record still exists.
            If Not Connection.EnsureDisplayIsUpToDate = True Then Return False
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)

        Return False


    End Function

    Public Function StoredFileMove(ByVal Connection As TreeItemConnection, ByVal StoredFileGuid As String, ByVal BudgetGroupGuid As String) As Boolean


        Dim oItemStoredFile As VbmBudgetFileItemHelperStoredFile

        oItemStoredFile = Connection.Database.TableHandlers.BudgetFileStoredFile.FindByFileGuid(StoredFileGuid)
        If oItemStoredFile Is Nothing Then
            SytarelMain.oAgora.Debug.Warning("Can't find stored file", StoredFileGuid)
            Return False
        End If
        Dim oNewItemStoredFile As VbmBudgetFileItemHelperStoredFile = oItemStoredFile.Clone
        Dim oNewBudgetGroupItem As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(BudgetGroupGuid)

        If oNewBudgetGroupItem Is Nothing Then
            SytarelMain.oAgora.Debug.Warning("Can't find budget group", BudgetGroupGuid)
            Return False
        End If

        ' Moving a file into its current group returns False rather than succeeding as a no-op.
        If oItemStoredFile.File.BudgetGroupGuid = oNewBudgetGroupItem.Guid Then
            SytarelMain.oAgora.Debug.Warning("Workbook is already in target group", StoredFileGuid, BudgetGroupGuid)
            Return False
        End If

        Dim intMaxIndex As Integer = oNewBudgetGroupItem.ChildCountFile(Connection, VbmBudgetFileType.StoredFile)

        Try
            oItemStoredFile.File.BudgetGroupGuid = BudgetGroupGuid
            ' Places the file after the target group's existing stored files, so a group with 3 of
            ' them gives index 4.
            oItemStoredFile.File.DisplayIndex = intMaxIndex + 1
            ' These steps run without a transaction, so an exception after Update leaves the group
            ' change in place.
            Connection.Database.TableHandlers.BudgetFileStoredFile.Update(oItemStoredFile, False)
            Connection.Database.TableHandlers.BudgetFile.OrderFix(oNewItemStoredFile.File.BudgetGroupGuid, VbmBudgetFileType.StoredFile)

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        Return True

    End Function


End Module

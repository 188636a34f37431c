' Pairs each workbook-type budget file record with its workbook record, and reads, writes and
' deletes the two as one unit over the connection chosen by index. The finders share one pattern:
' they fetch workbook-type file rows by some filter, load each row's workbook by its FileGuid, and
' wrap both in a VbmBudgetFileItemHelperWorkbook. Add, Update and Delete each open a transaction
' and run their table writes and audit entry. Outside batch mode they also write a synchronisation
' record, and they commit only if every step succeeds. WriteSafe sits above them: it checks
' foreign keys, chooses insert or update by whether the file Guid already exists, and adjusts
' display order and GEM ledger data around the change.
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.IO

Imports Microsoft.Office.Interop.Excel

Imports Agora.Needle
Imports Agora.Common.XLSharp
Imports Agora.Gateway
Imports Agora.Console.Library
Imports Agora.SYTAREL.Constants

Public Class DatabaseHandlerBudgetFileHelperWorkbook

    Inherits DatabaseHandlerBase

    ''' <summary>
    ''' Passes the connection index to the base handler with an empty second argument; every method
    ''' here reads and writes through the Connection that base exposes.
    ''' </summary>
    Sub New(ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "")
    End Sub

    ''' <summary>
    ''' File rows come from the BudgetFile handler's FindListSecureByParentGuidForDisplay for this
    ''' budget group, so which rows appear is decided there; no rows gives an empty list, not
    ''' Nothing.
    ''' </summary>
    Public Function FindListSecureByParentGuidForDisplay(BudgetGroupGuid As String) As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim returnList = New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim dbList = Connection.Database.TableHandlers.BudgetFile.FindListSecureByParentGuidForDisplay(BudgetGroupGuid, VbmBudgetFileType.Workbook)
        For i = 0 To dbList.Count - 1
            Dim addMe As New VbmBudgetFileItemHelperWorkbook()
            addMe.File = dbList(i)
            ' The workbook is looked up by the file row's FileGuid, which is the link from the
            ' file row to its workbook row, not by the file row's own Guid.
            addMe.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(dbList(i).FileGuid)
            returnList.Add(addMe)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Every workbook-type file, with no filter.
    ''' </summary>
    Public Function FindList() As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim returnList = New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim dbList = Connection.Database.TableHandlers.BudgetFile.FindListByFileType(VbmBudgetFileType.Workbook)
        For i = 0 To dbList.Count - 1
            Dim addMe As New VbmBudgetFileItemHelperWorkbook()
            addMe.File = dbList(i)
            addMe.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(dbList(i).FileGuid)
            returnList.Add(addMe)
        Next
        Return returnList
    End Function


    ''' <summary>
    ''' Returns the same rows as FindList, all workbook-type files; GetLookupData builds its rows
    ''' from this method.
    ''' </summary>
    Public Function FindListForManager() As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim returnList = New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim dbList = Connection.Database.TableHandlers.BudgetFile.FindListByFileType(VbmBudgetFileType.Workbook)
        For i = 0 To dbList.Count - 1
            Dim addMe As New VbmBudgetFileItemHelperWorkbook()
            addMe.File = dbList(i)
            addMe.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(dbList(i).FileGuid)
            returnList.Add(addMe)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Workbook-type files whose parent matches ParentGuid, each paired with its workbook.
    ''' </summary>
    Public Function FindListByParentGuid(ParentGuid As String) As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim returnList = New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim dbList = Connection.Database.TableHandlers.BudgetFile.FindListByParentAndFileType(ParentGuid, VbmBudgetFileType.Workbook)
        For i = 0 To dbList.Count - 1
            Dim addMe As New VbmBudgetFileItemHelperWorkbook()
            addMe.File = dbList(i)
            addMe.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(dbList(i).FileGuid)
            returnList.Add(addMe)
        Next
        Return returnList
    End Function


    ''' <summary>
    ''' Workbook-type files linked to the given contact, each paired with its workbook.
    ''' </summary>
    Public Function FindListByContactGuid(ContactGuid As String) As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim returnList = New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim dbList = Connection.Database.TableHandlers.BudgetFile.FindListByContactAndFileType(ContactGuid, VbmBudgetFileType.Workbook)
        For i = 0 To dbList.Count - 1
            Dim addMe As New VbmBudgetFileItemHelperWorkbook()
            addMe.File = dbList(i)
            addMe.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(dbList(i).FileGuid)
            returnList.Add(addMe)
        Next
        Return returnList
    End Function


    Public Function Add(Item As VbmBudgetFileItemHelperWorkbook, Optional ByVal NotesSheet As VbmBudgetWorksheet = Nothing,
                        Optional ByVal IsBatchMode As Boolean = False) As Boolean
        ' Public entry to DatabaseInsert; WriteSafe calls it for new items after setting
        ' DisplayIndex.
        Return DatabaseInsert(Item, NotesSheet, IsBatchMode)
    End Function

    Private Function DatabaseInsert(Item As VbmBudgetFileItemHelperWorkbook, Optional ByVal NotesSheet As VbmBudgetWorksheet = Nothing,
                                    Optional ByVal IsBatchMode As Boolean = False) As Boolean
        ' The transaction is opened before any write, so the workbook, file, audit and
        ' user-defined field rows are kept or discarded together.
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            ' Any step returning False jumps to ErrorHandler and rolls back. An exception is
            ' logged as a warning and falls through to the same rollback, so the caller gets False
            ' in both cases.
            If Not Connection.Database.TableHandlers.BudgetWorkbook.Add(Item.Workbook) Then GoTo ErrorHandler
            ' The workbook row is written first and the file row is then pointed at its Guid, so
            ' BudgetFile.Add stores the link to the workbook.
            Item.File.FileGuid = Item.Workbook.Guid
            If Not Connection.Database.TableHandlers.BudgetFile.Add(Item.File) Then GoTo ErrorHandler
            ' The optional NotesSheet is passed on to the insert audit entry.
            If Not Connection.Database.TableHandlers.Auditing.LogInsert(Item, NotesSheet) Then GoTo ErrorHandler
            Dim handler As DatabaseHandlerUserDefinedFieldBudgetItemValue = Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue
            Dim itemObject As New SytarelBudgetObject(Item)
            ' User-defined field values for the new object are created from the map, with an empty
            ' string as second argument; failure aborts the whole insert.
            If Not handler.AddFromMap(itemObject, String.Empty) Then GoTo ErrorHandler
            ' Skipped in batch mode; otherwise a failed synchronisation record rolls back the
            ' insert.
            If Not IsBatchMode Then If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorHandler
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
ErrorHandler:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function


    Public Function Delete(Item As VbmBudgetFileItemHelperWorkbook,
                           Optional ByVal IsAudit As Boolean = True,
                           Optional ByVal IsBatchMode As Boolean = False) As Boolean
        Return DatabaseDelete(Item, IsAudit, IsBatchMode)
    End Function

    Private Function DatabaseDelete(Item As VbmBudgetFileItemHelperWorkbook,
                                    Optional ByVal IsAudit As Boolean = True,
                                    Optional ByVal IsBatchMode As Boolean = False) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            ' Rows are removed in order: file first, then workbook, then budget users and notes
            ' keyed by the file's Guid. Any False aborts and rolls back everything done before it.
            If Not Connection.Database.TableHandlers.BudgetFile.Delete(Item.File) Then GoTo ErrorHandler
            If Not Connection.Database.TableHandlers.BudgetWorkbook.Delete(Item.Workbook) Then GoTo ErrorHandler
            If Not Connection.Database.TableHandlers.BudgetUser.Delete(Item.File.Guid, False) Then GoTo ErrorHandler
            If Not Connection.Database.TableHandlers.Notes.DeleteByFileGuid(Item.File.Guid) Then GoTo ErrorHandler
            ' The owning budget is resolved through Item.Budget(Connection), and the deletion is
            ' audited against that budget's Guid with the file's name.
            Dim oBudget As VbmBudgetItem = Item.Budget(Connection)
            If Not Connection.Database.TableHandlers.Auditing.LogDelete(IsAudit, oBudget.Guid, Item.File.Name, VbmBudgetObjectStyle.Workbook) Then GoTo ErrorHandler
            ' The last argument to DeleteWorkbookLedgerData is Not IsPreserveLedgerData. It is
            ' True only when the file's budget group is an adjustment group and the workbook's
            ' DeleteAction is PreserveLedgerData; in every other case False is passed. WriteSafe
            ' computes the same flag when a profile changes.
            Dim IsPreserveLedgerData As Boolean = True
            Dim oTargetBudget = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Item.File.BudgetGroupGuid)
            If oTargetBudget.IsAdjustmentGroup And Item.Workbook.DeleteAction = VbmWorkbookDeleteAction.PreserveLedgerData Then
                IsPreserveLedgerData = False
            End If
            ' The profile, and its extension detail for this product code, are loaded from the
            ' file's ProfileGuid and handed to GEM along with the workbook Guid.
            Dim oProfile = Connection.Database.TableHandlers.Profile.FindByGuid(Item.File.ProfileGuid)
            Dim GemProfileDetail As SytarelExtensionModuleProfileDetail = Connection.Database.TableHandlers.ProfileExtend.GetDetail(Item.File.ProfileGuid, Connection.FentenoProductCode)
            If Not Connection.GEM.Active.DeleteWorkbookLedgerData(Item.Workbook.Guid, oProfile, GemProfileDetail, Not IsPreserveLedgerData) Then GoTo ErrorHandler
            ' The GEM-side workbook is removed only after its ledger data call has succeeded.
            If Not Connection.GEM.Active.DeleteWorkbook(Item.Workbook.Guid) Then GoTo ErrorHandler
            SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
            ' User-defined field values are keyed by the file row's Guid, not by the workbook
            ' Guid.
            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.DeleteObject(Item.File.Guid) Then GoTo ErrorHandler
            If Not IsBatchMode Then If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorHandler

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
ErrorHandler:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Update(Item As VbmBudgetFileItemHelperWorkbook,
                           Optional ByVal AdditionalAuditInformation As VbmAuditMessageStyle = VbmAuditMessageStyle.IsInvalid,
                           Optional ByVal IsBatchMode As Boolean = False,
                           Optional ByVal NotesSheet As VbmBudgetWorksheet = Nothing) As Boolean


        Return DatabaseUpdate(Item, AdditionalAuditInformation, IsBatchMode, NotesSheet)

    End Function

    Private Function DatabaseUpdate(Item As VbmBudgetFileItemHelperWorkbook, AdditionalAuditInformation As VbmAuditMessageStyle,
                                    Optional ByVal IsBatchMode As Boolean = False,
                                    Optional ByVal NotesSheet As VbmBudgetWorksheet = Nothing) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            ' The stored version is read before anything is written, so LogUpdate can compare the
            ' old item with the new one; if no row has that Guid, oBudget is Nothing.
            Dim oBudget As VbmBudgetFileItemHelperWorkbook = FindByGuid(Item.File.Guid)

            ' IsInvalid is the default and means no extra audit line. Transferred, Dispatched and
            ' Received each put their message key in MessageValue1; any other style is logged with
            ' MessageValue1 as the new VbmAuditItem left it.
            If AdditionalAuditInformation <> VbmAuditMessageStyle.IsInvalid Then
                Dim oAudit As New VbmAuditItem(Item.File.Guid, Item.File.Name, VbmBudgetObjectStyle.Workbook)
                oAudit.MessageType = AdditionalAuditInformation
                Select Case oAudit.MessageType
                    Case VbmAuditMessageStyle.Transferred : oAudit.MessageValue1 = "@BGT_TFEROK"
                    Case VbmAuditMessageStyle.Dispatched : oAudit.MessageValue1 = "@DISPATCHED"
                    Case VbmAuditMessageStyle.Received : oAudit.MessageValue1 = "@RECIEVED"
                End Select
                If Not Connection.Database.TableHandlers.Auditing.LogInsert(oAudit) Then GoTo ErrorHandler
            End If
            ' The file row is updated first, with the batch flag and True as arguments, then the
            ' workbook row; both must succeed before the change is audited.
            If Not Connection.Database.TableHandlers.BudgetFile.Update(Item.File, IsBatchMode, True) Then GoTo ErrorHandler
            If Not Connection.Database.TableHandlers.BudgetWorkbook.Update(Item.Workbook, IsBatchMode) Then GoTo ErrorHandler
            If Not Connection.Database.TableHandlers.Auditing.LogUpdate(oBudget, Item, NotesSheet) Then GoTo ErrorHandler
            If Not IsBatchMode Then If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorHandler

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
ErrorHandler:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Builds a backslash path from the budget down to the given group by walking ParentGuid links
    ''' upward. For example, group Sub under group Top under budget Main gives Main\Top\Sub. A
    ''' broken link puts ??? in place of the missing part, and an unknown starting Guid returns just
    ''' ???. More than 1000 steps up returns an empty string, which ends a loop in the parent links.
    ''' </summary>
    Private Function PathToBudget(Guid As String) As String
        Dim oGrp As VbmBudgetGroupItem
        Dim i As Integer
        oGrp = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
        If oGrp Is Nothing Then Return "???"
        PathToBudget = oGrp.Name
        Do Until oGrp.ParentType = VbmBudgetGroupParentType.Budget
            oGrp = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oGrp.ParentGuid)
            If oGrp Is Nothing Then Return "???\" & PathToBudget
            PathToBudget = oGrp.Name & "\" & PathToBudget
            i += 1
            If i > 1000 Then Return ""
        Loop
        If oGrp Is Nothing Then Return "???\" & PathToBudget
        ' After the loop the group's parent is a budget, so the budget is looked up from
        ' ParentGuid and its name prefixed; a missing budget yields ??? instead.
        If oGrp.ParentType = VbmBudgetGroupParentType.Budget Then
            Dim oBdg As VbmBudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(oGrp.ParentGuid)
            If oBdg Is Nothing Then Return "???\" & PathToBudget
            Return oBdg.Name & "\" & PathToBudget
        Else
            Return "???\" & PathToBudget
        End If
    End Function

    ''' <summary>
    ''' Linear scan of plain file rows for the first whose FileGuid matches; returns -1 when none
    ''' does or the list is empty.
    ''' </summary>
    Public Function FindIndexByFileGuid(Item As List(Of VbmBudgetFileItem), FileGuid As String) As Integer
        For i As Integer = 0 To Item.Count - 1
            If Item(i).FileGuid = FileGuid Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Same scan over helper items, returning the first matching item itself, or Nothing.
    ''' </summary>
    Public Function FindByFileGuid(Item As List(Of VbmBudgetFileItemHelperWorkbook), FileGuid As String) As VbmBudgetFileItemHelperWorkbook
        For i As Integer = 0 To Item.Count - 1
            If Item(i).File.FileGuid = FileGuid Then Return Item(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Helper-item overload of the index search; returns -1 when absent.
    ''' </summary>
    Public Function FindIndexByFileGuid(Item As List(Of VbmBudgetFileItemHelperWorkbook), FileGuid As String) As Integer
        For i As Integer = 0 To Item.Count - 1
            If Item(i).File.FileGuid = FileGuid Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Unlike the finders above, this returns Nothing rather than an empty list when the data
    ''' integrity query returns Nothing or no rows, because the result list is only created once a
    ''' first row is seen.
    ''' </summary>
    Public Function FindArrayWorkbookFileByProfileGuid(ProfileGuid As String) As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim rtn As VbmBudgetFileItemHelperWorkbook
        Dim rtnArray As List(Of VbmBudgetFileItemHelperWorkbook) = Nothing
        Dim myArrayList As New List(Of VbmBudgetFileItem)
        myArrayList = Connection.Database.TableHandlers.BudgetFile.FindArrayListForProfileDataIntegrity(ProfileGuid, VbmBudgetFileType.Workbook)
        If myArrayList Is Nothing Then Return Nothing

        For i As Integer = 0 To myArrayList.Count - 1
            If rtnArray Is Nothing Then rtnArray = New List(Of VbmBudgetFileItemHelperWorkbook)
            rtn = New VbmBudgetFileItemHelperWorkbook
            rtn.File = myArrayList(i)
            rtn.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(rtn.File.FileGuid)
            rtnArray.Add(rtn)
        Next
        Return rtnArray
    End Function
    ''' <summary>
    ''' Collects the file rows' own Guid values, not their FileGuid links to the workbook, for the
    ''' workbook-type files under ParentGuid.
    ''' </summary>
    Public Function FindGuidArrayByParentGuid(ParentGuid As String) As List(Of String)
        Dim oArrayList As List(Of VbmBudgetFileItem) = Connection.Database.TableHandlers.BudgetFile.FindListByParentAndFileType(ParentGuid, VbmBudgetFileType.Workbook)
        Dim oDIArray As New List(Of String)
        For i As Integer = 0 To oArrayList.Count - 1
            oDIArray.Add(oArrayList(i).Guid)
        Next
        Return oDIArray
    End Function

    ''' <summary>
    ''' Gathers workbook files group by group, in list order. Nothing is returned for a Nothing or
    ''' empty group list, and also when no group yields any file, since rtnArray is only created on
    ''' the first file. Groups whose query returns Nothing are skipped.
    ''' </summary>
    Public Function FindArrayWorkbookFile(DataIntegrityBudgetGroup As List(Of VbmBudgetGroupItem)) As List(Of VbmBudgetFileItemHelperWorkbook)
        If DataIntegrityBudgetGroup Is Nothing Then Return Nothing
        If DataIntegrityBudgetGroup.Count = 0 Then Return Nothing
        Dim oGrp As VbmBudgetGroupItem
        Dim rtn As VbmBudgetFileItemHelperWorkbook
        Dim rtnArray As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim oArrayList As New List(Of VbmBudgetFileItem)
        For i As Integer = 0 To DataIntegrityBudgetGroup.Count - 1
            oGrp = DataIntegrityBudgetGroup(i)
            oArrayList = Connection.Database.TableHandlers.BudgetFile.FindArrayListForBudgetGroupDataIntegrity(oGrp.Guid, VbmBudgetFileType.Workbook)
            If Not oArrayList Is Nothing Then
                For j As Integer = 0 To oArrayList.Count - 1
                    If rtnArray Is Nothing Then rtnArray = New List(Of VbmBudgetFileItemHelperWorkbook)
                    rtn = New VbmBudgetFileItemHelperWorkbook
                    rtn.File = oArrayList(j)
                    rtn.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(rtn.File.FileGuid)
                    rtnArray.Add(rtn)
                Next j
            End If
        Next i
        Return rtnArray
    End Function

    ''' <summary>
    ''' Recomputes ProcessingStatus for every workbook file. The status is Ready only when the file
    ''' status allows transfer and the workbook has at least one worksheet; otherwise it is
    ''' NotReady. For example, a transferable status with zero worksheets gives NotReady.
    ''' </summary>
    Public Function ResetProcessingStatusAll() As Boolean
        Dim allWorkbookFileItem As List(Of VbmBudgetFileItemHelperWorkbook) = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindList
        Try
            For i As Integer = 0 To allWorkbookFileItem.Count - 1
                If Connection.Database.TableHandlers.FileStatus.FindByGuid(allWorkbookFileItem(i).File.FileStatusGuid).IsTransferAllowed Then
                    If allWorkbookFileItem(i).Workbook.Worksheets.Count = 0 Then
                        allWorkbookFileItem(i).File.ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
                    Else
                        allWorkbookFileItem(i).File.ProcessingStatus = VbmBudgetFileProcessingStatus.Ready
                    End If
                Else
                    allWorkbookFileItem(i).File.ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
                End If
                ' Each item is saved in its own batch-mode transaction with no extra audit
                ' message, so no synchronisation record is written. The loop stops at the first
                ' failed save and returns False, and items saved before it stay committed.
                If Not DatabaseUpdate(allWorkbookFileItem(i), VbmAuditMessageStyle.IsInvalid, True) Then Return False
            Next i
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Unable to reset processing status on all workbooks", ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads every workbook file and checks each one, returning the file-row Guid of each file
    ''' whose budget, resolved through Budget(Connection), has the same Guid as BudgetItem. Nothing
    ''' is returned only when the file query itself returns Nothing.
    ''' </summary>
    Public Function FindGuidListByBudget(BudgetItem As VbmBudgetItem) As List(Of String)
        Dim rtnArray As New List(Of String)
        Dim workbookFiles As List(Of VbmBudgetFileItem) = Connection.Database.TableHandlers.BudgetFile.FindListByFileType(VbmBudgetFileType.Workbook)
        Dim itm As VbmBudgetFileItemHelperWorkbook
        If workbookFiles Is Nothing Then Return Nothing
        For i As Integer = 0 To workbookFiles.Count - 1
            itm = New VbmBudgetFileItemHelperWorkbook
            itm.File = workbookFiles(i)
            itm.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(workbookFiles(i).FileGuid)
            If itm.Budget(Connection).Guid = BudgetItem.Guid Then rtnArray.Add(workbookFiles(i).Guid)
        Next
        Return rtnArray
    End Function

    ''' <summary>
    ''' Filters in memory over all workbook files. A row is kept only if its ProfileGuid matches and
    ''' its ProcessingStatus is Validated or Transferred.
    ''' </summary>
    Public Function FindListByProfileWhereValidatedOrTransferred(ProfileGuid As String) As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim rtnArray As New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim workbookFiles As List(Of VbmBudgetFileItem) = Connection.Database.TableHandlers.BudgetFile.FindListByFileType(VbmBudgetFileType.Workbook)
        Dim itm As VbmBudgetFileItemHelperWorkbook
        For i As Integer = 0 To workbookFiles.Count - 1
            If workbookFiles(i).ProfileGuid = ProfileGuid AndAlso (workbookFiles(i).ProcessingStatus = VbmBudgetFileProcessingStatus.Validated Or workbookFiles(i).ProcessingStatus = VbmBudgetFileProcessingStatus.Transferred) Then
                itm = New VbmBudgetFileItemHelperWorkbook
                itm.File = workbookFiles(i)
                itm.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(workbookFiles(i).FileGuid)
                rtnArray.Add(itm)
            End If
        Next
        Return rtnArray
    End Function
    ''' <summary>
    ''' Looks up by the file row's own Guid and returns Nothing if there is no such row;
    ''' DatabaseUpdate and WriteSafe use it to fetch the stored version.
    ''' </summary>
    Public Function FindByGuid(Guid As String) As VbmBudgetFileItemHelperWorkbook
        Dim bfItem As VbmBudgetFileItem
        Dim rtnItem As VbmBudgetFileItemHelperWorkbook
        bfItem = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)
        If bfItem Is Nothing Then Return Nothing
        rtnItem = New VbmBudgetFileItemHelperWorkbook
        rtnItem.File = bfItem
        rtnItem.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(bfItem.FileGuid)
        Return rtnItem
    End Function

    ''' <summary>
    ''' Looks up by the FileGuid link instead, so it finds the file row that points at a given
    ''' workbook.
    ''' </summary>
    Public Function FindByFileGuid(FileGuid As String) As VbmBudgetFileItemHelperWorkbook
        Dim bfItem As VbmBudgetFileItem
        Dim rtnItem As VbmBudgetFileItemHelperWorkbook
        bfItem = Connection.Database.TableHandlers.BudgetFile.FindByFileGuid(FileGuid)
        If bfItem Is Nothing Then Return Nothing
        rtnItem = New VbmBudgetFileItemHelperWorkbook
        rtnItem.File = bfItem
        rtnItem.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(bfItem.FileGuid)
        Return rtnItem
    End Function


    ''' <summary>
    ''' Checks the two foreign keys a file needs and returns the problems found as WriteSafeResult
    ''' flags added together; 0 means none. A ContactGuid naming no contact is cleared on the item
    ''' itself, so the later write stores no contact, and an empty ContactGuid is not checked. A
    ''' missing profile is flagged but left unchanged.
    ''' </summary>
    Private Function DataIntegrityCheck(Item As VbmBudgetFileItemHelperWorkbook) As WriteSafeResult
        Dim rtn As WriteSafeResult = 0
        If Item.File.ContactGuid <> "" Then
            If Connection.Database.TableHandlers.Contact.FindByGuid(Item.File.ContactGuid) Is Nothing Then
                Item.File.ContactGuid = ""
                rtn += WriteSafeResult.InvalidContactDetected
            End If
        End If
        If Connection.Database.TableHandlers.Profile.FindByGuid(Item.File.ProfileGuid) Is Nothing Then
            rtn += WriteSafeResult.InvalidProfileDetected
        End If
        Return rtn
    End Function


    ''' <summary>
    ''' Inserts the item when no file row has its Guid and otherwise updates it. The result is
    ''' AddedSuccessfully or UpdatedSuccessfully combined with any DataIntegrityCheck or
    ''' BudgetChanged flags, or Failed. For example, a new item with an unknown contact and a valid
    ''' profile returns AddedSuccessfully Or InvalidContactDetected and is stored with no contact.
    ''' </summary>
    Public Function WriteSafe(Item As VbmBudgetFileItemHelperWorkbook, Optional ByVal IsBatchMode As Boolean = False) As WriteSafeResult
        Dim intFkRecordNotPresent As WriteSafeResult = DataIntegrityCheck(Item)
        ' A missing profile stops here, before any transaction is opened or any write is made.
        If intFkRecordNotPresent And WriteSafeResult.InvalidProfileDetected Then Return WriteSafeResult.Failed Or WriteSafeResult.InvalidProfileDetected

        Dim rtn As WriteSafeResult
        Dim oExisting As VbmBudgetFileItemHelperWorkbook
        Dim oProfile As VbmProfileItem
        Dim oETE As SytarelExtensionModuleProfileDetail
        Dim oBudgetGroup As VbmBudgetGroupItem
        Dim WorkbookIsPreserveLedgerData As Boolean

        ' This outer transaction surrounds the Add or Update call, which begin and end their own
        ' transactions through the same Fenteno calls, together with the extra steps here.
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            oExisting = FindByGuid(Item.File.Guid)
            If oExisting Is Nothing Then
                'Add
                Item.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetMaxDisplayIndexByBudgetGroupGuid(Item.File.BudgetGroupGuid, VbmBudgetFileType.Workbook)
                ' A new file goes to the end of its group, one past the current highest workbook
                ' DisplayIndex there.
                Item.File.DisplayIndex += 1
                If Not Add(Item) Then GoTo ErrorHandler
                ' Default users are added after the insert, keyed by the new file Guid and its
                ' budget group.
                If Not Connection.Database.TableHandlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Workbook, Item.File.Guid, Item.File.BudgetGroupGuid) Then GoTo ErrorHandler
                rtn = WriteSafeResult.AddedSuccessfully Or intFkRecordNotPresent
            Else
                'Update
                'If Content has changed (new profile) Then Delete Ledger Data in GEM
                If oExisting.File.ProfileGuid <> Item.File.ProfileGuid Then
                    ' When the profile changes, the ledger data GEM holds for the old workbook is
                    ' deleted under the old profile and its extension detail. The flag passed is
                    ' True only for an adjustment group whose workbook DeleteAction is
                    ' PreserveLedgerData.
                    oProfile = Connection.Database.TableHandlers.Profile.FindByGuid(oExisting.File.ProfileGuid)
                    oETE = Connection.Database.TableHandlers.ProfileExtend.GetDetail(oExisting.File.ProfileGuid, Connection.FentenoProductCode)
                    oBudgetGroup = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oExisting.File.BudgetGroupGuid)
                    WorkbookIsPreserveLedgerData = False
                    If oBudgetGroup.IsAdjustmentGroup Then
                        WorkbookIsPreserveLedgerData = oExisting.Workbook.DeleteAction = VbmWorkbookDeleteAction.PreserveLedgerData
                    End If
                    If Not Connection.GEM.Active.DeleteWorkbookLedgerData(oExisting.Workbook.Guid, oProfile, oETE, WorkbookIsPreserveLedgerData) Then GoTo ErrorHandler
                End If
                ' Moving to another group places the file last there. Staying in the same group
                ' reloads the stored DisplayIndex, overriding whatever value the caller set.
                If oExisting.File.BudgetGroupGuid <> Item.File.BudgetGroupGuid Then
                    Item.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetMaxDisplayIndexByBudgetGroupGuid(Item.File.BudgetGroupGuid, VbmBudgetFileType.Workbook)
                    Item.File.DisplayIndex += 1
                Else
                    Item.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetDisplayIndexByGuid(Item.File.Guid)
                End If
                ' Updated without an extra audit message, passing the caller's batch flag through.
                If Not Update(Item, , IsBatchMode) Then GoTo ErrorHandler
                If oExisting.File.BudgetGroupGuid <> Item.File.BudgetGroupGuid Then
                    ' The group the file left is reordered through OrderFix once the update has
                    ' moved the file out of it.
                    Connection.Database.TableHandlers.BudgetFile.OrderFix(oExisting.File.BudgetGroupGuid, VbmBudgetFileType.Workbook, False)
                    ' If the move also changes the owning budget, BudgetChanged is added to the
                    ' result and the user-defined field values move to the new budget; a failed
                    ' move rolls everything back.
                    If oExisting.Budget(Connection).Guid <> Item.Budget(Connection).Guid Then
                        intFkRecordNotPresent = intFkRecordNotPresent Or WriteSafeResult.BudgetChanged
                        If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.MoveToNewBudget(New SytarelBudgetObject(Item), Item.Budget(Connection).Guid) Then GoTo ErrorHandler
                    End If
                    ' A synchronisation record is written after any group move, even in batch
                    ' mode, and its result does not affect the outcome.
                    Connection.WriteSynchronisationRecord()
                End If

                rtn = WriteSafeResult.UpdatedSuccessfully Or intFkRecordNotPresent
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            ' An exception is logged and then rolled back like any failed step, giving Failed.
            GoTo ErrorHandler
        End Try
CommitTransactAndReturnResult:
        ' Reached only when the Try block finishes without jumping to ErrorHandler.
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Return rtn
ErrorHandler:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return WriteSafeResult.Failed
    End Function

    ''' <summary>
    ''' The rows of the lookup dialog: one a file, in the manager's order.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic)
        ' Names and Guids are both built from this one list in the same order, so the nth name
        ' belongs to the nth Guid.
        Dim List As List(Of VbmBudgetFileItemHelperWorkbook) = FindListForManager()
        LookupDataFill(Detail, List.ConvertAll(Function(i) i.File.Name), List.ConvertAll(Function(i) i.File.Guid), Nothing)
    End Sub


End Class

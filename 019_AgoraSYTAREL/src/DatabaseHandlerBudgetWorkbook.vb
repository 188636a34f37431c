' Reads and writes budget workbook records through ADODB recordsets, and keeps each workbook's
' worksheet rows in step through the worksheet table handler. Every read path maps rows through
' ReadHelper, then loads each workbook's worksheets only after the recordset is closed. Insert,
' update and delete each run in one connection transaction that commits only if every step
' succeeds and otherwise rolls back. Non-batch writes end by writing the system last-update record
' and a synchronisation record. Persist writes all rows to XML and Restore reads them back,
' inserting in batch mode and writing those markers once at the end.
Imports System.Collections.Generic
Imports System.IO.Path
Imports System.Xml
Imports Agora.Needle
Imports ADODB

Public Class DatabaseHandlerBudgetWorkbook

    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' The literal string is handed to the base handler, and TableName and TableNameBase used below
    ''' come from that base.
    ''' </summary>
    Public Sub New(ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmWorkbook")
    End Sub

    ''' <summary>
    ''' Maps the recordset's current row to a new workbook without moving the cursor. A DBNull in
    ''' any field except FileImage fails its CStr, CBool or CInt conversion and throws; each caller
    ''' catches that and returns Nothing.
    ''' </summary>
    Private Function ReadHelper(rs As Recordset) As VbmBudgetWorkbook

        Dim pItem As VbmBudgetWorkbook

        pItem = New VbmBudgetWorkbook()

        ' TrimEnd drops trailing spaces the column may hold, so the Guid matches the keys used
        ' elsewhere.
        pItem.Guid = CStr(rs.Fields("Guid").Value()).TrimEnd()
        pItem.Name = CStr(rs.Fields("Name").Value()).TrimEnd()
        pItem.NotesWorksheet = CStr(rs.Fields("NotesWorksheet").Value()).TrimEnd()

        Try
            ' A failed read of the binary image is retried once after a forced garbage collection.
            ' If the retry also throws, the exception reaches the caller's catch.
            If (rs.Fields("FileImage").Value IsNot DBNull.Value) Then pItem.FileImage = DirectCast(rs.Fields("FileImage").Value, Byte())
        Catch pException As Exception
            System.GC.Collect()
            If (rs.Fields("FileImage").Value IsNot DBNull.Value) Then pItem.FileImage = DirectCast(rs.Fields("FileImage").Value, Byte())
        End Try

        pItem.IsRoughBook = CBool(rs.Fields("IsRoughBook").Value)
        pItem.TransferAsStyle = CType(CInt(rs.Fields("TransferAsStyle").Value), VbmWorkbookTransferAsStyle)
        pItem.DeleteAction = CType(CInt(rs.Fields("DeleteAction").Value), VbmWorkbookDeleteAction)

        Return pItem

    End Function

    ''' <summary>
    ''' Returns the first matching workbook with its worksheets loaded, or Nothing when there is no
    ''' row or the read fails.
    ''' </summary>
    Private Function GetResultSingle(SqlCommand As String) As VbmBudgetWorkbook

        Dim rs As Recordset = Nothing
        Dim pItem As VbmBudgetWorkbook
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)
            If rs.EOF Then Return Nothing
            pItem = ReadHelper(rs)
        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, pException.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
        If (pItem Is Nothing) Then Return pItem
        Try
            ' Runs after RecordSetWrapup, so the workbook's recordset is already closed when the
            ' worksheet query runs. Any failure here is swallowed, and the workbook is still
            ' returned with whatever Worksheets value it was built with.
            pItem.Worksheets = Connection.Database.TableHandlers.BudgetWorksheet.FindByWorkbookGuid(pItem.Guid)
        Catch
        End Try
        Return pItem

    End Function

    ''' <summary>
    ''' Returns Nothing when the read fails, which differs from the empty list returned when no row
    ''' matches.
    ''' </summary>
    Private Function GetResultList(SqlCommand As String) As List(Of VbmBudgetWorkbook)

        Dim pReturn As New List(Of VbmBudgetWorkbook)
        Dim rs As Recordset = Nothing
        Dim i As Integer
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)
            While Not rs.EOF
                pReturn.Add(ReadHelper(rs))
                rs.MoveNext()
            End While
        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, pException.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
        If (pReturn.Count = 0) Then Return pReturn
        ' The loop sits inside one Try, so the first exception stops it. Workbooks after that
        ' point keep their default Worksheets.
        Try
            For i = 0 To pReturn.Count - 1
                pReturn(i).Worksheets = Connection.Database.TableHandlers.BudgetWorksheet.FindByWorkbookGuid(pReturn(i).Guid)
            Next
        Catch
        End Try
        Return pReturn

    End Function

    ''' <summary>
    ''' Keys the results by Guid. A duplicate Guid makes Add throw, and the whole call then returns
    ''' Nothing.
    ''' </summary>
    Private Function GetResultSortedList(SqlCommand As String) As SortedList(Of String, VbmBudgetWorkbook)

        Dim rs As Recordset = Nothing
        Dim pReturn As SortedList(Of String, VbmBudgetWorkbook)
        Dim pItem As VbmBudgetWorkbook
        Dim i As Integer
        pReturn = New SortedList(Of String, VbmBudgetWorkbook)
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)
            While Not rs.EOF
                pItem = ReadHelper(rs)
                pReturn.Add(pItem.Guid, pItem)
                rs.MoveNext()
            End While
        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, pException.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
        If (pReturn.Count = 0) Then Return pReturn
        Try
            For i = 0 To pReturn.Count - 1
                ' Values(i) follows the sorted key order, not the order in which rows were read.
                pReturn.Values(i).Worksheets = Connection.Database.TableHandlers.BudgetWorksheet.FindByWorkbookGuid(pReturn.Values(i).Guid)
            Next
        Catch
        End Try
        Return pReturn

    End Function

    Public Function Add(Item As VbmBudgetWorkbook) As Boolean
        Return Me.DatabaseInsert(Item, False)
    End Function

    ''' <summary>
    ''' In batch mode the last-update and synchronisation writes are skipped, leaving the caller to
    ''' write them once for the whole batch.
    ''' </summary>
    Private Function DatabaseInsert(Item As VbmBudgetWorkbook, Optional IsBatchMode As Boolean = False) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Dim i As Integer

        Try
            ' A workbook with no Guid gets one serialised from the connection's date-time before
            ' the insert, so the caller's object carries the new key afterwards.
            If Item.Guid = "" Then Item.Guid = SytarelMain.oNeedle.GetSerialisedString(Connection.GetDateTime())

            ' The values follow the table's column order: Guid, Name, NotesWorksheet, FileImage,
            ' IsRoughBook, TransferAsStyle, DeleteAction. The literal "0" holds the FileImage
            ' position and is overwritten just below.
            Dim myHandler = New SqlHandlerInsert(TableName)
            myHandler.AddValue(Item.Guid, False)
            myHandler.AddValue(Item.Name, False)
            myHandler.AddValue(Item.NotesWorksheet, False)
            myHandler.AddValue("0", True)
            myHandler.AddValue(Item.IsRoughBook, False)
            myHandler.AddValue(CInt(Item.TransferAsStyle), False)
            myHandler.AddValue(CInt(Item.DeleteAction), False)
            If (myHandler.Execute(Connection.Object, Connection.FentenoProductCode)) Then

                ' Doubling single quotes keeps the Guid a valid SQL literal; for example ab'c
                ' becomes 'ab''c'.
                Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"

                Dim rs As Recordset = Nothing
                Try
                    SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                    SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, False)
                    ' The binary image is written through an updatable recordset on the row just
                    ' inserted, not through the insert statement.
                    rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
                    rs.Update()
                    SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
                Catch pException As Exception
                    SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
                    SytarelMain.oAgora.Debug.Warning("Unable to update record", TableName, pException.Message)
                    GoTo badreturn
                End Try

                ' Each worksheet is inserted inside this same transaction, so one failed worksheet
                ' rolls back the workbook row as well.
                For i = 0 To Item.Worksheets.Count - 1
                    If (Not Connection.Database.TableHandlers.BudgetWorksheet.DatabaseInsert(Item.Worksheets(i), False)) Then GoTo badreturn
                Next

                If (Not IsBatchMode) Then
                    If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) Then GoTo badreturn
                    If Not Connection.WriteSynchronisationRecord() Then GoTo badreturn
                End If

                SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
                Return True

            End If

        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning(pException.Message)
        End Try
' Reached by every GoTo, by an insert Execute that returns False, and by any caught exception. All
' of them roll back and return False.
badreturn:  SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    Public Function Delete(Item As VbmBudgetWorkbook) As Boolean
        Return Me.DatabaseDelete(Item)
    End Function

    ''' <summary>
    ''' The workbook row is deleted first and its worksheets second, both under one transaction. A
    ''' failure in either step leaves both tables unchanged.
    ''' </summary>
    Private Function DatabaseDelete(Item As VbmBudgetWorkbook) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim myHandler As New SqlHandlerDelete(TableName)
            myHandler.AddWhereValue("Guid", Item.Guid, "=")
            If (Not myHandler.Execute(Connection.Object, Connection.FentenoProductCode)) Then GoTo badreturn

            ' The workbook Guid is passed to remove all worksheets belonging to it. The False
            ' argument is that handler's own flag.
            If Not Connection.Database.TableHandlers.BudgetWorksheet.Delete(Item.Guid, False) Then GoTo badreturn
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) Then GoTo badreturn
            If Not Connection.WriteSynchronisationRecord() Then GoTo badreturn

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning(pException.Message)
        End Try
badreturn:  SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    Public Function Update(Item As VbmBudgetWorkbook, Optional IsBatchMode As Boolean = False) As Boolean
        Return Me.DatabaseUpdate(Item, IsBatchMode)
    End Function

    ''' <summary>
    ''' Rewrites only the FileImage column, leaving other fields and worksheets untouched, but still
    ''' writes the update markers. When no row has that Guid, setting the field on the empty
    ''' recordset fails, and the change rolls back.
    ''' </summary>
    Public Function DatabaseUpdateFileImageOnly(Item As VbmBudgetWorkbook) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"

            Dim rs As Recordset = Nothing
            Try
                SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, False)
                rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
                rs.Update()
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
            Catch pException As Exception
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
                SytarelMain.oAgora.Debug.Warning("Unable to update record", TableName, pException.Message)
                GoTo badreturn
            End Try

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) Then GoTo badreturn
            If Not Connection.WriteSynchronisationRecord() Then GoTo badreturn

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning(pException.Message)
        End Try
badreturn:  SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Overwrites every column except Guid, which stays the lookup key, and then hands the
    ''' worksheet list to the worksheet handler to bring the stored rows in line.
    ''' </summary>
    Private Function DatabaseUpdate(Item As VbmBudgetWorkbook, Optional IsBatchMode As Boolean = False) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"

            Dim rs As Recordset = Nothing
            Try
                SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, False)
                rs.Fields("Name").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.Name)
                rs.Fields("NotesWorksheet").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.NotesWorksheet)
                rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
                rs.Fields("IsRoughBook").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.IsRoughBook)
                rs.Fields("TransferAsStyle").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(CInt(Item.TransferAsStyle))
                rs.Fields("DeleteAction").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(CInt(Item.DeleteAction))
                rs.Update()
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
            Catch pException As Exception
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
                SytarelMain.oAgora.Debug.Warning("Unable to update record", TableName, pException.Message)
                GoTo badreturn
            End Try

            ' Runs after the workbook row is saved and inside the same transaction. IsBatchMode is
            ' passed on, so the worksheet handler can also skip its own marker writes.
            If Not Connection.Database.TableHandlers.BudgetWorksheet.UpdateWorksheets(Item.Guid, Item.Worksheets, IsBatchMode) Then GoTo badreturn
            If Not IsBatchMode Then
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) Then GoTo badreturn
                If Not Connection.WriteSynchronisationRecord() Then GoTo badreturn
            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch pException As Exception
            SytarelMain.oAgora.Debug.Warning(pException.Message)
        End Try
badreturn:  SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    Public Function FindByGuid(Guid As String) As VbmBudgetWorkbook
        Return Me.GetResultSingle("SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' Gives every existing row the value 0 in IsRoughBook, TransferAsStyle and DeleteAction, so
    ''' ReadHelper's CBool and CInt calls do not meet nulls. The enum fields therefore read back as
    ''' the member whose value is 0.
    ''' </summary>
    Public Function UpgradeSchemaFrom1To2ForData() As Boolean

        Dim SqlCommand As String = "UPDATE " & TableName & " SET " & _
                                    "IsRoughBook = 0, " & _
                                    "TransferAsStyle = 0, " & _
                                    "DeleteAction = 0"

        If (Not SytarelMain.oAgora.Fenteno.ConnectionExecute(Connection.Object, SqlCommand, False)) Then
            SytarelMain.oAgora.Debug.Warning("Error updating schema", SqlCommand)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rows are ordered by Guid, so repeated backups of the same data write items in the same
    ''' order.
    ''' </summary>
    Public Function Persist(Writer As XmlTextWriter, WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Dim i As Integer

        Dim pItems As List(Of VbmBudgetWorkbook)

        pItems = Me.GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")

        Writer.WriteStartElement(TableNameBase)
        ' Restore reads this Count attribute as attribute 0 to know how many Item elements follow.
        Writer.WriteAttributeString("Count", pItems.Count.ToString())
        For i = 0 To pItems.Count - 1
            Writer.WriteStartElement("Item")
            pItems(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Return True

    End Function

    ''' <summary>
    ''' Expects the reader to be positioned on the element written by Persist, with Count as its
    ''' first attribute.
    ''' </summary>
    Public Function Restore(Reader As XmlTextReader, BackupVersion As Integer, WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Dim i As Integer, pCount As Integer, pIndex As Integer
        Dim pLabel As String = ""
        Dim pStatusBarDataItem As GenericStatusBarDataItem = Nothing
        Dim pItem As VbmBudgetWorkbook = Nothing

        pCount = CInt(Reader.GetAttribute(0))
        ' The integer is used as a condition, so a count of 0 skips the loop and the marker writes
        ' and returns True.
        If pCount Then

            ' The two reads step off the start element toward the first Item, which
            ' ReadStartElement below requires.
            Reader.Read()
            Reader.Read()

            For i = 0 To pCount - 1
                ' The status bar item is fetched once, on the first item, and its original text is
                ' kept as the prefix for every progress update.
                If (pStatusBarDataItem Is Nothing) Then
                    pStatusBarDataItem = DirectCast(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                    pLabel = pStatusBarDataItem.Text
                End If
                pIndex += 1
                ' The label is refreshed every 15 items. With 120 items, the 15th shows the label
                ' followed by ( 15/120), with the index padded to the width of the total.
                If pIndex Mod 15 = 0 Then
                    pStatusBarDataItem.Text = pLabel & " (" & pIndex.ToString().PadLeft(pCount.ToString().Length) & "/" & pCount.ToString() & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If
                Reader.ReadStartElement("Item")
                pItem = New VbmBudgetWorkbook()
                pItem.Restore(Reader, BackupVersion, WorkingFolder)
                ' Each item is inserted in batch mode, so markers are not written per item. A
                ' failed insert returns False at once, and items inserted before it stay in the
                ' table.
                If Not Me.DatabaseInsert(pItem, True) Then Return False
                Reader.ReadEndElement()
            Next

            ' The last-update and synchronisation records are written once after all items are
            ' restored.
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) Then GoTo badreturn
            If Not Connection.WriteSynchronisationRecord() Then GoTo badreturn

        End If
        Return True
badreturn:  SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Returns the same TableNameBase that Persist writes as its element name, so a backup section
    ''' can be matched to this handler.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

End Class

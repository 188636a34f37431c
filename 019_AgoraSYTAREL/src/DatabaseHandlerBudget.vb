' Reads and writes the rows of one budget table through ADODB recordsets, and ReadHelper maps each
' row to a VbmBudgetItem. The three Get* helpers run a SQL string and return one item, a list or a
' Guid-keyed sorted list, and turn any failure into Nothing. The public finders build those SQL
' strings, and users without the super-user profile only see budgets linked to them in the
' BudgetUser table. Each change made through DatabaseInsert, DatabaseUpdate or DatabaseDelete runs
' in its own transaction and writes an audit entry. Apart from batch-mode inserts, it also stamps
' the System table's Budget last-update record and writes a synchronisation record. Persist writes
' the rows as XML, Restore reads them back in the same element order, and the upgrade and Reorder
' routines rewrite DisplayIndex or DateDue in place through updatable recordsets.
Imports Agora.Needle.Lookup
Imports Agora.Engine.csEngineConstants
Imports Agora.Needle
Imports System.Xml
Imports Agora.Common.XLSharp

Partial Public Class DatabaseHandlerBudget
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    '*****************************************************************************
    '* Database access functions asking to return results. Get calls
    '*****************************************************************************

    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmBudget")
    End Sub

    ''' <summary>
    ''' Builds an item from the recordset's current row without moving the cursor, so callers
    ''' advance it themselves. String columns lose trailing spaces, which later Guid comparisons
    ''' such as those in Reorder rely on. A NULL in any of these columns makes its cast throw, and
    ''' the calling Get* method's Catch turns that into Nothing.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetItem
        Dim NewItem As New VbmBudgetItem
        With NewItem
            .Guid = CType(rs.Fields("Guid").Value, String).TrimEnd
            .Name = CType(rs.Fields("Name").Value, String).TrimEnd
            .ProfileGuid = CType(rs.Fields("ProfileGuid").Value, String).TrimEnd
            .Version = CType(rs.Fields("Version").Value, Integer)
            .IsAudit = CType(rs.Fields("IsAudit").Value, Boolean)
            .ContactGuid = CType(rs.Fields("ContactGuid").Value, String).TrimEnd
            .DateDue = CType(rs.Fields("DateDue").Value, Date)
            .DisplayIndex = CType(rs.Fields("DisplayIndex").Value, Integer)
            .DispatchPath = CType(rs.Fields("DispatchPath").Value, String).TrimEnd
        End With
        Return NewItem
    End Function

    ''' <summary>
    ''' Returns only the first row of the result and never moves past it. The result is Nothing both
    ''' when no row matches and when the query fails, so callers cannot tell those two cases apart.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetItem
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand)
            ' An empty result is detected here before ReadHelper is called, which would otherwise
            ' read fields on an EOF recordset.
            If rs.EOF Then
                Return Nothing
            End If
            Return ReadHelper(rs)

        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing

        Finally
            ' Runs on every exit, including the early Returns above, so the recordset is always
            ' handed back to RecordSetWrapup.
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty list when no row matches but Nothing when the query or a row conversion
    ''' fails; DeleteProfileGuid and DeleteContactGuid depend on that difference.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetItem)
        Dim Result As New List(Of VbmBudgetItem)
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand)
            Do While rs.EOF = False
                Result.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop
            Return Result
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing

        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Keys each item by its Guid, so the SortedList holds its own key order whatever the ORDER BY
    ''' was. If two rows share a Guid, Add throws, and the whole result becomes Nothing.
    ''' </summary>
    Private Function GetResultSortedList(ByVal SqlCommand As String) As SortedList(Of String, VbmBudgetItem)
        Dim Result As New SortedList(Of String, VbmBudgetItem)
        Dim rs As ADODB.Recordset = Nothing
        Dim nextItem As VbmBudgetItem

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand)
            Do While rs.EOF = False
                nextItem = ReadHelper(rs)
                Result.Add(nextItem.Guid, nextItem)
                rs.MoveNext()
            Loop
            Return Result
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing

        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Super users get every budget; everyone else gets only budgets with a BudgetUser row whose
    ''' ObjectGuid is the budget's Guid and whose UserId is the current user's. Both branches sort
    ''' by DisplayIndex for display.
    ''' </summary>
    Public Function FindListSecureForDisplay() As List(Of VbmBudgetItem)
        Dim sqlCommand As String

        If oAgora.User.ProfileGrantsAccessTo(Me.Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) = True Then
            sqlCommand = "SELECT * FROM " & Me.TableName & " ORDER BY DisplayIndex"
        Else
            sqlCommand = "SELECT b.* FROM " & Me.TableName & " b, " & Me.Connection.Database.TableHandlers.BudgetUser.TableName & " bu " & _
                         "WHERE b.Guid=bu.ObjectGuid AND bu.UserId=" & Me.Connection.Filter.CurrentUser.UserId & " ORDER BY DisplayIndex"
        End If

        Return GetResultList(sqlCommand)
    End Function

    ''' <summary>
    ''' Uses the same access split as FindListSecureForDisplay, but feeds GetResultSortedList. The
    ''' non-super-user join must yield at most one link row per budget for this user; otherwise the
    ''' duplicate Guid key makes the result Nothing.
    ''' </summary>
    Public Function FindListSecureForFilter() As SortedList(Of String, VbmBudgetItem)
        Dim sqlCommand As String

        If oAgora.User.ProfileGrantsAccessTo(Me.Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) = True Then
            sqlCommand = "SELECT * FROM " & Me.TableName & " ORDER BY Guid"
        Else
            sqlCommand = "SELECT b.* FROM " & Me.TableName & " b, " & Me.Connection.Database.TableHandlers.BudgetUser.TableName & " bu " & _
                         "WHERE b.Guid=bu.ObjectGuid AND bu.UserId=" & Me.Connection.Filter.CurrentUser.UserId & " ORDER BY Guid"
        End If

        Return GetResultSortedList(sqlCommand)
    End Function

    ''' <summary>
    ''' Applies no user filtering. GetLookupData uses this list when security is not applied.
    ''' </summary>
    Public Function FindListForManager() As List(Of VbmBudgetItem)
        Return GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY Guid")
    End Function

    Public Function FindListByContactGuid(ByVal ContactGuid As String) As List(Of VbmBudgetItem)
        ' Single quotes are doubled so a value such as O'Neil stays inside the SQL string literal.
        Return GetResultList("SELECT * FROM " & Me.TableName & " WHERE ContactGuid='" & Replace(ContactGuid, "'", "''") & "' ORDER BY Guid")
    End Function

    Public Function FindByGuid(ByVal Guid As String) As VbmBudgetItem
        Return GetResultSingle("SELECT * FROM " & Me.TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' Linear search returning the position of the first item whose Guid equals the argument
    ''' exactly, or -1 when none does, including for an empty list.
    ''' </summary>
    Public Function FindIndexByGuid(ByVal Item As List(Of VbmBudgetItem), ByVal Guid As String) As Integer
        For i As Integer = 0 To Item.Count - 1
            If Item(i).Guid = Guid Then
                Return i
            End If
        Next
        Return -1
    End Function


    '*****************************************************************************
    '* Database access functions asking to modify the database. Add, update, delete calls
    '*****************************************************************************

    ' Process the database inserts for all add functions at table level
    Private Function DatabaseInsert(ByVal Item As VbmBudgetItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        Dim sqlCommand As SqlHandlerInsert

        ' The transaction starts before Try so that both the GoTo failures and a caught exception
        ' fall through to DatabaseInsertError and roll it back.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            ' A blank Guid is replaced with one serialised from the connection's date-time. The
            ' assignment changes the caller's object, so after Add the caller can read the new
            ' Guid.
            If (Item.Guid = "") Then
                Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
            End If
            sqlCommand = New SqlHandlerInsert(Me.TableName)
            ' Values are added in the same column order ReadHelper reads them: Guid, Name,
            ' ProfileGuid, Version, IsAudit, ContactGuid, DateDue, DisplayIndex, DispatchPath.
            sqlCommand.AddValue(Item.Guid, False)
            sqlCommand.AddValue(Item.Name, False)
            sqlCommand.AddValue(Item.ProfileGuid, False)
            sqlCommand.AddValue(Item.Version, False)
            sqlCommand.AddValue(Item.IsAudit, False)
            sqlCommand.AddValue(Item.ContactGuid, False)
            sqlCommand.AddValue(Item.DateDue, False)
            sqlCommand.AddValue(Item.DisplayIndex, False)
            sqlCommand.AddValue(Item.DispatchPath, False)
            If sqlCommand.Execute(Connection.Object, Connection.FentenoProductCode) = False Then GoTo DatabaseInsertError
            ' Batch mode skips the last-update stamp and the synchronisation record; Restore
            ' writes both once after its whole loop instead of once per row.
            If IsBatchMode = False Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then GoTo DatabaseInsertError
                If Connection.WriteSynchronisationRecord() = False Then GoTo DatabaseInsertError
            End If
            ' The audit entry is written in batch mode too, and its failure rolls back the insert.
            If Connection.Database.TableHandlers.Auditing.LogInsert(Item) = False Then GoTo DatabaseInsertError
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

' Reached by every GoTo above and after the Catch, so each failure path ends in a rollback and
' returns False.
DatabaseInsertError:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ' Process the database deletes for all delete functions at table level
    Private Function DatabaseDelete(ByVal Item As VbmBudgetItem) As Boolean
        Dim sqlCommand As SqlHandlerDelete

        ' Delete, last-update stamp, audit entry and synchronisation record commit together; if
        ' any one of them fails, all of them are rolled back.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            sqlCommand = New SqlHandlerDelete(Me.TableName)
            sqlCommand.AddWhereValue("Guid", Item.Guid, "=")
            If sqlCommand.Execute(Connection.Object, Connection.FentenoProductCode) = False Then GoTo DatabaseDeleteError
            If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then GoTo DatabaseDeleteError
            ' Only the audit flag, Guid and Name of the passed item are logged, so the caller's
            ' item should describe the row being deleted.
            If Connection.Database.TableHandlers.Auditing.LogDelete(Item.IsAudit, Item.Guid, Item.Name, VbmBudgetObjectStyle.Budget) = False Then GoTo DatabaseDeleteError
            If Connection.WriteSynchronisationRecord() = False Then GoTo DatabaseDeleteError
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

DatabaseDeleteError:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ' Process the database updates for all update functions at table level
    Private Function DatabaseUpdate(ByVal Item As VbmBudgetItem) As Boolean
        Dim OriginalItem As VbmBudgetItem
        Dim sqlCommand As SqlHandlerUpdate

        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            ' The stored row is read inside the transaction but before the update, so LogUpdate
            ' can compare the old values with the new ones.
            OriginalItem = Me.FindByGuid(Item.Guid)
            sqlCommand = New SqlHandlerUpdate(Me.TableName)
            sqlCommand.AddUpdateValue("Name", Item.Name)
            sqlCommand.AddUpdateValue("Version", Item.Version)
            sqlCommand.AddUpdateValue("ProfileGuid", Item.ProfileGuid)
            sqlCommand.AddUpdateValue("IsAudit", Item.IsAudit)
            sqlCommand.AddUpdateValue("ContactGuid", Item.ContactGuid)
            sqlCommand.AddUpdateValue("DateDue", Item.DateDue)
            sqlCommand.AddUpdateValue("DisplayIndex", Item.DisplayIndex)
            sqlCommand.AddUpdateValue("DispatchPath", Item.DispatchPath)
            ' Guid is only the WHERE key and is never changed by an update.
            sqlCommand.AddWhereValue("Guid", Item.Guid)
            If sqlCommand.Execute(Connection.Object, Connection.FentenoProductCode) = False Then GoTo DatabaseUpdateError
            If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then GoTo DatabaseUpdateError
            If Connection.Database.TableHandlers.Auditing.LogUpdate(OriginalItem, Item) = False Then GoTo DatabaseUpdateError
            If Connection.WriteSynchronisationRecord() = False Then GoTo DatabaseUpdateError
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

DatabaseUpdateError:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function


    ''' <summary>
    ''' Always a single, non-batch insert, so each call commits its own stamp and synchronisation
    ''' record.
    ''' </summary>
    Public Function Add(ByVal Item As VbmBudgetItem) As Boolean
        Return DatabaseInsert(Item)
    End Function

    Public Function Update(ByVal Item As VbmBudgetItem) As Boolean
        Return DatabaseUpdate(Item)
    End Function

    Public Function Delete(ByVal Item As VbmBudgetItem) As Boolean
        Return DatabaseDelete(Item)
    End Function

    '*****************************************************************************
    '* These functions do not enforce field level delete rules
    '*****************************************************************************
    Public Function DeleteProfileGuid(ByVal ProfileGuid As String) As Boolean
        ' Clears ProfileGuid on matching budgets rather than deleting them. Super users affect
        ' every match, while other users only affect budgets linked to them. Each item is updated
        ' in its own transaction, so a failure partway through leaves the earlier items cleared
        ' and returns False.
        Dim TempBudget As List(Of VbmBudgetItem)
        Dim sqlCommand As String = ""

        If oAgora.User.ProfileGrantsAccessTo(Me.Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) = True Then
            sqlCommand = "SELECT * FROM " & Me.TableName & " WHERE ProfileGuid='" & Replace(ProfileGuid, "'", "''") & "'"
        Else
            sqlCommand = "SELECT b.* FROM " & Me.TableName & " b, " & Me.Connection.Database.TableHandlers.BudgetUser.TableName & " bu " & _
                         "WHERE b.ProfileGuid='" & Replace(ProfileGuid, "'", "''") & "' AND b.Guid=bu.ObjectGuid AND bu.UserId=" & Me.Connection.Filter.CurrentUser.UserId
        End If
        TempBudget = GetResultList(sqlCommand)
        ' Nothing means the query failed. An empty list is not a failure: the loop does nothing
        ' and the method returns True.
        If TempBudget Is Nothing Then Return False
        For i As Integer = 0 To TempBudget.Count - 1
            TempBudget(i).ProfileGuid = ""
            If DatabaseUpdate(TempBudget(i)) = False Then
                oAgora.Debug.Warning("Can't update Budget item profile guid", TempBudget(i).Name, ProfileGuid)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Works the same way as DeleteProfileGuid, but for ContactGuid: it clears matching references
    ''' one transaction per budget and stops at the first failed update.
    ''' </summary>
    Public Function DeleteContactGuid(ByVal ContactGuid As String) As Boolean
        Dim TempBudget As List(Of VbmBudgetItem)
        Dim sqlCommand As String = ""

        If oAgora.User.ProfileGrantsAccessTo(Me.Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) = True Then
            sqlCommand = "SELECT * FROM " & Me.TableName & " WHERE ContactGuid='" & Replace(ContactGuid, "'", "''") & "'"
        Else
            sqlCommand = "SELECT b.* FROM " & Me.TableName & " b, " & Me.Connection.Database.TableHandlers.BudgetUser.TableName & " bu " & _
                         "WHERE b.ContactGuid='" & Replace(ContactGuid, "'", "''") & "' AND b.Guid=bu.ObjectGuid AND bu.UserId=" & Me.Connection.Filter.CurrentUser.UserId
        End If
        TempBudget = GetResultList(sqlCommand)
        If TempBudget Is Nothing Then Return False
        For i As Integer = 0 To TempBudget.Count - 1
            TempBudget(i).ContactGuid = ""
            If DatabaseUpdate(TempBudget(i)) = False Then
                oAgora.Debug.Warning("Can't update Budget item contact guid", TempBudget(i).Name, ContactGuid)
                Return False
            End If
        Next

        Return True
    End Function

    '*****************************************************************************
    '* UI functions provide support functions to use this table in and external UI
    '*****************************************************************************

    Public Function Lookup(ByVal SelectedGuid As String, ByVal IsApplySecurity As Boolean) As String

        Try

            ' lu starts as Nothing and is filled through GetLookupData's ByRef parameter before
            ' the title and first column header are set.
            Dim lu As DetailBasic = Nothing
            Me.GetLookupData(lu, IsApplySecurity, SelectedGuid)
            lu.Text = oAgora.Translate("@BGT_BUDGET")
            lu.ColumnHeader(0).Text = oAgora.Translate("@NAME")
            Using frm As New LookupBasic(lu)
                frm.ShowDialog()
                If frm.IsResultValid = False Then
                    Return ""
                End If

                ' The Tag of the selected list view item indexes into lu.Item, and that detail
                ' item's Tag holds the budget Guid. Any exception, such as no selection, is
                ' swallowed and leads to the empty string below.
                Return lu.Item(frm.lvItem.SelectedItems(0).Tag).Tag
            End Using

        Catch
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Writes every row in Guid order, whatever the user's access, as one element named after
    ''' TableNameBase, with a Count attribute and one Item child per budget. Each item writes its
    ''' own content through its Persist method.
    ''' </summary>
    Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Dim persistThis As List(Of VbmBudgetItem)

        persistThis = Me.GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY Guid")
        Writer.WriteStartElement(Me.TableNameBase)                         ' <Budget Count="n">
        ' Count must remain the first attribute, because Restore reads it by index 0 and uses it
        ' as the loop limit.
        Writer.WriteAttributeString("Count", persistThis.Count.ToString)
        For i As Integer = 0 To persistThis.Count - 1
            Writer.WriteStartElement("Item")                               ' <Item>
            persistThis(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()                                       ' </Item>
        Next
        Writer.WriteEndElement()                                           ' </Budget>
        Return True
    End Function

    ''' <summary>
    ''' Expects the reader on the table element that Persist wrote. Each Item is inserted in batch
    ''' mode in its own transaction. The last-update stamp and synchronisation record are written
    ''' once, only after every item has been inserted.
    ''' </summary>
    Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim RestoreCount As Integer
        Dim count As Integer
        Dim Item As VbmBudgetItem
        Dim sbItem As GenericStatusBarDataItem = Nothing
        Dim sbBaseText As String = Nothing

        ' A count of 0 returns at once without moving the reader.
        count = CType(Reader.GetAttribute(0), Integer)
        If count = 0 Then
            Return True
        End If
        ' These two reads step the reader from the table element toward the first Item, which
        ' ReadStartElement then requires.
        Reader.Read()
        Reader.Read()
        For i As Integer = 0 To count - 1
            ' The status bar item and its original text are fetched lazily on the first pass, so
            ' every progress message is built on the same base text.
            If sbItem Is Nothing Then
                sbItem = Connection.GEM.Active.frmStatus.StatusBarData.Items(0)
                sbBaseText = sbItem.Text
            End If
            RestoreCount += 1
            ' Progress is shown on every 15th item, padded to the width of the total: with 120
            ' items the text at item 15 ends in " ( 15/120)".
            If RestoreCount Mod 15 = 0 Then
                sbItem.Text = sbBaseText & " (" & RestoreCount.ToString.PadLeft(count.ToString.Length) & "/" & count.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If
            Reader.ReadStartElement("Item")  ' <Item> 
            Item = New VbmBudgetItem
            Item.Restore(Reader, BackupVersion, WorkingFolder)
            ' A failed insert stops the restore at once, leaving earlier items committed and
            ' skipping the stamp and synchronisation record.
            If Me.DatabaseInsert(Item, True) = False Then Return False
            Reader.ReadEndElement()          ' </Item> 
        Next
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then GoTo DatabaseRestoreError
        If Connection.WriteSynchronisationRecord() = False Then GoTo DatabaseRestoreError

        Return True

DatabaseRestoreError:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Matches the element name Persist writes, since both use TableNameBase.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return Me.TableNameBase
        End Get
    End Property

    '*****************************************************************************
    '* Extended database handling
    '*****************************************************************************
    Public Function FindByName(ByVal Name As String) As VbmBudgetItem
        ' When several budgets share a name, only the first row returned is used.
        Return GetResultSingle("SELECT * FROM " & Me.TableName & " WHERE Name='" & Replace(Name, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' MAX over an empty table yields NULL, which is reported as 0; -1 means the query could not be
    ''' run or read.
    ''' </summary>
    Public Function GetMaxDisplayIndex() As Integer
        Dim rs As ADODB.Recordset
        Dim sqlCommand As String

        sqlCommand = "SELECT MAX(DisplayIndex) FROM " & Me.TableName
        rs = Nothing
        Try
            If oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, sqlCommand) = False Then
                oAgora.Debug.Warning("Connection error", sqlCommand)
                Return -1
            End If
            If IsDBNull(rs.Fields(0).Value) = True Then
                Return 0
            End If
            Return CType(rs.Fields(0).Value, Integer)


        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records " & Me.TableName, ex.Message)
            Return -1
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when DisplayIndex is NULL and -1 when the recordset cannot be opened or no row matches.
    ''' </summary>
    Public Function GetDisplayIndexByGuid(ByVal Guid As String) As Integer
        Dim rs As ADODB.Recordset
        Dim sqlCommand As String

        ' The Guid goes through ValueFormatForSql instead of the manual quote doubling used by the
        ' finders above.
        sqlCommand = "SELECT DisplayIndex FROM " & Me.TableName & " WHERE Guid=" & oAgora.Fenteno.ValueFormatForSql(Guid)
        rs = Nothing
        Try
            If oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, sqlCommand) = False Then
                oAgora.Debug.Warning("Connection error", sqlCommand)
                Return -1
            End If
            If rs.EOF Then
                Return -1
            End If
            If IsDBNull(rs.Fields(0).Value) = True Then
                Return 0
            End If
            Return CType(rs.Fields(0).Value, Integer)


        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records " & Me.TableName, ex.Message)
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    '*****************************************************************************
    '* Schema and general data updates 
    '*****************************************************************************
    Public Function UpgradeSchemaFrom1To2ForData() As Boolean
        ' Renumbers DisplayIndex as 1, 2, 3, … in Guid order by writing through an updatable
        ' client-side keyset recordset, saving each row as it is visited. Three rows end up with
        ' 1, 2 and 3 whatever they held before.
        Dim sql As String
        Dim rs As ADODB.Recordset
        Dim NextIndex As Integer

        sql = "SELECT * FROM " & Me.TableName & " ORDER BY Guid"

        rs = Nothing
        NextIndex = 1
        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, sql, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
            Do While rs.EOF = False
                rs.Fields("DisplayIndex").Value = NextIndex
                NextIndex += 1
                rs.Update()
                rs.MoveNext()
            Loop
            oAgora.Fenteno.RecordSetWrapup(rs)

        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to update records from table " & Me.TableName, ex.Message)
            Return False
        End Try

        ' The last-update stamp is written only after the recordset loop succeeded; a failed loop
        ' returns False before reaching it.
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then Return False
        Return True
    End Function

    ' UPGRADE SCHEMA from version 2 to version 3 changes the local time zone date values to UTC date
    Public Function UpgradeSchemaFrom2To3ForData() As Boolean
        Dim sql As String
        Dim rs As ADODB.Recordset = Nothing
        Dim DateValue As Date

        sql = "SELECT * FROM " & Me.TableName

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, sql, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
            Do While rs.EOF = False
                DateValue = rs.Fields("DateDue").Value
                ' Keeps the year, month and day and sets the time to midnight, so a DateDue at
                ' 14:30 becomes 00:00 on the same day. A NULL DateDue fails the Date assignment
                ' above and ends in the Catch.
                DateValue = New Date(DateValue.Year, DateValue.Month, DateValue.Day, 0, 0, 0, 0)
                rs.Fields("DateDue").Value = DateValue
                rs.Update()
                rs.MoveNext()
            Loop
            oAgora.Fenteno.RecordSetWrapup(rs)

        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to update records from table " & Me.TableName, ex.Message)
            Return False
        End Try

        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Renumbers every row in DisplayIndex order so the moved budget takes the target's place.
    ''' Moving down puts it just after the target: with A=1, B=2, C=3, D=4, moving A onto C gives
    ''' B=1, C=2, A=3, D=4. Moving up puts it just before the target: moving D onto B gives A=1,
    ''' D=2, B=3, C=4.
    ''' </summary>
    Public Function Reorder(ByVal GuidToMove As String, ByVal TargetGuid As String) As Boolean
        Dim NextIndex As Integer
        Dim CurrentGuid As String
        Dim rs As ADODB.Recordset
        Dim ItemToMove As VbmBudgetItem = Nothing
        Dim ItemTargetGuid As VbmBudgetItem = Nothing
        Dim sqlCommand As String
        Dim ItemToMoveDisplayIndex As Integer

        sqlCommand = "SELECT * FROM " & Me.TableName & " ORDER BY DisplayIndex"

        rs = Nothing
        NextIndex = 1
        CurrentGuid = ""
        Try
            ItemToMove = Me.FindByGuid(GuidToMove)
            ItemTargetGuid = Me.FindByGuid(TargetGuid)
            ' If either Guid is not found, FindByGuid returns Nothing, and this dereference throws
            ' into the outer Catch, which returns False.
            ItemToMoveDisplayIndex = ItemTargetGuid.DisplayIndex

            Try
                oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, sqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                Do While rs.EOF = False
                    CurrentGuid = rs.Fields("Guid").Value.ToString.TrimEnd
                    ' Moving down: the moved row takes the target's old index, and the target's
                    ' index is followed by a skip of two so the moved row's new slot stays free.
                    If ItemToMove.DisplayIndex < ItemTargetGuid.DisplayIndex Then
                        If CurrentGuid = GuidToMove Then
                            rs.Fields("DisplayIndex").Value = ItemTargetGuid.DisplayIndex
                        Else
                            If CurrentGuid = TargetGuid Then
                                rs.Fields("DisplayIndex").Value = NextIndex
                                NextIndex += 2
                            Else
                                rs.Fields("DisplayIndex").Value = NextIndex
                                NextIndex += 1
                            End If
                        End If
                    Else   ' ItemToMove.DisplayIndex > ItemTargetGuid.DisplayIndex 
                        ' Moving up: the counter skips one before the target's new index, which
                        ' leaves the target's old index free for the moved row.
                        If CurrentGuid = ItemTargetGuid.Guid Then
                            NextIndex += 1
                            rs.Fields("DisplayIndex").Value = NextIndex
                            NextIndex += 1
                        Else
                            If CurrentGuid = GuidToMove Then
                                ' ItemToMoveDisplayIndex holds the target's index read before the
                                ' loop, because the target row itself has already been renumbered
                                ' by the time the moved row is reached.
                                rs.Fields("DisplayIndex").Value = ItemToMoveDisplayIndex
                                NextIndex += 2
                            Else
                                rs.Fields("DisplayIndex").Value = NextIndex
                                NextIndex += 1
                            End If
                        End If
                    End If
                    rs.Update()
                    rs.MoveNext()
                Loop
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Failed to update records from table " & Me.TableName, ex.Message)
                Return False
            End Try

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Budget) = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The rows of the lookup dialog: the budgets (only those the user may see where IsApplySecurity).
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal IsApplySecurity As Boolean, ByVal SelectedGuid As String)
        ' With IsApplySecurity the rows come from the per-user list in DisplayIndex order,
        ' otherwise from every budget in Guid order. Names and Guids are projected in the same
        ' order, so index i of each list refers to the same budget.
        Dim List As List(Of VbmBudgetItem) = If(IsApplySecurity, FindListSecureForDisplay(), FindListForManager())
        LookupDataFill(Detail, List.ConvertAll(Function(i) i.Name), List.ConvertAll(Function(i) i.Guid), SelectedGuid)
    End Sub


End Class

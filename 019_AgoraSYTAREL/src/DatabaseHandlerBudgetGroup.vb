Imports Agora.Gateway.License
Imports Agora.Needle
Imports Agora.Needle.Lookup
Imports Agora.Needle.ConstantsLookupStyle
Imports Agora.Gateway.License.ConstantsProductCodes
Imports Agora.Engine.csEngineConstants
Imports Agora.Common.XLSharp
Imports agora.common

Partial Public Class DatabaseHandlerBudgetGroup
  Inherits DatabaseHandlerBase
  Implements IBackupAndRestoreable

  '--------------
  'INITIALISATION
  '--------------
  Public Sub New(ByVal ConnectionIndex As Integer)
    ' Hands the connection index and the table identifier to DatabaseHandlerBase; the Connection,
    ' TableName and TableNameBase members used throughout the handler are read from it.
    MyBase.New(ConnectionIndex, "lasAG_GvbmBudgetGroup")
  End Sub

  '--------------
  ' DATA READING
  '--------------
  Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetGroupItem
    '--------------------------------------------------------------------------
    'Routine to set the property of one item from the database fieldset(s).
    '--------------------------------------------------------------------------
    Dim Item As New VbmBudgetGroupItem

    ' Maps the recordset's current row only and never moves the cursor, so each caller must call
    ' MoveNext itself. CStr and CDate throw on a DBNull column, and each caller's Catch then turns
    ' the whole read into Nothing.
    With rs
      ' Trailing spaces are trimmed from every string column, so the exact string comparisons on
      ' Guid, Name and ParentGuid made later against in-memory lists match the values callers pass
      ' in.
      Item.Guid = CStr(.Fields("Guid").Value).TrimEnd
      Item.Name = CStr(.Fields("Name").Value).TrimEnd
      Item.ProfileGuid = CStr(.Fields("ProfileGuid").Value).TrimEnd
      Item.ParentGuid = CStr(.Fields("ParentGuid").Value).TrimEnd
      ' ParentType is stored as an integer and cast straight to the enum with no range check, so
      ' an integer outside the enum's members becomes an unnamed enum value and is not rejected.
      Item.ParentType = CType(CInt(.Fields("ParentType").Value), VbmBudgetGroupParentType)
      Item.IsAdjustmentGroup = CBool(.Fields("IsAdjustmentGroup").Value)
      Item.ContactGuid = CStr(.Fields("ContactGuid").Value).TrimEnd
      Item.DateDue = CDate(.Fields("DateDue").Value)
      Item.DisplayIndex = CInt(.Fields("DisplayIndex").Value)
      Item.DispatchPath = CStr(.Fields("DispatchPath").Value).TrimEnd
    End With

    Return Item
  End Function

  ''' <summary>
  ''' Returns the first row of the result or Nothing, and returns Nothing both when no row matches
  ''' and when the read fails, so a caller cannot tell the two cases apart.
  ''' </summary>
  Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetGroupItem
    '-------------------------------------------------------------------------------
    'Routine to retrieve a singe entry from the database table with the passed SQL command.
    '-------------------------------------------------------------------------------
    Dim rs As ADODB.Recordset = Nothing

    Try
      ' The sequence of ProductFind with the connection's product code followed by
      ' ConnectionOpenRecordSet is repeated by every reader in this handler before a recordset is
      ' opened.
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset)

      ' When EOF is true straight after opening, the query matched no rows.
      If rs.EOF Then
        Return Nothing
      End If

      Return ReadHelper(rs)
    Catch ex As Exception
      oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
      Return Nothing
    Finally
      ' The Finally also runs after the Return statements above, so the recordset is wrapped up
      ' whether the method finds a row, finds none or throws.
      oAgora.Fenteno.RecordSetWrapup(rs)
    End Try
  End Function

  ''' <summary>
  ''' Returns an empty list when no rows match and Nothing when opening or mapping fails. A single
  ''' bad row therefore discards the rows already read.
  ''' </summary>
  Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetGroupItem)
    '--------------------------------------------------------------------------------
    'Routine to retrieve a list of entries from the database with the passed SQL command.
    '--------------------------------------------------------------------------------
    Dim List As New List(Of VbmBudgetGroupItem)
    Dim rs As ADODB.Recordset = Nothing

    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset)

      While Not rs.EOF
        ' Without the MoveNext on the next line the loop would read the same row forever, because
        ' ReadHelper does not advance the cursor.
        List.Add(ReadHelper(rs))
        rs.MoveNext()
      End While

      Return List
    Catch ex As Exception
      oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
      Return Nothing
    Finally
      oAgora.Fenteno.RecordSetWrapup(rs)
    End Try
  End Function

  ''' <summary>
  ''' Keys each item by its trimmed Guid, so the SortedList orders entries by the string Guid
  ''' whatever the SQL ORDER BY says. A repeated Guid makes Add throw, and the Catch then returns
  ''' Nothing for the whole result.
  ''' </summary>
  Private Function GetResultSortedList(ByVal SqlCommand As String) As SortedList(Of String, VbmBudgetGroupItem)
    '-------------------------------------------------------------------------------
    'Overall data retrieval routine.
    '-----------------------------------------------------------------------------
    Dim List As New SortedList(Of String, VbmBudgetGroupItem)
    Dim rs As ADODB.Recordset = Nothing
    Dim Item As VbmBudgetGroupItem

    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset)

      While Not rs.EOF
        Item = ReadHelper(rs)
        List.Add(Item.Guid, Item)
        rs.MoveNext()
      End While

      Return List
    Catch ex As Exception
      oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
      Return Nothing
    Finally
      oAgora.Fenteno.RecordSetWrapup(rs)
    End Try
  End Function

  ''' <summary>
  ''' Returns the direct children of ParentGuid in DisplayIndex order, the order used for display.
  ''' Single quotes are doubled to build the string literal, so a value of O'Brien becomes
  ''' 'O''Brien'.
  ''' </summary>
  Public Function FindListSecureByParentGuidForDisplay(ByVal ParentGuid As String) As List(Of VbmBudgetGroupItem)
    '--------------------------------------------------------------
    'Retrieve whole collection of stored budget groups for open budget group node in db
    '--------------------------------------------------------------
    Dim SqlCommand As String

    ' A super-user sees every child. Any other user sees only the children that have a row in the
    ' budget-user table for their own UserId.
    If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
      SqlCommand = "SELECT * FROM " & TableName & " WHERE ParentGuid='" & Replace(ParentGuid, "'", "''") & "' ORDER BY DisplayIndex"
    Else
      ' The comma join keeps a group only when b.ObjectGuid equals its Guid for the current user.
      ' UserId is appended as a bare value with no quotes.
      SqlCommand = "SELECT g.* FROM " & TableName & " g, " & Connection.Database.TableHandlers.BudgetUser.TableName & " b" & _
                   " WHERE g.Guid=b.ObjectGuid AND g.ParentGuid='" & Replace(ParentGuid, "'", "''") & "' AND b.UserId=" & Connection.Filter.CurrentUser.UserId & _
                   " ORDER BY DisplayIndex"
    End If

    Return GetResultList(SqlCommand)
  End Function

  ''' <summary>
  ''' Returns groups keyed by Guid for filtering, using the same super-user or per-user split as the
  ''' display query but across the whole table.
  ''' </summary>
  Public Function FindListSecureForFilter() As SortedList(Of String, VbmBudgetGroupItem)
    '--------------------------------------------------------------
    'Retrieve whole collection of stored budget groups for open budget group node in db
    '--------------------------------------------------------------
    Dim SqlCommand As String

    If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
      SqlCommand = "SELECT * FROM " & TableName & " ORDER BY Guid"
    Else
      ' If the budget-user table holds two rows for the same group and user, the join returns that
      ' group twice. The Guid-keyed SortedList then rejects the repeat, and the whole result
      ' becomes Nothing.
      SqlCommand = "SELECT g.* FROM " & TableName & " g, " & Connection.Database.TableHandlers.BudgetUser.TableName & " b" & _
                   " WHERE g.Guid=b.ObjectGuid AND b.UserId=" & Connection.Filter.CurrentUser.UserId & _
                   " ORDER BY Guid"
    End If

    Return GetResultSortedList(SqlCommand)
  End Function

  ''' <summary>
  ''' Returns every group with no per-user restriction, ordered by Guid. GetLookupData uses this
  ''' path when security is not applied.
  ''' </summary>
  Public Function FindListForManager() As List(Of VbmBudgetGroupItem)
    '------------------------------------------------------------------
    'Routine to retrieve all items irrespective of where they are used.
    '------------------------------------------------------------------
    Return GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")
  End Function

  '--------------
  ' DATA FINDING
  '--------------
  Public Function FindByGuid(ByVal Guid As String) As VbmBudgetGroupItem
    '-----------------------------------------------------------------
    'Routine to find a single item via the passed index.
    '-----------------------------------------------------------------
    Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
  End Function

  ''' <summary>
  ''' Searches a list the caller already holds, without touching the database, and returns the first
  ''' item whose Guid matches exactly, or Nothing. Reorder uses it to find rows inside a group it
  ''' has just read.
  ''' </summary>
  Public Function FindByGuid(ByVal Item As List(Of VbmBudgetGroupItem), _
                                     ByVal Guid As String) As VbmBudgetGroupItem
    '-----------------------------------------------------------------
    'Routine to find a single item via the passed index.
    '-----------------------------------------------------------------
    Dim Index As Integer

    For Index = 0 To Item.Count - 1
      If Item(Index).Guid = Guid Then
        Return Item(Index)
      End If
    Next

    Return Nothing
  End Function

  '-------------------
  ' DATA MODIFICATION
  '-------------------
  Public Function Add(ByVal Item As VbmBudgetGroupItem) As Boolean
    '-----------------------------------------------------------------
    'Routine to add the item - no need to use safe access as this is an
    'insertion into the database.
    '-----------------------------------------------------------------
    Return DatabaseInsert(Item)
  End Function

  ''' <summary>
  ''' Runs the insert and all of its side records in one transaction. The transaction begins before
  ''' the Try, so every failure path, including an exception, reaches the rollback label, and only a
  ''' complete run reaches the commit.
  ''' </summary>
  Private Function DatabaseInsert(ByVal Item As VbmBudgetGroupItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
    '-----------------------------------------------------------------------------
    'Overall insert routine.
    '-----------------------------------------------------------------------------
    oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

    Try
      ' When the caller leaves Guid empty, a key is built from the connection's current date-time
      ' through oNeedle.GetSerialisedString. It is written back into the passed item, so the
      ' caller sees the new Guid.
      If Item.Guid = "" Then
        Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
      End If

      Dim Handler As New SqlHandlerInsert(TableName)
      With Item
        ' The values carry no column names, so their order is the only thing that places them. The
        ' sequence mirrors the fields read in ReadHelper and must stay in step with the table's
        ' column order.
        Handler.AddValue(.Guid)
        Handler.AddValue(.Name)
        Handler.AddValue(.ProfileGuid)
        Handler.AddValue(.ParentGuid)
        Handler.AddValue(CInt(.ParentType))
        Handler.AddValue(.IsAdjustmentGroup)
        Handler.AddValue(.ContactGuid)
        Handler.AddValue(.DateDue)
        Handler.AddValue(.DisplayIndex)
        Handler.AddValue(.DispatchPath)
      End With
      ' If the statement fails, the rollback undoes everything done in this transaction, and no
      ' audit or user-defined field rows are left behind.
      If Not Handler.Execute(Connection.Object, Connection.FentenoProductCode) Then
        GoTo AbortAndExit
      End If

      'Only update the system table and write synch records if not in batch mode
      If Not IsBatchMode Then
        ' Restore passes IsBatchMode as True, so a bulk load does not bump the last-update marker
        ' or write a synchronisation record for each row. Restore does both once after its loop.
        If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then
          GoTo AbortAndExit
        End If

        Connection.WriteSynchronisationRecord()
      End If

      'Need to audit the usual data item
      If Not Connection.Database.TableHandlers.Auditing.LogInsert(Item) Then
        ' An audit failure also rolls back the inserted row, so a group is never committed without
        ' its audit entry.
        GoTo AbortAndExit
      End If

      'Need to add all UDF values for this budget group
      If Not Connection.IsRestoreInProgress Then
        ' The user-defined field values are seeded through a SytarelBudgetObject wrapper around
        ' the item. This is skipped while a restore is in progress, and a failure here rolls the
        ' insert back like every other step.
        If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.AddFromMap(New SytarelBudgetObject(Item), "") Then GoTo AbortAndExit
      End If
    Catch ex As Exception
      ' The exception message is logged, and GoTo leaves the Catch for the label outside the Try,
      ' which VB permits, so exceptions share the rollback path.
      oAgora.Debug.Warning(ex.Message)
      GoTo AbortAndExit
    End Try

    ' The commit is reached only when the statement and every follow-up step succeeded.
    oAgora.Fenteno.ConnectionCommit(Connection.Object)
    Return True

AbortAndExit:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function

  ''' <summary>
  ''' IsAudit is passed on unchanged to DatabaseDelete, which hands it to LogDelete.
  ''' </summary>
  Public Function Delete(ByVal Item As VbmBudgetGroupItem, Optional ByVal IsAudit As Boolean = True) As Boolean
    '-----------------------------------------------------------------
    'Routine to delete the item from the database.
    '-----------------------------------------------------------------
    Return DatabaseDelete(Item, IsAudit)
  End Function

  ''' <summary>
  ''' Clears ProfileGuid on every matching group. Each item goes through DatabaseUpdate, so each one
  ''' is a separate transaction with its own audit. The method stops at the first failed update, and
  ''' the groups already cleared stay committed. Non-super-users clear only the groups linked to
  ''' them in the budget-user table.
  ''' </summary>
  Public Function DeleteProfileGuid(ByVal ProfileGuid As String) As Boolean
    '-----------------------------------------------------------------------------------
    ' Null out profile guids in group for profile guid passed
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String = ""
    Dim Index As Integer
    Dim Collection As List(Of VbmBudgetGroupItem)

    If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
      SqlCommand = "SELECT * FROM " & TableName & " WHERE ProfileGuid='" & Replace(ProfileGuid, "'", "''") & "'"
    Else
      SqlCommand = "SELECT g.* FROM " & TableName & " g, " & Connection.Database.TableHandlers.BudgetUser.TableName & " bu" & _
                   " WHERE g.ProfileGuid='" & Replace(ProfileGuid, "'", "''") & "' AND g.Guid=bu.ObjectGuid AND bu.UserId=" & Connection.Filter.CurrentUser.UserId
    End If

    Collection = GetResultList(SqlCommand)
    For Index = 0 To Collection.Count - 1
      'Null the current item
      Collection(Index).ProfileGuid = ""
      ' DatabaseUpdate rewrites all columns from the item just read, so only the cleared
      ' ProfileGuid actually changes.
      If Not DatabaseUpdate(Collection(Index)) Then
        oAgora.Debug.Warning("Can't update Budget group item profile guid", Collection(Index).Name, ProfileGuid)
        Return False
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Follows the same pattern as DeleteProfileGuid for ContactGuid. Matching groups are cleared one
  ''' at a time, each in its own transaction, and the method stops at the first failure with earlier
  ''' updates kept.
  ''' </summary>
  Public Function DeleteContactGuid(ByVal ContactGuid As String) As Boolean
    '-----------------------------------------------------------------------------------
    ' Null out contact guids in group for contact guid passed
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String = ""
    Dim Index As Integer
    Dim Collection As List(Of VbmBudgetGroupItem)

    If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
      SqlCommand = "SELECT * FROM " & TableName & " WHERE ContactGuid='" & Replace(ContactGuid, "'", "''") & "'"
    Else
      SqlCommand = "SELECT g.* FROM " & TableName & " g, " & Connection.Database.TableHandlers.BudgetUser.TableName & " bu" & _
                   " WHERE g.ContactGuid='" & Replace(ContactGuid, "'", "''") & "' AND g.Guid=bu.ObjectGuid AND bu.UserId=" & Connection.Filter.CurrentUser.UserId
    End If

    Collection = GetResultList(SqlCommand)
    For Index = 0 To Collection.Count - 1
      'Null the current item
      Collection(Index).ContactGuid = ""
      ' A failed update is logged with the group's name and the contact Guid before False is
      ' returned.
      If Not DatabaseUpdate(Collection(Index)) Then
        oAgora.Debug.Warning("Can't update Budget group item contact guid", Collection(Index).Name, ContactGuid)
        Return False
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Deletes the row by Guid alone; the other fields of the passed item are used only for the audit
  ''' entry. The transaction covers the delete, the last-update marker and the audit entry, and any
  ''' failure rolls all of them back.
  ''' </summary>
  Private Function DatabaseDelete(ByVal Item As VbmBudgetGroupItem, Optional ByVal IsAudit As Boolean = True) As Boolean
    '--------------------------------------------------------------------------------
    'Routine to delete the item from the database.
    '--------------------------------------------------------------------------------
    oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

    Try
      Dim Handler As New SqlHandlerDelete(TableName)
      Dim BudgetItem As VbmBudgetItem

      Handler.AddWhereValue("Guid", Item.Guid, "=")
      If Not Handler.Execute(Connection.Object, Connection.FentenoProductCode) Then
        GoTo AbortAndExit
      End If

      If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then GoTo AbortAndExit

      ' The item's default property, indexed with the connection, yields a VbmBudgetItem. Its Guid
      ' is what the delete audit records, together with the group's own name and the Group object
      ' style.
      BudgetItem = Item(Connection)

      If Not Connection.Database.TableHandlers.Auditing.LogDelete(IsAudit, BudgetItem.Guid, Item.Name, VbmBudgetObjectStyle.Group) Then
        GoTo AbortAndExit
      End If

      ' The synchronisation record is written only after the delete, marker and audit have all
      ' succeeded, and it falls inside the same transaction.
      Connection.WriteSynchronisationRecord()
    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
      GoTo AbortAndExit
    End Try

    oAgora.Fenteno.ConnectionCommit(Connection.Object)
    Return True

AbortAndExit:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function

  ''' <summary>
  ''' Overwrites every non-key column of the stored row whose Guid matches the item, through the
  ''' transactional DatabaseUpdate.
  ''' </summary>
  Public Function Update(ByVal Item As VbmBudgetGroupItem) As Boolean
    '-----------------------------------------------------------------
    'Routine to amend the item - no need to use safe access as this is an
    'insertion into the database.
    '-----------------------------------------------------------------
    Return DatabaseUpdate(Item)
  End Function

  Private Function DatabaseUpdate(ByVal Item As VbmBudgetGroupItem) As Boolean
    '-----------------------------------------------------------------------------
    'Overall update routine.
    '-----------------------------------------------------------------------------
    Dim OldItem As VbmBudgetGroupItem

    oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

    Try
      ' The stored row is read before the update so LogUpdate can compare old and new values.
      ' Reading it after the update would give two identical versions.
      OldItem = FindByGuid(Item.Guid)

      Dim Handler As New SqlHandlerUpdate(TableName)
      With Item
        Handler.AddUpdateValue("Name", .Name)
        Handler.AddUpdateValue("ProfileGuid", .ProfileGuid)
        Handler.AddUpdateValue("ParentGuid", .ParentGuid)
        Handler.AddUpdateValue("ParentType", CInt(.ParentType))
        Handler.AddUpdateValue("IsAdjustmentGroup", .IsAdjustmentGroup)
        Handler.AddUpdateValue("ContactGuid", .ContactGuid)
        Handler.AddUpdateValue("DateDue", .DateDue)
        Handler.AddUpdateValue("DisplayIndex", .DisplayIndex)
        Handler.AddUpdateValue("DispatchPath", .DispatchPath)
        ' Guid appears only in the WHERE clause, so an update can never change a group's key.
        Handler.AddWhereValue("Guid", .Guid)
      End With
      ' A failed statement rolls back, so neither the marker, the audit nor the synchronisation
      ' record is written for it.
      If Not Handler.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo AbortAndExit

      If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then GoTo AbortAndExit

      If Not Connection.Database.TableHandlers.Auditing.LogUpdate(OldItem, Item) Then GoTo AbortAndExit

      Connection.WriteSynchronisationRecord()
    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
      GoTo AbortAndExit
    End Try

    oAgora.Fenteno.ConnectionCommit(Connection.Object)
    Return True

AbortAndExit:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function

  ''' <summary>
  ''' Builds backslash-separated names of the ancestor groups, excluding the starting group's own
  ''' name. For example, a group under A, where A is under B and B's parent is a budget, gives
  ''' "B\A\". A group directly under a budget gives "". After 1000 steps the loop returns "", which
  ''' stops a ParentGuid cycle from looping forever.
  ''' </summary>
  Private Function PathToBudget(ByVal Guid As String) As String
    '----------------------------------------------------------------------------------------------
    ' Work up the chain of groups till the parent is not a budget or until we detect a corruption
    '----------------------------------------------------------------------------------------------
    Dim BudgetGroupItem As VbmBudgetGroupItem
    Dim i As Integer

    BudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
    PathToBudget = ""
    While BudgetGroupItem.ParentType <> VbmBudgetGroupParentType.Budget
      BudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(BudgetGroupItem.ParentGuid)
      PathToBudget = BudgetGroupItem.Name & "\" & PathToBudget
      i += 1
      If (i > 1000) Then
        'Corruption suspected. Get out
        Return ""
      End If
    End While
  End Function

  ''' <summary>
  ''' With no ORDER BY, "first" means whichever matching row the database returns first. Names can
  ''' repeat, as FindGuidListByName shows.
  ''' </summary>
  Public Function FindByName(ByVal Name As String) As VbmBudgetGroupItem
    '--------------------------------------------------------------
    'Return the first named budget group.
    '--------------------------------------------------------------
    Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Name='" & Replace(Name, "'", "''") & "'")
  End Function

  ''' <summary>
  ''' Linear search of a list the caller holds; returns the position of the first exact Guid match,
  ''' or -1 when there is none.
  ''' </summary>
  Public Function FindIndexByGuid(ByVal Item As List(Of VbmBudgetGroupItem), _
                                          ByVal Guid As String) As Integer
    '-----------------------------------------------------------------
    'Routine to find index from item based on objects unique index.
    '-----------------------------------------------------------------
    Dim Index As Integer

    For Index = 0 To Item.Count - 1
      If Item(Index).Guid = Guid Then
        Return Index
      End If
    Next

    Return -1
  End Function

  ''' <summary>
  ''' Loads the whole table and filters it in memory by exact name equality, so the Guids come back
  ''' in Guid order. An empty list means no group has that name.
  ''' </summary>
  Public Function FindGuidListByName(ByVal Name As String) As List(Of String)
    '--------------------------------------------------------------
    'Return the guids of all budget groups with the passed name.
    '--------------------------------------------------------------
    Dim Item As List(Of VbmBudgetGroupItem)
    Dim Index As Integer
    Dim GuidList As New List(Of String)

    Item = GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")

    For Index = 0 To Item.Count - 1
      If Item(Index).Name = Name Then
        GuidList.Add(Item(Index).Guid)
      End If
    Next

    Return GuidList
  End Function

  ''' <summary>
  ''' Filters the full table in memory rather than in SQL; the result holds only direct children, in
  ''' Guid order.
  ''' </summary>
  Public Function FindGuidListByParentGuid(ByVal ParentGuid As String) As List(Of String)
    '--------------------------------------------------------------
    'Return the guids of all budget groups with the passed parent.
    '--------------------------------------------------------------
    Dim Item As List(Of VbmBudgetGroupItem)
    Dim Index As Integer
    Dim GuidList As New List(Of String)

    Item = GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")

    For Index = 0 To Item.Count - 1
      If Item(Index).ParentGuid = ParentGuid Then
        GuidList.Add(Item(Index).Guid)
      End If
    Next

    Return GuidList
  End Function

  ''' <summary>
  ''' Unlike FindListSecureByParentGuidForDisplay, applies no per-user filter and orders by Guid,
  ''' not by DisplayIndex.
  ''' </summary>
  Public Function FindListByParentGuid(ByVal ParentGuid As String) As List(Of VbmBudgetGroupItem)
    '--------------------------------------------------------------
    'Return all budget groups with the passed parent.
    '--------------------------------------------------------------
    Return GetResultList("SELECT * FROM " & TableName & " WHERE ParentGuid='" & Replace(ParentGuid, "'", "''") & "' ORDER BY Guid")
  End Function

  ''' <summary>
  ''' Returns the groups whose ContactGuid matches, with no per-user filter, in Guid order.
  ''' </summary>
  Public Function FindListByContactGuid(ByVal ContactGuid As String) As List(Of VbmBudgetGroupItem)
    '--------------------------------------------------------------
    'Return all budget groups with the passed contact.
    '--------------------------------------------------------------
    Return GetResultList("SELECT * FROM " & TableName & " WHERE ContactGuid='" & Replace(ContactGuid, "'", "''") & "' ORDER BY Guid")
  End Function

  ''' <summary>
  ''' Returns the value chosen in the lookup dialog, or "" when the dialog is cancelled or any
  ''' exception is raised, because the empty Catch discards the exception and execution falls
  ''' through to the final return.
  ''' </summary>
  Public Function Lookup(ByVal SelectedGuid As String, ByVal IsApplySecurity As Boolean) As String
    '---------------------------------------------------------------------------------
    'Routine to select a budget via a "join" lookup style operation.
    '---------------------------------------------------------------------------------
    Dim Detail As DetailBasic = Nothing

    Try
      ' Detail is filled ByRef with the group names and Guids, and IsApplySecurity decides whether
      ' only the current user's groups are listed.
      GetLookupData(Detail, IsApplySecurity, SelectedGuid)

      ' The title and the first column header are set from translation keys after the rows are
      ' filled, so they override whatever LookupDataFill set.
      Detail.Text = oAgora.Translate("@BGT_CCENTRE")
      Detail.ColumnHeader(0).Text = oAgora.Translate("@NAME")

      'Display the lookup form
      Using LS As New LookupBasic(Detail)
        ' ShowDialog blocks until the dialog closes. The selected row's Tag holds an index into
        ' Detail's items, and that item's Tag is returned as the selection.
        LS.ShowDialog()

        'Get out if the selection is invalid.
        If Not LS.IsResultValid Then Return ""

        'Now get the selected item from the value collection in the lookup structure
        Return CStr(Detail.Item(CInt(LS.lvItem.SelectedItems(0).Tag)).Tag)
      End Using
    Catch ex As Exception
    End Try

    ' Reached only when an exception was swallowed; every normal path returns from inside the
    ' Using block.
    Return ""
  End Function

  ''' <summary>
  ''' Writes one element named after TableNameBase, containing a Count attribute and one Item child
  ''' per row, in Guid order. Each item serialises its own fields into its Item element.
  ''' </summary>
  Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, _
                          ByVal WorkingFolder As String) As Boolean _
    Implements IBackupAndRestoreable.Persist
    '-----------------------------------------------------------------------------
    'Routine to backup a definitions data to an XML tree.
    '-----------------------------------------------------------------------------
    Dim SqlCommand As String
    Dim Items As List(Of VbmBudgetGroupItem)
    Dim Index As Integer

    ' Queries TableNameBase, the same name used for the element below and reported as
    ' BackupAndRestoreName.
    SqlCommand = "SELECT * FROM " & TableNameBase & " ORDER BY Guid"
    Items = GetResultList(SqlCommand)

    'Write the subplan data.
    Writer.WriteStartElement(TableNameBase)

    ' Count must remain the first attribute, because Restore reads it with GetAttribute(0) and
    ' uses it to decide how many Item elements to consume.
    Writer.WriteAttributeString("Count", Items.Count.ToString)
    For Index = 0 To Items.Count - 1
      Writer.WriteStartElement("Item")
      Items(Index).Persist(Writer, WorkingFolder)
      Writer.WriteEndElement()
    Next

    Writer.WriteEndElement()

    Return True
  End Function

  ''' <summary>
  ''' Expects the reader on the table element that Persist wrote. It inserts Count items in batch
  ''' mode and then bumps the last-update marker and writes a synchronisation record once for the
  ''' whole load.
  ''' </summary>
  Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, _
                          ByVal BackupVersion As Integer, _
                          ByVal WorkingFolder As String) As Boolean _
    Implements IBackupAndRestoreable.Restore
    '----------------------------------------------------------------------------------------------------
    'Routine to read in Budget items.
    '----------------------------------------------------------------------------------------------------
    Dim Item As VbmBudgetGroupItem = Nothing
    Dim Index As Integer
    Dim Count As Integer
    Dim Counter As Integer
    Dim Status As GenericStatusBarDataItem = Nothing
    Dim OldText As String = ""

    ' A Count of 0 returns at once, leaving the reader where it was and writing no marker or
    ' synchronisation record.
    Count = CInt(Reader.GetAttribute(0))
    If Count = 0 Then
      Return True
    End If

    'Advance past starting tag
    Reader.Read()
    Reader.Read()

    'Manage the status bar here. The DoReset wont work as the status bar is not visible from the SYTAREL project.
    If Status Is Nothing Then
      ' Takes the first item of the active status form's status bar and saves its current text, so
      ' the progress suffix replaces the previous one instead of piling up.
      Status = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items.Item(0), GenericStatusBarDataItem)
      OldText = Status.Text
    End If

    For Index = 0 To Count - 1
      'Show the progress every 15 items
      Counter += 1
      ' Updates the status every 15 items. With Count 120 and Counter 15, the counter is padded to
      ' the three digits of 120, so the text becomes the saved text followed by " ( 15/120)".
      If Counter Mod 15 = 0 Then
        Status.Text = OldText & " (" & Counter.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
        ' Shows the status form again so the new progress text is displayed during the load.
        Connection.GEM.Active.frmStatus.Show()
      End If

      'Advance past starting tag
      Reader.ReadStartElement("Item")

      'Restore item
      Item = New VbmBudgetGroupItem
      ' The item reads its own fields from the reader and receives BackupVersion, so the format of
      ' older backups is handled in the item's Restore.
      Item.Restore(Reader, BackupVersion, WorkingFolder)
      ' Each row is inserted in its own transaction with its audit entry. A failure returns False
      ' at once, and the rows already inserted stay committed.
      If Not DatabaseInsert(Item, True) Then Return False

      'Advance past close tag
      Reader.ReadEndElement()

    Next

    ' The marker and synchronisation record skipped for each batch-mode row are written once here.
    If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then
      GoTo AbortAndExit
    End If

    If Not Connection.WriteSynchronisationRecord() Then
      GoTo AbortAndExit
    End If

    Return True

AbortAndExit:
    ' This rollback runs after the per-row inserts have already committed.
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function

  ''' <summary>
  ''' Reports TableNameBase, the same name Persist uses for its element.
  ''' </summary>
  Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
    '--------------------------------------------------------------
    'Property to return the identifier.
    '--------------------------------------------------------------
    Get
      ' Returns the base table name unchanged.
      Return TableNameBase
    End Get
  End Property

  ''' <summary>
  ''' Returns every descendant of ParentGuid, depth first, with each group followed by its own
  ''' subtree and siblings in Guid order; ParentGuid's own group is not included. For children A and
  ''' B of P, where A has child A1, the result is A, A1, B. The whole table is read again at every
  ''' level of recursion.
  ''' </summary>
  Public Function FindArrayBudgetGroup(ByVal ParentGuid As String) As List(Of VbmBudgetGroupItem)
    '--------------------------------------------------------------
    'Return array of budget create and all sub groups
    '--------------------------------------------------------------
    Dim Collection As New List(Of VbmBudgetGroupItem)
    Dim SqlCommand As String
    Dim Groups As List(Of VbmBudgetGroupItem)
    Dim i As Integer
    Dim SubGroups As List(Of VbmBudgetGroupItem)
    Dim j As Integer

    SqlCommand = "SELECT * FROM " & TableName & " ORDER BY Guid"
    Groups = GetResultList(SqlCommand)
    For i = 0 To Groups.Count - 1
      If Groups(i).ParentGuid <> ParentGuid Then
        Continue For
      End If
      'Add the group to the collection
      Collection.Add(CType(Groups(i).Clone, VbmBudgetGroupItem))

      'Add any children groups
      SubGroups = FindArrayBudgetGroup(Groups(i).Guid)
      ' A subtree with no groups arrives as an empty list, and the inner loop then adds nothing.
      If SubGroups Is Nothing Then
        Continue For
      End If
      For j = 0 To SubGroups.Count - 1
        Collection.Add(SubGroups(j))
      Next
    Next

    Return Collection
  End Function

  ''' <summary>
  ''' Pairs each stored-file link of the group with its StoredFile record. Links whose record cannot
  ''' be found by FileGuid are dropped, so every entry returned has both parts.
  ''' </summary>
  Public Function FindArrayStoredFiles(ByVal BudgetGroupGuid As String) As List(Of VbmBudgetFileItemHelperStoredFile)
    '----------------------------------------------------------------------------------------
    ' Return stored file item helper for budget group for budget purge
    '----------------------------------------------------------------------------------------
    Dim Collection As New List(Of VbmBudgetFileItemHelperStoredFile)
    Dim FileCollection As New List(Of VbmBudgetFileItem)
    Dim StoredFile As VbmBudgetFileItemHelperStoredFile
    Dim Index As Integer

    FileCollection = Connection.Database.TableHandlers.BudgetFile.FindArrayListForBudgetGroupDataIntegrity(BudgetGroupGuid, _
                                                                                                           VbmBudgetFileType.StoredFile)
    For Index = 0 To FileCollection.Count - 1
      'Add the stored file
      StoredFile = New VbmBudgetFileItemHelperStoredFile
      StoredFile.File = FileCollection.Item(Index)
      ' A missing StoredFile record leaves this field Nothing, and the check below skips the link.
      StoredFile.StoredFile = Connection.Database.TableHandlers.StoredFile.FindByGuid(StoredFile.File.FileGuid)

      'If the file doesn't really exist, skip it
      If StoredFile.StoredFile Is Nothing Then
        Continue For
      End If

      Collection.Add(StoredFile)
    Next

    Return Collection
  End Function

  ''' <summary>
  ''' Works like FindArrayStoredFiles for workbook links, pairing each one with its workbook record
  ''' and dropping links whose workbook is not found.
  ''' </summary>
  Public Function FindArrayWorkbookFiles(ByVal BudgetGroupGuid As String) As List(Of VbmBudgetFileItemHelperWorkbook)
    '---------------------------------------------------------------------------------------------------
    ' Return workbook files in a group for budget purge
    '----------------------------------------------------------------------------------------------------
    Dim Collection As New List(Of VbmBudgetFileItemHelperWorkbook)
    Dim FileCollection As New List(Of VbmBudgetFileItem)
    Dim Workbook As VbmBudgetFileItemHelperWorkbook
    Dim Index As Integer

    FileCollection = Connection.Database.TableHandlers.BudgetFile.FindArrayListForBudgetGroupDataIntegrity(BudgetGroupGuid, _
                                                                                                           VbmBudgetFileType.Workbook)
    For Index = 0 To FileCollection.Count - 1
      'Add the workbook
      Workbook = New VbmBudgetFileItemHelperWorkbook
      Workbook.File = FileCollection.Item(Index)
      ' A link whose FileGuid matches no workbook is left out of the result.
      Workbook.Workbook = Connection.Database.TableHandlers.BudgetWorkbook.FindByGuid(Workbook.File.FileGuid)

      'If the file doesn't really exist, skip it
      If Workbook.Workbook Is Nothing Then
        Continue For
      End If

      Collection.Add(Workbook)
    Next

    Return Collection
  End Function

  '--------------------------
  ' TABLE SCHEMA UPGRADE CODE
  '--------------------------
  Public Function UpgradeSchemaFrom1To2ForData() As Boolean
    '------------------------------------------------------------------------------------
    ' Upgrade the schema from 1 to version 2
    '-----------------------------------------------------------------------------------
    Dim ListParentGuids As List(Of String)
    Dim ListIndex As Integer
    Dim Records As ADODB.Recordset
    Dim DisplayIndex As Integer
    Dim SqlCommand As String

    ListParentGuids = FindDistinctParentGuids()

    ' {PG} is replaced for each parent with the value formatted by ValueFormatForSql, so one
    ' command template serves every parent.
    SqlCommand = "SELECT * FROM " & TableName & " WHERE ParentGuid={PG} ORDER BY Guid"
    Records = Nothing

    For ListIndex = 0 To ListParentGuids.Count - 1
      DisplayIndex = 1

      Try
        oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
        ' An optimistic-lock, client-side recordset is opened so the loop can assign fields and
        ' call Update on each row.
        oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                               Records, _
                                               SqlCommand.Replace("{PG}", oAgora.Fenteno.ValueFormatForSql(ListParentGuids(ListIndex), False)), _
                                               False, _
                                               ADODB.CursorTypeEnum.adOpenKeyset, _
                                               0, _
                                               ADODB.LockTypeEnum.adLockOptimistic, _
                                               ADODB.CursorLocationEnum.adUseClient, _
                                               False)

        While Not Records.EOF
          Records.Fields("DisplayIndex").Value = DisplayIndex
          DisplayIndex += 1
          Records.Update()
          Records.MoveNext()
        End While

        ' The recordset is wrapped up in both the success path and the Catch, instead of in a
        ' Finally.
        oAgora.Fenteno.RecordSetWrapup(Records)
      Catch ex As Exception
        oAgora.Fenteno.RecordSetWrapup(Records)
        oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
        Return False
      End Try
    Next

    If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then Return False

    Return True
  End Function

  ''' <summary>
  ''' Removes the time of day from every DateDue, so a due date at 14:30 on some day becomes
  ''' midnight of that same day. It has no transaction: a failure leaves the rows already updated in
  ''' place and returns False.
  ''' </summary>
  Public Function UpgradeSchemaFrom2To3ForData() As Boolean
    '--------------------------------------------------------------------
    ' Convert every date to drop the time from the due date
    '--------------------------------------------------------------------
    Dim SqlCommand As String
    Dim Records As ADODB.Recordset = Nothing
    Dim DateDue As DateTime

    'Open recordset and iterate through each record
    SqlCommand = "SELECT * FROM " & TableName
    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                             Records, _
                                             SqlCommand, _
                                             False, _
                                             ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, _
                                             ADODB.LockTypeEnum.adLockOptimistic, _
                                             ADODB.CursorLocationEnum.adUseClient, _
                                             False)

      While Not Records.EOF
        'Read and modify current record
        DateDue = CType(Records.Fields("DateDue").Value, Date)
        ' Rebuilding the Date from year, month and day alone keeps the date and drops hours,
        ' minutes, seconds and fractions.
        DateDue = New Date(DateDue.Year, DateDue.Month, DateDue.Day)
        Records.Fields("DateDue").Value = DateDue

        'Write and skip to next record
        Records.Update()
        Records.MoveNext()
      End While

      oAgora.Fenteno.RecordSetWrapup(Records)
    Catch ex As Exception
      oAgora.Fenteno.RecordSetWrapup(Records)
      oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
      Return False
    End Try

    If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then Return _
      False

    Return True
  End Function

  '--------------
  ' SERVICE ROUTINES
  '--------------
  Private Function FindDistinctParentGuids() As List(Of String)
    '------------------------------------------------------------------------------------
    ' Returns distinct Parent Guid field value
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String = "SELECT DISTINCT ParentGuid FROM " & TableName
    Dim Records As ADODB.Recordset = Nothing
    Dim List As New List(Of String)

    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                             Records, _
                                             SqlCommand, _
                                             False, _
                                             ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, _
                                             ADODB.LockTypeEnum.adLockOptimistic)

      While Not Records.EOF
        ' A NULL ParentGuid makes CStr throw, which ends the read with the list gathered up to
        ' that point.
        List.Add(CStr(Records.Fields.Item(0).Value))
        Records.MoveNext()
      End While

      oAgora.Fenteno.RecordSetWrapup(Records)
    Catch ex As Exception
      oAgora.Fenteno.RecordSetWrapup(Records)
      oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
    End Try

    Return List
  End Function

  ''' <summary>
  ''' Moves one sibling next to a target sibling by renumbering the whole group in DisplayIndex
  ''' order. For A1, B2, C3, D4, moving A onto C gives B1, C2, A3, D4, with the moved group after
  ''' the target. Moving D onto B gives A1, D2, B3, C4, with the moved group before the target.
  ''' These results assume indexes that run from 1 to n, as OrderFix leaves them.
  ''' </summary>
  Public Function Reorder(ByVal ParentGuid As String, ByVal GuidToMove As String, ByVal TargetGuid As String) As Boolean
    '-------------------------------------------------------------------------------------------------
    'Routine to reorder the records based on the command
    '-------------------------------------------------------------------------------------------------
    Dim DisplayIndex As Integer = 1
    Dim ThisGuid As String = ""
    Dim Records As ADODB.Recordset = Nothing
    Dim SqlCommand As String
    Dim SytarelToBeMoved As VbmBudgetGroupItem = Nothing
    Dim SytarelTarget As VbmBudgetGroupItem = Nothing
    Dim SavedDisplayIndex As Integer

    'Build the command to read the records of the group in display order.
    SqlCommand = "SELECT * FROM " & TableName & " WHERE ParentGuid=" & _
                 oAgora.Fenteno.ValueFormatForSql(ParentGuid) & " ORDER BY DisplayIndex"
    Records = Nothing

    'Need to read the records and then get the Guids in the correct order and track as
    Try
      Dim GroupItem As List(Of VbmBudgetGroupItem)

      'Find the source and target groups
      GroupItem = GetResultList(SqlCommand)
      ' Both groups are found in the list just read. If GuidToMove is not in the group, reading
      ' its DisplayIndex below throws, and the outer Catch returns False.
      SytarelToBeMoved = FindByGuid(GroupItem, GuidToMove)
      SytarelTarget = FindByGuid(GroupItem, TargetGuid)

      'Assume if not found then moving to the end of the group so get last group record
      If SytarelTarget Is Nothing Then
        ' An unknown TargetGuid means the last sibling is used as the target. For A1, B2, C3, D4,
        ' moving B with an unknown target gives A1, C2, D3, B4. An empty group makes this index
        ' -1, which throws and returns False.
        SytarelTarget = GroupItem(GroupItem.Count - 1)
      End If

      ' The target's original index is saved before any row is rewritten; the upward case assigns
      ' it to the moved row.
      SavedDisplayIndex = SytarelTarget.DisplayIndex

      'Update the records
      Try
        oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
        oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                               Records, _
                                               SqlCommand, _
                                               False, _
                                               ADODB.CursorTypeEnum.adOpenKeyset, _
                                               0, _
                                               ADODB.LockTypeEnum.adLockOptimistic, _
                                               ADODB.CursorLocationEnum.adUseClient, _
                                               False)

        'Update any records which need changing.
        While Not Records.EOF
          ThisGuid = Records.Fields("Guid").Value.ToString.TrimEnd
          If SytarelToBeMoved.DisplayIndex < SytarelTarget.DisplayIndex Then
            If ThisGuid = GuidToMove Then
              ' In the downward case the moved row takes the target's old index, the target takes
              ' the running counter, and the counter then skips one slot, the slot the moved row
              ' now holds.
              Records.Fields("DisplayIndex").Value = SytarelTarget.DisplayIndex
            ElseIf ThisGuid = TargetGuid Then
              Records.Fields("DisplayIndex").Value = DisplayIndex
              DisplayIndex += 2
            Else
              Records.Fields("DisplayIndex").Value = DisplayIndex
              DisplayIndex += 1
            End If
          Else
            ' In the upward case the target is compared through SytarelTarget.Guid and is pushed
            ' one slot later. The moved row then takes the saved index, which the counter has just
            ' left free.
            If ThisGuid = SytarelTarget.Guid Then
              DisplayIndex += 1
              Records.Fields("DisplayIndex").Value = DisplayIndex
              DisplayIndex += 1
            ElseIf ThisGuid = GuidToMove Then
              Records.Fields("DisplayIndex").Value = SavedDisplayIndex
              DisplayIndex += 2
            Else
              Records.Fields("DisplayIndex").Value = DisplayIndex
              DisplayIndex += 1
            End If
          End If
          ' Each row is written as it is visited, and there is no transaction around the loop, so
          ' a failure part-way leaves the earlier rows renumbered.
          Records.Update()
          Records.MoveNext()
        End While

        oAgora.Fenteno.RecordSetWrapup(Records)
      Catch ex As Exception
        oAgora.Fenteno.RecordSetWrapup(Records)
        oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
        Return False
      End Try
    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
      Return False
    End Try

    ' The last-update marker is bumped only after the whole group was renumbered; no
    ' synchronisation record is written here.
    If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' Returns True when at least one group under ParentGuid already has exactly this name. Result
  ''' starts as True, so a failed read reports the name as taken.
  ''' </summary>
  Public Function IsExistsName(ByVal ParentGuid As String, ByVal Name As String) As Boolean
    '--------------------------------------------------------------------------------------
    ' Business rule routine to see if a name occurs more than once in a group
    '--------------------------------------------------------------------------------------
    Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE ParentGuid=" & oAgora.Fenteno.ValueFormatForSql(ParentGuid) & _
                     " AND Name=" & oAgora.Fenteno.ValueFormatForSql(Name)
    Dim Records As ADODB.Recordset = Nothing
    Dim Result As Boolean = True

    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                             Records, _
                                             SqlCommand, _
                                             False, _
                                             ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, _
                                             ADODB.LockTypeEnum.adLockOptimistic, _
                                             ADODB.CursorLocationEnum.adUseClient, _
                                             True)

      ' The client-side cursor gives a real RecordCount, which lets the check count the rows
      ' without walking them.
      Result = Not Records.RecordCount.Equals(0)

      oAgora.Fenteno.RecordSetWrapup(Records)
    Catch ex As Exception
      oAgora.Fenteno.RecordSetWrapup(Records)
      oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
    End Try

    Return Result
  End Function

  ''' <summary>
  ''' Renumbers the children of the passed Guid from 1 in their current DisplayIndex order, closing
  ''' gaps; indexes 1, 3 and 4 become 1, 2 and 3. The return value of the marker update is ignored,
  ''' and the method reports nothing to its caller.
  ''' </summary>
  Public Sub OrderFix(ByVal Guid As String)
    '----------------------------------------------------------------------------------------
    ' Resequence the records from 1 because of a drop from the list
    '----------------------------------------------------------------------------------------
    Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE ParentGuid=" & oAgora.Fenteno.ValueFormatForSql(Guid) & _
                               " ORDER BY DisplayIndex"
    Dim Records As ADODB.Recordset = Nothing
    Dim DisplayIndex As Integer = 1

    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                             Records, _
                                             SqlCommand, _
                                             False, _
                                             ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, _
                                             ADODB.LockTypeEnum.adLockOptimistic, _
                                             ADODB.CursorLocationEnum.adUseClient, _
                                             False)

      While Not Records.EOF
        ' Every row is rewritten, even when its index is already correct, so the method needs no
        ' comparisons.
        Records.Fields("DisplayIndex").Value = DisplayIndex
        DisplayIndex += 1
        Records.Update()
        Records.MoveNext()
      End While

      oAgora.Fenteno.RecordSetWrapup(Records)
    Catch ex As Exception
      oAgora.Fenteno.RecordSetWrapup(Records)
      oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
      Exit Sub
    End Try

    Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup)
    Connection.WriteSynchronisationRecord()
  End Sub

  ''' <summary>
  ''' Returns the Guids of groups flagged as adjustment groups, in Guid order, or Nothing when the
  ''' read fails. The Guids are read untrimmed.
  ''' </summary>
  Public Function FindAdjustmentGroupGuidList() As List(Of String)
    '------------------------------------------------------------------------------------
    ' Finds and returns all adjustment groups
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String = "SELECT * FROM " & TableName & _
                               " WHERE IsAdjustmentGroup=" & oAgora.Fenteno.ValueFormatForSql(True) & _
                               " ORDER BY Guid"
    Dim Records As ADODB.Recordset = Nothing
    Dim List As New List(Of String)

    Try
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                             Records, _
                                             SqlCommand, _
                                             False, _
                                             ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, _
                                             ADODB.LockTypeEnum.adLockOptimistic, _
                                             ADODB.CursorLocationEnum.adUseClient, _
                                             False)

      While Not Records.EOF
        List.Add(CStr(Records.Fields("Guid").Value))
        Records.MoveNext()
      End While

      oAgora.Fenteno.RecordSetWrapup(Records)
    Catch ex As Exception
      oAgora.Fenteno.RecordSetWrapup(Records)
      oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
      Return Nothing
    End Try

    Return List
  End Function

  ''' <summary>
  ''' Clears the adjustment flag on every row in the table with a single UPDATE, then bumps the
  ''' last-update marker; both happen inside one transaction.
  ''' </summary>
  Public Function ConvertAdjustmentGroupsToNonAdjustmentGroups() As Boolean
    '------------------------------------------------------------------------------------
    ' Convert all adjustment groups in group table to non adjustment groups
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String

    Try
      oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

      SqlCommand = "UPDATE " & TableName & _
                   " SET IsAdjustmentGroup=" & oAgora.Fenteno.ValueFormatForSql(False)

      ' A failed UPDATE is logged with the SQL text and returns False without passing through the
      ' rollback label.
      If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, SqlCommand) Then
        oAgora.Debug.Warning("Can't convert adjustment groups", SqlCommand)
        Return False
      End If

      If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetGroup) Then
        GoTo AbortAndExit
      End If

      ' The commit is reached only after both the UPDATE and the marker update succeed.
      oAgora.Fenteno.ConnectionCommit(Connection.Object)

      Return True
    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
      GoTo AbortAndExit
    End Try

AbortAndExit:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function

  ''' <summary>
  ''' Returns the highest DisplayIndex among the children of ParentGuid. The result is -1 when the
  ''' recordset cannot be opened, and 0 when there are no children, because MAX gives NULL, or when
  ''' an exception is raised. Children numbered 1 to 4 give 4.
  ''' </summary>
  Public Function GetMaxDisplayIndexByParentGuid(ByVal ParentGuid As String) As Integer
    '------------------------------------------------------------------------------------
    ' Get Max Display INdex
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String = "SELECT MAX(DisplayIndex)" & _
                               " FROM " & TableName & _
                               " WHERE ParentGuid=" & oAgora.Fenteno.ValueFormatForSql(ParentGuid)
    Dim oRecordSet As ADODB.Recordset = Nothing

    Try
      If Not oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, oRecordSet, SqlCommand) Then
        oAgora.Debug.Warning("Connection error", SqlCommand)
        Return -1
      End If
      ' MAX over no rows yields a single NULL row, which is reported as 0.
      If IsDBNull(oRecordSet.Fields(0).Value) Then
        Return 0
      End If
      Return CInt(oRecordSet.Fields(0).Value)
    Catch ex As Exception
      oAgora.Debug.Warning("Failed to read records " & TableName, ex.Message)
    Finally
      oAgora.Fenteno.RecordSetWrapup(oRecordSet)
    End Try

    Return 0
  End Function

  ''' <summary>
  ''' Returns the DisplayIndex of one group. The result is -1 when the open fails, and 0 for a NULL
  ''' value or when any exception is raised, which includes a Guid that matches no row, since the
  ''' field is then read at EOF.
  ''' </summary>
  Public Function GetDisplayIndexByGuid(ByVal Guid As String) As Integer
    '------------------------------------------------------------------------------------
    ' Get DisplayIndex
    '-----------------------------------------------------------------------------------
    Dim SqlCommand As String = "SELECT DisplayIndex" & _
                               " FROM " & TableName & _
                               " WHERE Guid=" & oAgora.Fenteno.ValueFormatForSql(Guid)
    Dim oRecordSet As ADODB.Recordset = Nothing

    Try
      If Not oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, oRecordSet, SqlCommand) Then
        oAgora.Debug.Warning("Connection error", SqlCommand)
        Return -1
      End If
      If IsDBNull(oRecordSet.Fields(0).Value) Then
        Return 0
      End If
      Return CInt(oRecordSet.Fields(0).Value)
    Catch ex As Exception
      oAgora.Debug.Warning("Failed to read records " & TableName, ex.Message)
    Finally
      oAgora.Fenteno.RecordSetWrapup(oRecordSet)
    End Try

    Return 0
  End Function

  ''' <summary>
  ''' Reads every group and keeps those whose default property, indexed with the connection,
  ''' resolves to a budget item with the passed item's Guid. That property is evaluated once per row
  ''' in the table.
  ''' </summary>
  Public Function FindGuidListByBudget(ByVal BudgetItem As VbmBudgetItem) As List(Of String)
    '-------------------------------------------------------------------------------------
    ' Returns guids of groups in passed budget 
    '-------------------------------------------------------------------------------------
    Dim Collection As List(Of VbmBudgetGroupItem)
    Dim List As New List(Of String)
    Dim Index As Integer

    Collection = GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")
    For Index = 0 To Collection.Count - 1
      ' The comparison is on Guid strings only, so a group is matched whichever budget-item
      ' instance the caller passes.
      If Collection(Index)(Connection).Guid = BudgetItem.Guid Then
        List.Add(Collection(Index).Guid)
      End If
    Next

    Return List
  End Function

  ''' <summary>
  ''' Fills GroupGuids with the starting group followed by all of its descendants from
  ''' FindArrayBudgetGroup, and fills WorkbookGuids with the workbook Guids under each of those
  ''' groups. The ByRef lists are replaced only on success; on failure they keep the caller's values
  ''' and False is returned.
  ''' </summary>
  Public Function FindGuidListsWithinGroup(ByVal BudgetGroupGuid As String, _
                                           ByRef GroupGuids As List(Of String), _
                                           ByRef WorkbookGuids As List(Of String)) As Boolean
    '--------------------------------------------------------------------------------------------------
    ' Method to create an array of all possible Groups and Workbooks within the specified Budget Group (non-recursive).
    '--------------------------------------------------------------------------------------------------
    Dim GroupCollection As List(Of VbmBudgetGroupItem)
    Dim Index As Integer

    Try
      Dim GroupGuidWork As New List(Of String)
      Dim WorkbookGuidWork As New List(Of String)
      Dim BudgetGroupCollection As List(Of VbmBudgetGroupItem)
      Dim BudgetWorkbookCollection As List(Of String)

      ' FindArrayBudgetGroup recurses, so the collection reaches every level below the starting
      ' group, not just its direct children.
      BudgetGroupCollection = FindArrayBudgetGroup(BudgetGroupGuid)

      'Add the Guids of this Budget Group and its children to the result collections.
      GroupGuidWork.Add(BudgetGroupGuid)
      ' The workbook list starts with the starting group's own workbooks; those of each descendant
      ' are appended in the loop.
      WorkbookGuidWork = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidArrayByParentGuid(BudgetGroupGuid)
      For Index = 0 To BudgetGroupCollection.Count - 1
        GroupGuidWork.Add(BudgetGroupCollection(Index).Guid)
        BudgetWorkbookCollection = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidArrayByParentGuid(BudgetGroupCollection(Index).Guid)
        If BudgetWorkbookCollection.Count <> 0 Then
          WorkbookGuidWork.AddRange(BudgetWorkbookCollection)
        End If
      Next

      'Assign the resultant collections to their Byref counterparts for access in the calling routine. 
      GroupGuids = GroupGuidWork
      ' Both outputs are assigned only at this point, so an exception earlier leaves the caller's
      ' lists untouched.
      WorkbookGuids = WorkbookGuidWork

      Return True
    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
      Return False
    End Try
  End Function

    ''' <summary>
    ''' The rows of the lookup dialog: the budget groups (only those the user may see where IsApplySecurity).
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal IsApplySecurity As Boolean, ByVal SelectedGuid As String)
    ' With security applied, the Guid-keyed sorted list is copied into a list, so the rows appear
    ' in Guid order. Without security, FindListForManager supplies every group, also in Guid
    ' order.
    Dim List As List(Of VbmBudgetGroupItem) = If(IsApplySecurity, New List(Of VbmBudgetGroupItem)(FindListSecureForFilter().Values), FindListForManager())
    ' Names and Guids are passed as two parallel lists built from the same source list, so index n
    ' of one belongs to index n of the other.
    LookupDataFill(Detail, List.ConvertAll(Function(i) i.Name), List.ConvertAll(Function(i) i.Guid), SelectedGuid)
    End Sub


End Class

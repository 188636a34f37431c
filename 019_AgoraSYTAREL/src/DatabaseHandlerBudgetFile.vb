Imports Agora.Needle

''' <summary>
''' Class to handle the budget file table.
''' </summary>
Public Class DatabaseHandlerBudgetFile
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmBudgetFile")
    End Sub

    ''' <summary>
    ''' Create a budget file item and read its fields from the current database
    ''' record.
    ''' </summary>
    ''' <param name="rs">Recordset, that is correctly positioned</param>
    ''' <returns>New item</returns>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetFileItem
        ' The item starts as IsInvalid and is then given the stored FileType. A NULL in any column
        ' read through CStr, CDate or CInt throws, and the calling reader turns that into Nothing.
        Dim item As New VbmBudgetFileItem(VbmBudgetFileType.IsInvalid)
        With rs
            ' TrimEnd drops trailing padding, so GUIDs read here compare equal to GUID strings
            ' held elsewhere.
            item.Guid = CStr(.Fields("Guid").Value).TrimEnd
            item.Name = CStr(.Fields("Name").Value).TrimEnd
            item.ProfileGuid = CStr(.Fields("ProfileGuid").Value).TrimEnd
            item.BudgetGroupGuid = CStr(.Fields("BudgetGroupGuid").Value).TrimEnd
            item.FileType = CType(CInt(.Fields("FileType").Value), VbmBudgetFileType)
            item.FileGuid = CStr(.Fields("FileGuid").Value).TrimEnd
            item.FileStatusGuid = CStr(.Fields("FileStatusGuid").Value).TrimEnd
            item.ContactGuid = CStr(.Fields("ContactGuid").Value).TrimEnd
            item.DateDue = CDate(.Fields("DateDue").Value)
            item.DisplayIndex = CInt(.Fields("DisplayIndex").Value)
            item.DispatchPath = CStr(.Fields("DispatchPath").Value).TrimEnd
            ' Line breaks are stored as the token pair "{cr}{lf}" and turned back into CR LF here,
            ' after trailing padding is trimmed.
            item.Comments = oNeedle.SqlHandlerMiscellaneous.ReadBlobToString(.Fields("Comments").Value).TrimEnd.Replace("{cr}{lf}", vbCrLf)
            item.DateDispatched = CDate(.Fields("DateDispatched").Value)
            item.DateReceived = CDate(.Fields("DateReceived").Value)
            item.DateValidated = CDate(.Fields("DateValidated").Value)
            item.DateTransferred = CDate(.Fields("DateTransferred").Value)
            item.ProcessingStatus = CType(CInt(.Fields("ProcessingStatus").Value), VbmBudgetFileProcessingStatus)
        End With
        Return item
    End Function

    ''' <summary>
    ''' Return a single budget file item as found by an SQL statement.
    ''' </summary>
    ''' <param name="SqlCommand">SQL SELECT command text</param>
    ''' <returns> Budget file item or NULL</returns>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetFileItem
        Dim rs As ADODB.Recordset = Nothing
        Try
            ' Open a recordset for the supplied SQL statement
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' Only the first matching row is read; any further matches are ignored.
            If rs.EOF Then
                ' Return NULL if no more records
                Return Nothing
            End If
            ' Create and return the new object
            Return ReadHelper(rs)
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            ' The recordset is wrapped up on every path, including the early Return Nothing and
            ' the error return.
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Return a list of budget file items as found by an SQL statement.
    ''' </summary>
    ''' <param name="SqlCommand">SQL SELECT command text</param>
    ''' <returns> List of budget file items (empty list <> null) or Nothing on error</returns>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetFileItem)
        Dim list As New List(Of VbmBudgetFileItem)
        Dim rs As ADODB.Recordset = Nothing
        Try
            ' Open a recordset for the supplied SQL statement
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            Do While Not rs.EOF
                ' Add a new item to the list
                list.Add(ReadHelper(rs))
                ' Move to the next record
                rs.MoveNext()
            Loop
            ' An empty list means nothing matched; Nothing is returned only on error, so callers
            ' must tell the two apart.
            Return list
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Return a list of budget file items as found by an SQL statement.
    ''' </summary>
    ''' <param name="SqlCommand">SQL SELECT command text</param>
    ''' <returns> List of budget file items (empty list <> null) or Nothing on error</returns>
    Private Function GetResultSortedList(ByVal SqlCommand As String) As SortedList(Of String, VbmBudgetFileItem)
        Dim list As New SortedList(Of String, VbmBudgetFileItem)
        Dim rs As ADODB.Recordset = Nothing
        Dim f As VbmBudgetFileItem
        Try
            ' Open a recordset for the supplied SQL statement
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            Do While Not rs.EOF
                ' Add a new item to the list
                f = ReadHelper(rs)
                ' The list is keyed by Guid, so it comes back in Guid order whatever the SQL ORDER
                ' BY says. A repeated Guid, such as one file linked to the same user twice, makes
                ' Add throw, and the whole result becomes Nothing.
                list.Add(f.Guid, f)
                ' Move to the next record
                rs.MoveNext()
            Loop
            Return list
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Find all budget files that belong to a specified group and have the specified
    ''' type.
    ''' </summary>
    ''' <param name="BudgetGroupGuid">GUID of parent budget group</param>
    ''' <param name="FileType">Type of file to be found</param>
    ''' <remarks>Users with profiles that have appropriate permissions can see all
    ''' files.
    '''</remarks>
    Public Function FindListSecureByParentGuidForDisplay(ByVal BudgetGroupGuid As String, ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Dim SqlCommand As String
        ' Users whose profile grants budget-file management see every file in the group. Anyone
        ' else sees only the files linked to their UserId through ObjectGuid in the budget-user
        ' table.
        If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
            SqlCommand = "SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & oAgora.Fenteno.ValueFormatForSql(BudgetGroupGuid, False) & _
                " AND FileType=" & CInt(FileType) & " ORDER BY DisplayIndex"
        Else
            SqlCommand = "SELECT f.* FROM " & TableName & " f, " & _
                    Connection.Database.TableHandlers.BudgetUser.TableName & " b WHERE f.Guid=b.ObjectGuid AND f.BudgetGroupGuid=" & oAgora.Fenteno.ValueFormatForSql(BudgetGroupGuid, False) & _
                    " AND f.FileType=" & CInt(FileType) & " AND b.UserId=" & Connection.Filter.CurrentUser.UserId & " ORDER BY DisplayIndex"
        End If
        Return GetResultList(SqlCommand)
    End Function

    ''' <summary>
    ''' Find all budget files available for displaying in the filter.
    ''' </summary>
    ''' <remarks>If the user's profile does not allow access to all files then only
    ''' the files available to the user are returned.</remarks>
    Public Function FindListSecureForFilter() As SortedList(Of String, VbmBudgetFileItem)
        Dim SqlCommand As String
        ' This uses the same access rule as FindListSecureByParentGuidForDisplay, without the
        ' group and type restriction.
        If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
            SqlCommand = "SELECT * FROM " & TableName & " ORDER BY Guid"
        Else
            SqlCommand = "SELECT f.* FROM " & TableName & " f, " & _
                    Connection.Database.TableHandlers.BudgetUser.TableName & " b WHERE f.Guid=b.ObjectGuid AND b.UserId=" & Connection.Filter.CurrentUser.UserId & " ORDER BY Guid"
        End If
        Return GetResultSortedList(SqlCommand)
    End Function

    ''' <summary>
    ''' Return the budget file for a specified GUID.
    ''' </summary>
    ''' <param name="Guid">Unique identifier for the file</param>
    ''' <returns>Item or NULL</returns>
    Public Function FindByGuid(ByVal Guid As String) As VbmBudgetFileItem
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Guid=" & oAgora.Fenteno.ValueFormatForSql(Guid, False))
    End Function

    ''' <summary>
    ''' Return the file for a secified file GUID.
    ''' </summary>
    ''' <param name="FileGuid">Unique indentifier of workbook file</param>
    ''' <returns>Item or NULL</returns>
    Public Function FindByFileGuid(ByVal FileGuid As String) As VbmBudgetFileItem
        ' If several rows share a FileGuid, only the first row returned is used.
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE FileGuid=" & oAgora.Fenteno.ValueFormatForSql(FileGuid, False))
    End Function

    ''' <summary>
    ''' Read and return a list of all items for the specified parent GUID.  The items
    ''' are ordered by the display index.
    ''' </summary>
    ''' <param name="BudgetGroupGuid">GUID of parent budget group</param>
    ''' <returns>List of items (empty list <> NULL) or NULL on error</returns>
    ''' <remarks>The returned list is not filtered.</remarks>
    Public Function GetItemsByDisplayOrder(ByVal BudgetGroupGuid As String, ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Dim list As New List(Of VbmBudgetFileItem)
        ' This query ignores user access, unlike FindListSecureByParentGuidForDisplay; it returns
        ' every file of this type in the group.
        Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & _
            oAgora.Fenteno.ValueFormatForSql(BudgetGroupGuid, False) & " AND FileType=" & oAgora.Fenteno.ValueFormatForSql(CInt(FileType), False) & " ORDER BY BudgetGroupGuid, DisplayIndex"
        Dim rs As ADODB.Recordset = Nothing
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            Do While Not rs.EOF
                list.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop
            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Add a new budget file to the database
    ''' </summary>
    ''' <param name="Item">Item to be inserted</param>
    ''' <returns>True means success; false means failure</returns>
    Public Function Add(ByVal Item As VbmBudgetFileItem) As Boolean
        Return DatabaseInsert(Item)
    End Function

    ''' <summary>
    ''' Insert into the base table.
    ''' </summary>
    ''' <param name="Item">Item to be inserted</param>
    ''' <returns>True means success; false means failure</returns>
    Private Function DatabaseInsert(ByVal Item As VbmBudgetFileItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        ' Every path out of this method either commits or reaches ErrExit, which rolls back. An
        ' exception is logged in the Catch and then falls through to ErrExit as well.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            ' An empty Guid is filled from the connection's date and time. Callers can leave it
            ' blank and read the assigned value back from the item after the call.
            If Item.Guid = "" Then
                Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
            End If
            Dim SqlHandlerInsert As New Agora.Needle.SqlHandlerInsert(TableName)
            ' These values carry no column names, so their sequence alone decides where each one
            ' lands. A new field has to go at its matching position.
            SqlHandlerInsert.AddValue(Item.Guid, False)
            SqlHandlerInsert.AddValue(Item.Name, False)
            SqlHandlerInsert.AddValue(Item.ProfileGuid, False)
            SqlHandlerInsert.AddValue(Item.BudgetGroupGuid, False)
            SqlHandlerInsert.AddValue(CInt(Item.FileType), False)
            SqlHandlerInsert.AddValue(Item.FileGuid, False)
            SqlHandlerInsert.AddValue(Item.FileStatusGuid, False)
            SqlHandlerInsert.AddValue(Item.ContactGuid, False)
            SqlHandlerInsert.AddValue(Item.DateDue, False)
            SqlHandlerInsert.AddValue(Item.DisplayIndex, False)
            SqlHandlerInsert.AddValue(Item.DispatchPath, False)
            ' Comments are inserted as a placeholder here. They are written as a blob through a
            ' recordset below, once the row exists.
            SqlHandlerInsert.AddValue("0", True)
            SqlHandlerInsert.AddValue(Item.DateDispatched, False)
            SqlHandlerInsert.AddValue(Item.DateReceived, False)
            SqlHandlerInsert.AddValue(Item.DateValidated, False)
            SqlHandlerInsert.AddValue(Item.DateTransferred, False)
            SqlHandlerInsert.AddValue(CInt(Item.ProcessingStatus), False)
            If SqlHandlerInsert.Execute(Connection.Object, Connection.FentenoProductCode) = False Then
                GoTo ErrExit
            End If

            ' The row just inserted is re-read by its Guid, inside the same transaction, so the
            ' comment blob can be stored on it.
            Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE Guid=" & oAgora.Fenteno.ValueFormatForSql(Item.Guid, False)
            Dim rs As ADODB.Recordset = Nothing
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                oNeedle.SqlHandlerMiscellaneous.WriteStringToBlob(Item.Comments, rs.Fields("Comments").Value)
                rs.Update()
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Unable to update record", TableName, ex.Message)
                GoTo ErrExit
            End Try

            ' Batch mode leaves the last-update and synchronisation records to the caller, as
            ' Restore does once after all its inserts.
            If IsBatchMode = False Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
                    GoTo ErrExit
                End If
                If Connection.WriteSynchronisationRecord() = False Then
                    GoTo ErrExit
                End If
            End If

            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

ErrExit:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Clear a contact GUID from all budget files that match.
    ''' </summary>
    ''' <param name="ContactGuid">GUID of contact to be cleared</param>
    ''' <returns>True means success; false means failure</returns>
    Public Function DeleteContactGuid(ByVal ContactGuid As String) As Boolean
        Dim SqlCommand As String = ""
        Dim list As List(Of VbmBudgetFileItem)
        Dim i As Integer
        ' Without the management permission, only files linked to the current user are cleared.
        ' Other files keep the contact.
        If oAgora.User.ProfileGrantsAccessTo(Connection.Filter.CurrentUser.UserName, Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
            SqlCommand = "SELECT * FROM " & TableName & " WHERE ContactGuid=" & oAgora.Fenteno.ValueFormatForSql(ContactGuid, False)
        Else
            SqlCommand = "SELECT f.* FROM " & TableName & " f, " & _
                    Connection.Database.TableHandlers.BudgetUser.TableName & " bu WHERE f.ContactGuid=" & oAgora.Fenteno.ValueFormatForSql(ContactGuid, False) & _
                    " AND f.Guid=bu.ObjectGuid AND bu.UserId=" & Connection.Filter.CurrentUser.UserId
        End If
        list = GetResultList(SqlCommand)
        If list Is Nothing Then Return False
        For i = 0 To list.Count - 1
            list(i).ContactGuid = ""
            ' Each file commits in its own transaction. A failure stops the loop, and the files
            ' already cleared stay cleared.
            If DatabaseUpdate(list(i), False) = False Then
                oAgora.Debug.Warning("Can't update Budget group item contact guid", list(i).Name, ContactGuid)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Delete one workbook from the database
    ''' </summary>
    ''' <param name="Item">Item to be deleted</param>
    ''' <returns>True means success; false means failure</returns>
    ''' <remarks>This method also deletes associated settings for the file</remarks>
    Public Function Delete(ByVal Item As VbmBudgetFileItem) As Boolean
        Return DatabaseDelete(Item)
    End Function

    ''' <summary>
    ''' Delete the base table
    ''' </summary>
    ''' <param name="Item">Item to be deleted</param>
    ''' <returns>True means success; false means failure</returns>
    Private Function DatabaseDelete(ByVal Item As VbmBudgetFileItem) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim SqlDelete As New SqlHandlerDelete(TableName)
            SqlDelete.AddWhereValue("Guid", Item.Guid, "=")
            If SqlDelete.Execute(Connection.Object, Connection.FentenoProductCode) = False Then
                GoTo ErrExit
            End If
            ' Delete any associated variable-value pair records
            Connection.Database.TableHandlers.WorkbookTransferValues.Delete(Item.Guid)
            If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
                GoTo ErrExit
            End If
            If Connection.WriteSynchronisationRecord() = False Then
                GoTo ErrExit
            End If
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

ErrExit:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Update an existing workbook in the database
    ''' </summary>
    ''' <param name="Item">Item to be updated</param>
    ''' <param name="IsBatchMode">True means don't update system table; default false</param>
    ''' <returns>True means success; false means failure</returns>
    Public Function Update(ByVal Item As VbmBudgetFileItem, Optional ByVal IsBatchMode As Boolean = False, Optional ByVal IsUpdateCacheAtIndex As Boolean = True) As Boolean
        Return DatabaseUpdate(Item, IsBatchMode)
    End Function

    ''' <summary>
    ''' Update the base table
    ''' </summary>
    ''' <param name="Item">Item to be updated</param>
    ''' <param name="IsBatchMode">True means don't update system table; default false</param>
    ''' <returns>True means success; false means failure</returns>
    Private Function DatabaseUpdate(ByVal Item As VbmBudgetFileItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        ' This follows the same commit-or-rollback pattern as DatabaseInsert: any failure below
        ' ends at ErrExit.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try

            Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE Guid=" & oAgora.Fenteno.ValueFormatForSql(Item.Guid, False)
            Dim rs As ADODB.Recordset = Nothing
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                ' If no row has this Guid, the recordset is empty and the first field assignment
                ' throws, so the update rolls back and returns False. Guid itself is never
                ' written, so an update cannot change it.
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                rs.Fields("Name").Value = oAgora.Fenteno.ValueForRecordSet(Item.Name)
                rs.Fields("ProfileGuid").Value = oAgora.Fenteno.ValueForRecordSet(Item.ProfileGuid)
                rs.Fields("BudgetGroupGuid").Value = oAgora.Fenteno.ValueForRecordSet(Item.BudgetGroupGuid)
                rs.Fields("FileType").Value = oAgora.Fenteno.ValueForRecordSet(CInt(Item.FileType))
                rs.Fields("FileGuid").Value = oAgora.Fenteno.ValueForRecordSet(Item.FileGuid)
                rs.Fields("FileStatusGuid").Value = oAgora.Fenteno.ValueForRecordSet(Item.FileStatusGuid)
                rs.Fields("ContactGuid").Value = oAgora.Fenteno.ValueForRecordSet(Item.ContactGuid)
                rs.Fields("DateDue").Value = oAgora.Fenteno.ValueForRecordSet(Item.DateDue)
                rs.Fields("DisplayIndex").Value = oAgora.Fenteno.ValueForRecordSet(Item.DisplayIndex)
                rs.Fields("DispatchPath").Value = oAgora.Fenteno.ValueForRecordSet(Item.DispatchPath)
                oNeedle.SqlHandlerMiscellaneous.WriteStringToBlob(Item.Comments, rs.Fields("Comments").Value)
                rs.Fields("DateDispatched").Value = oAgora.Fenteno.ValueForRecordSet(Item.DateDispatched)
                rs.Fields("DateReceived").Value = oAgora.Fenteno.ValueForRecordSet(Item.DateReceived)
                rs.Fields("DateValidated").Value = oAgora.Fenteno.ValueForRecordSet(Item.DateValidated)
                rs.Fields("DateTransferred").Value = oAgora.Fenteno.ValueForRecordSet(Item.DateTransferred)
                rs.Fields("ProcessingStatus").Value = oAgora.Fenteno.ValueForRecordSet(CInt(Item.ProcessingStatus))
                rs.Update()
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Unable to update record", TableName, ex.Message)
                GoTo ErrExit
            End Try

            If IsBatchMode = False Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
                    GoTo ErrExit
                End If
                If Connection.WriteSynchronisationRecord() = False Then
                    GoTo ErrExit
                End If
            End If

            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

ErrExit:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Find the array index for the specified budget file GUID
    ''' </summary>
    ''' <param name="Item">List of budget files</param>
    ''' <param name="Guid">Unique identifier</param>
    ''' <returns>Array index or -1 if not found</returns>
    Public Function FindIndexByGuid(ByVal Item As List(Of VbmBudgetFileItem), ByVal Guid As String) As Integer
        Dim i As Integer
        For i = 0 To Item.Count - 1
            ' The scan stops at the first match, so with duplicate GUIDs in the list the earliest
            ' index is returned.
            If Item(i).Guid = Guid Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Find the array index for the specified file GUID
    ''' </summary>
    ''' <param name="Item">List of budget files</param>
    ''' <param name="FileGuid">Unique identifier of the file</param>
    ''' <returns>Array index or -1 if not found</returns>
    Public Function FindIndexByFileGuid(ByVal Item As List(Of VbmBudgetFileItem), ByVal FileGuid As String) As Integer
        Dim i As Integer
        For i = 0 To Item.Count - 1
            ' The scan stops at the first match, so with duplicate FileGuids in the list the
            ' earliest index is returned.
            If Item(i).FileGuid = FileGuid Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Saves all data to disk in XML format.
    ''' </summary>
    ''' <param name="Writer">XML writer</param>
    ''' <param name="WorkingFolder">Folder for auxilliary files or blank string; currently always blank</param>
    ''' <returns>Success or failure</returns>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Dim list As List(Of VbmBudgetFileItem)
        Dim SqlCommand As String
        Dim i As Integer
        ' The whole table is read without any user-access join, so the backup holds every budget
        ' file.
        SqlCommand = "SELECT * FROM " & TableNameBase & " ORDER BY Guid"
        list = GetResultList(SqlCommand)
        Writer.WriteStartElement(TableNameBase)
        ' Count goes on the table element so that Restore knows how many Item elements to read
        ' before it reads them.
        Writer.WriteAttributeString("Count", list.Count.ToString)
        For i = 0 To list.Count - 1
            Writer.WriteStartElement("Item")
            ' This is written ahead of the item's own data so that Restore can build the right
            ' kind of item before handing it the reader.
            Writer.WriteElementString("FileType", CInt(list(i).FileType).ToString)
            list(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Return True
    End Function

    ''' <summary>
    ''' Restore the entire table from backup media
    ''' </summary>
    ''' <param name="Reader">XML reader positioned at start of data for this table</param>
    ''' <param name="BackupVersion">Backup version from global backup header element</param>
    ''' <param name="WorkingFolder">Folder for auxilliary files or empty string</param>
    ''' <returns>True means success, False means failure</returns>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim Counter As Integer
        Dim Count As Integer
        Dim i As Integer
        Dim Text As String = ""
        Dim StatusBar As GenericStatusBarDataItem = Nothing
        Dim Item As VbmBudgetFileItem

        ' The first attribute is the Count that Persist writes on the table element. With zero,
        ' the method returns at once and leaves the system and synchronisation records untouched.
        Count = CInt(Reader.GetAttribute(0))
        If Count = 0 Then
            Return True
        End If
        ' These two reads step off the table element onto the first Item element, in the layout
        ' Persist writes.
        Reader.Read()
        Reader.Read()
        For i = 0 To Count - 1
            ' The status bar text is captured only once. Each refresh then replaces the counter
            ' suffix instead of appending another one.
            If StatusBar Is Nothing Then
                StatusBar = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                Text = StatusBar.Text
            End If
            Counter += 1
            ' This refreshes on every fifteenth item, so a table of fewer than 15 files never
            ' shows a count. With Count = 120, the fifteenth item shows Text & " ( 15/120)": the
            ' counter is padded to the width of Count, so the text keeps a fixed width.
            If (Counter Mod 15) = 0 Then
                StatusBar.Text = Text & " (" & Counter.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If
            Reader.ReadStartElement("Item")
            ' FileType comes before the item data, as Persist writes it, because the item's
            ' constructor needs the type before Item.Restore reads the rest.
            Dim FileType As VbmBudgetFileType = CType(CInt(Reader.ReadElementString("FileType")), VbmBudgetFileType)
            Item = New VbmBudgetFileItem(FileType)
            Item.Restore(Reader, BackupVersion, WorkingFolder)
            ' Batch mode skips the per-row last-update and synchronisation writes; they are done
            ' once after the loop.
            If Not DatabaseInsert(Item, True) Then Return False
            Reader.ReadEndElement()
        Next
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
            GoTo ErrExit
        End If
        If Connection.WriteSynchronisationRecord() = False Then
            GoTo ErrExit
        End If
        Return True

ErrExit:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Return the name to be used against this handler for restore and backup
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

    ''' <summary>
    ''' Find all budget files matching specified criteria.  Neither filter nor GEM scope is
    ''' taken into account.
    ''' </summary>
    ''' <param name="ProfileGuid">The GUID of the profile</param>
    ''' <param name="FileType">Profile data type</param>
    ''' <returns>All records that match filter criteria</returns>
    ''' <remarks>No filtering is applied</remarks>
    Public Function FindArrayListForProfileDataIntegrity(ByVal ProfileGuid As String, ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE ProfileGuid=" & oAgora.Fenteno.ValueFormatForSql(ProfileGuid, False) & " ORDER BY Guid")
    End Function

    ''' <summary>
    ''' Find all budget files that belong to a group and have a specified profile data
    ''' type.  Neither filter nor gemscope is taken into account.
    ''' </summary>
    ''' <param name="BudgetGroupGuid">GUID of the parent budget group</param>
    ''' <param name="FileType">Type of associated profile data</param>
    ''' <remarks>No filtering is applied</remarks>
    Public Function FindArrayListForBudgetGroupDataIntegrity(ByVal BudgetGroupGuid As String, ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & oAgora.Fenteno.ValueFormatForSql(BudgetGroupGuid, False) & " AND FileType=" & CInt(FileType).ToString & " ORDER BY Guid")
    End Function

    ''' <summary>
    ''' Assign a display order, where it is currently zero, on all records.
    ''' </summary>
    ''' <returns> True means success; false means failure</returns>
    Public Function UpgradeSchemaFrom1To2ForData() As Boolean
        Dim ParentGuids As List(Of String)
        ' FindDistinctParentGuids returns an empty or partial list on error. The upgrade then
        ' renumbers fewer groups without failing.
        ParentGuids = FindDistinctParentGuids()
        Dim rs As ADODB.Recordset = Nothing
        Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE BudgetGroupGuid={PG} ORDER BY Guid"
        Dim DisplayIndex As Integer
        Dim i As Integer
        ' Every row in each group is renumbered 1..n in Guid order, across all file types
        ' together, whatever its current index.
        For i = 0 To ParentGuids.Count - 1
            ' Numbering restarts at 1 for each group.
            DisplayIndex = 1
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand.Replace("{PG}", oAgora.Fenteno.ValueFormatForSql(ParentGuids(i), False)), False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                Do While Not rs.EOF
                    rs.Fields("DisplayIndex").Value = DisplayIndex
                    DisplayIndex += 1
                    rs.Update()
                    rs.MoveNext()
                Loop
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
                Return False
            End Try
        Next
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rewrite the comments of all budget files as blobs; also reset all dates
    ''' for DateDue to 12 midnight.
    ''' </summary>
    ''' <returns>True means success; False means failure</returns>
    Public Function UpgradeSchemaFrom2To3ForData() As Boolean
        Dim rs As ADODB.Recordset = Nothing
        Dim RawText As String = ""
        Dim SqlCommand As String = "SELECT Guid, Name, Comments, DateDue FROM " & TableName & " ORDER BY Guid"
        Dim d As DateTime
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
            Do While Not rs.EOF
                ' During a restore the comments are left alone, and only DateDue is normalised.
                If Connection.IsRestoreInProgress = False Then
                    ' This information is not available in the backup version
                    RawText = New System.Text.ASCIIEncoding().GetString(CType(rs.Fields("Comments").Value, Byte()))
                    oNeedle.SqlHandlerMiscellaneous.WriteStringToBlob(RawText, rs.Fields("Comments").Value)
                End If
                ' Make date variable
                d = CDate(rs.Fields("DateDue").Value)
                ' Create fixed variable
                d = New DateTime(d.Year, d.Month, d.Day, 0, 0, 0, 0)
                ' Copy fixed variable to database record
                rs.Fields("DateDue").Value = d
                rs.Update()
                rs.MoveNext()
            Loop
            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
            Return False
        End Try
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Find all distinct parent GUIDS.
    ''' </summary>
    ''' <returns>List of GUIDs; empty list means no files or error</returns>
    Private Function FindDistinctParentGuids() As List(Of String)
        Dim rs As ADODB.Recordset = Nothing
        Dim SqlCommand As String = "SELECT DISTINCT BudgetGroupGuid  FROM " & TableName
        Dim list As New List(Of String)
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            Do While Not rs.EOF
                ' If this throws partway through, the GUIDs read so far are still returned.
                list.Add(CStr(rs.Fields(0).Value))
                rs.MoveNext()
            Loop
            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Check if file name already exists for a specified budget group.
    ''' </summary>
    ''' <param name="ParentGuid">Unique GUID of parent</param>
    ''' <param name="Name">File name</param>
    ''' <returns>True means file name exists; false means it does not</returns>
    Public Function IsExistsName(ByVal ParentGuid As String, ByVal Name As String) As Boolean
        Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & _
            oAgora.Fenteno.ValueFormatForSql(ParentGuid, False) & " AND Name=" & oAgora.Fenteno.ValueFormatForSql(Name, False)
        Dim rs As ADODB.Recordset = Nothing
        ' The result starts as True, so a failed query reports the name as taken. Creating a
        ' duplicate is then refused rather than allowed.
        Dim result As Boolean = True
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' RecordCount is exact with the client-side cursor opened here. The match covers the
            ' whole group across all file types.
            result = (rs.RecordCount <> 0)
            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Fix display order, after a workbook has been put into error
    ''' </summary>
    ''' <param name="Guid">GUID of parent budget group</param>
    ''' <param name="IsBatchMode">True means don't update system table; default false</param>
    Public Sub OrderFix(ByVal Guid As String, ByVal FileType As VbmBudgetFileType, Optional ByVal IsBatchMode As Boolean = False)
        Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & _
            oAgora.Fenteno.ValueFormatForSql(Guid, False) & " AND FileType=" & oAgora.Fenteno.ValueFormatForSql(CInt(FileType), False) & " ORDER BY DisplayIndex"
        Dim rs As ADODB.Recordset = Nothing
        ' The group's files of this type are renumbered 1..n in their current order, closing gaps:
        ' stored 1,2,3,4,7 becomes 1,2,3,4,5. Rows with equal indexes keep whatever order the
        ' database returns.
        Dim DisplayIndex As Integer = 1
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
            Do While Not rs.EOF
                rs.Fields("DisplayIndex").Value = DisplayIndex
                DisplayIndex += 1
                rs.Update()
                rs.MoveNext()
            Loop
            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
            Return
        End Try
        If IsBatchMode = False Then
            Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile)
            Connection.WriteSynchronisationRecord()
        End If
    End Sub

    ''' <summary>
    ''' Reorder display group
    ''' </summary>
    ''' <param name="ParentGuid">GUID of parent budget</param>
    ''' <param name="GuidToMove">GUID of item being relocated</param>
    ''' <param name="TargetGuid">New location</param>
    ''' <param name="FileType">Type of file for which we want to reorder</param>
    ''' <returns>True means success; false means failure</returns>
    Public Function Reorder(ByVal ParentGuid As String, ByVal GuidToMove As String, ByVal TargetGuid As String, ByVal FileType As VbmBudgetFileType) As Boolean
        Dim SqlCommand As String = "SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & _
            oAgora.Fenteno.ValueFormatForSql(ParentGuid, False) & " AND FileType=" & oAgora.Fenteno.ValueFormatForSql(CInt(FileType), False) & " ORDER BY DisplayIndex"
        Dim rs As ADODB.Recordset = Nothing
        Dim DisplayIndex As Integer = 1
        Dim SqlGuid As String = ""
        Dim ObjectMoving As VbmBudgetFileItem = Nothing
        Dim ObjectTarget As VbmBudgetFileItem = Nothing
        Dim DisplayOrderTarget As Integer
        Try
            ' If either GUID has no row, FindByGuid returns Nothing. The next dereference then
            ' throws, and the outer handler returns False before any row is changed.
            ObjectMoving = FindByGuid(GuidToMove)
            ObjectTarget = FindByGuid(TargetGuid)
            DisplayOrderTarget = ObjectTarget.DisplayIndex
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                Do While Not rs.EOF
                    ' This is trimmed like ReadHelper's values, so the comparisons with the item
                    ' GUIDs below match even when the column pads the value.
                    SqlGuid = rs.Fields("Guid").Value.ToString.TrimEnd
                    ' The branch is chosen from the indexes stored before this pass, not from the
                    ' values being rewritten. Moving down puts the item just after the target;
                    ' moving up puts it just before. The worked numbers below assume the stored
                    ' indexes run 1..n, as OrderFix leaves them.
                    If ObjectMoving.DisplayIndex < ObjectTarget.DisplayIndex Then
                        ' Moving down the list
                        ' The upper limit for the variable DisplayIndex will be increased by the
                        ' number of records that have a field value of TargetGuid.  The normal
                        ' condiion will rule through all records from the top of the list down
                        ' until 1 or more copies of TargetGuid are encountered.  In this case,
                        ' The first time it happens, the second clause of the condition comes into
                        ' play and the DisplayIndex variable is incremented by 1.  Every other record
                        ' that is a copy of TargetGuid will be handled by the third clause of the condition
                        ' and the DisplayIndex variable will be incremented by 2.
                        ' The record for GuidToMove will be ignored by the third clause of the condition
                        ' until it is actually reached.  However, the partial increment means that when it
                        ' is actually reached, the increment will reduced and GuidToMove will be written
                        ' to the top of the section after TargetGuid as required.
                        ' After this, the copies of TargetGuid are ignored by the first clause of the condition
                        ' until the actual record is found, when the new value is calculated as DisplayIndex = DisplayIndex + 2
                        ' which makes DisplayIndex equal to the version originally assigned to TargetGuid.
                        If SqlGuid = GuidToMove Then
                            ' Example: with A1 B2 C3 D4 E5, moving B onto D gives A 1, B 4, C 2, D
                            ' 3 and E 5, so the order becomes A C D B E. B takes D's old index
                            ' while the counter stays behind, and C and D each move up by one.
                            rs.Fields("DisplayIndex").Value = ObjectTarget.DisplayIndex
                        ElseIf SqlGuid = TargetGuid Then
                            rs.Fields("DisplayIndex").Value = DisplayIndex
                            ' The number skipped after the target is the target's old index, which
                            ' the moving item already holds, so the rows after the target continue
                            ' past it without a clash.
                            DisplayIndex += 2
                        Else
                            rs.Fields("DisplayIndex").Value = DisplayIndex
                            DisplayIndex += 1
                        End If
                    Else
                        ' Moving up the list
                        ' The variable for DisplayIndex start with the smallest value; everything between
                        ' there and TargetGuid is incremented by 1.  When TargetGuid is encountered, its
                        ' value is changed to be equal to GuidToMove (the item being relocated) and its own
                        ' value is increased by 1 to become temporarily equal with the former entry for GuidToMove.
                        ' After this, the value of DisplayIndex is increased by 2 with each record to make a gap
                        ' at the point where GuidToMove used to be.
                        ' This means that when GuidToMove is finally encountered, the value of DisplayIndex is equal
                        ' to the old value at TargetGuid.
                        If SqlGuid = ObjectTarget.Guid Then
                            ' Example: with A1 B2 C3 D4 E5, moving D onto B gives A 1, B 3, C 4, D
                            ' 2 and E 7, so the order becomes A D B C E. Numbers 5 and 6 are left
                            ' unused, and the order still holds.
                            DisplayIndex += 1
                            rs.Fields("DisplayIndex").Value = DisplayIndex
                            DisplayIndex += 1
                        ElseIf SqlGuid = GuidToMove Then
                            ' The moving item takes the target's index as it was read before the
                            ' loop. The counter then jumps by two, so rows after it stay above
                            ' every value already written.
                            rs.Fields("DisplayIndex").Value = DisplayOrderTarget
                            DisplayIndex += 2
                        Else
                            rs.Fields("DisplayIndex").Value = DisplayIndex
                            DisplayIndex += 1
                        End If
                    End If
                    rs.Update()
                    rs.MoveNext()
                Loop
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Failed to update records from table " & TableName, ex.Message)
                Return False
            End Try
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Find the highest display order associated with the supplied parent GUID.
    ''' </summary>
    ''' <param name="BudgetGroupGuid">GUID of parent budget group</param>
    ''' <returns>Highest display order found or -1 on error</returns>
    Public Function GetMaxDisplayIndexByBudgetGroupGuid(ByVal BudgetGroupGuid As String, ByVal FileType As VbmBudgetFileType) As Integer
        Dim rs As ADODB.Recordset = Nothing
        Dim SqlCommand As String = "SELECT MAX(DisplayIndex) FROM " & TableName & " WHERE BudgetGroupGuid=" & _
            oAgora.Fenteno.ValueFormatForSql(BudgetGroupGuid, False) & " AND FileType=" & oAgora.Fenteno.ValueFormatForSql(CInt(FileType), False)
        Try
            If oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True) = False Then
                oAgora.Debug.Warning("Connection error", SqlCommand)
                Return -1
            End If
            ' MAX over no rows gives NULL, which is returned as 0, so an empty group reports 0.
            If IsDBNull(rs.Fields(0).Value) Then
                Return 0
            End If
            Return CInt(rs.Fields(0).Value)
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records " & TableName, ex.Message)
            Return -1
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Find the display index that is currently stored in the database for the
    ''' specified GUID.
    ''' </summary>
    ''' <param name="Guid">Unique identifier of this item</param>
    ''' <returns>Value in the DisplayIndex field or -1 on error</returns>
    Public Function GetDisplayIndexByGuid(ByVal Guid As String) As Integer
        Dim rs As ADODB.Recordset = Nothing
        Dim SqlCommand As String = "SELECT DisplayIndex FROM " & TableName & _
                " WHERE Guid=" & oAgora.Fenteno.ValueFormatForSql(Guid, False)
        Try
            If oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True) = False Then
                oAgora.Debug.Warning("Connection error", SqlCommand)
                Return -1
            End If
            ' A NULL DisplayIndex is reported as 0.
            If IsDBNull(rs.Fields(0).Value) Then
                Return 0
            End If
            Return CInt(rs.Fields(0).Value)
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records " & TableName, ex.Message)
            Return -1
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Find all files for a given budget group and file type.
    ''' </summary>
    ''' <param name="BudgetGroupGuid">Budget group GUID</param>
    ''' <param name="FileType">File type; could be either template or workbook</param>
    ''' <returns>List of files</returns>
    ''' <remarks>Files are sorted by GUID so that most recently listed first</remarks>
    Public Function FindListByParentAndFileType(ByVal BudgetGroupGuid As String, ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE BudgetGroupGuid=" & oAgora.Fenteno.ValueFormatForSql(BudgetGroupGuid, False) & " AND FileType='" & CInt(FileType) & "' ORDER BY Guid")
    End Function

    ''' <summary>
    ''' Find all files that belong to the specified contact and file type.
    ''' </summary>
    ''' <param name="ContactGuid">GUID of contact</param>
    ''' <param name="FileType">Type of file</param>
    ''' <returns>Files (possibly none) or null</returns>
    Public Function FindListByContactAndFileType(ByVal ContactGuid As String, ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE ContactGuid=" & oAgora.Fenteno.ValueFormatForSql(ContactGuid, False) & " AND FileType='" & CInt(FileType) & "' ORDER BY Guid")
    End Function

    ''' <summary>
    ''' Find all files of a given type
    ''' </summary>
    ''' <param name="FileType">Type of file</param>
    ''' <returns>Files (possibly none) or null</returns>
    Public Function FindListByFileType(ByVal FileType As VbmBudgetFileType) As List(Of VbmBudgetFileItem)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE FileType='" & CInt(FileType) & "' ORDER BY Guid")
    End Function

    ''' <summary>
    ''' For the specified status GUID, change all workbooks to the new status code
    ''' </summary>
    ''' <param name="OldStatusGuid">Former status GUID</param>
    ''' <param name="NewStatusGuid">New status GUID</param>
    ''' <returns>True means succes; false means failure</returns>
    Public Function UpdateStatusCodeAll(ByVal OldStatusGuid As String, ByVal NewStatusGuid As String) As Boolean
        Dim list As List(Of VbmBudgetFileItem)
        list = GetResultList("SELECT * FROM " & TableName & " WHERE FileStatusGuid=" & oAgora.Fenteno.ValueFormatForSql(OldStatusGuid, False) & " ORDER BY Guid")
        Dim i As Integer
        Dim WorkbookFile As VbmBudgetFileItemHelperWorkbook
        Try
            For i = 0 To list.Count - 1
                ' Set processing status depending on whether the new status has transfer allowed
                list(i).FileStatusGuid = NewStatusGuid
                ' The new status is looked up again for every file. If it does not exist, the
                ' dereference throws and the method returns False; files handled before that point
                ' are already committed.
                If Connection.Database.TableHandlers.FileStatus.FindByGuid(NewStatusGuid).IsTransferAllowed = True Then
                    ' Determine whether new workbook is suitable for processing
                    If list(i).FileType = VbmBudgetFileType.Workbook Then
                        WorkbookFile = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(list(i).Guid)
                        If WorkbookFile Is Nothing Then
                            list(i).ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
                        ElseIf WorkbookFile.Workbook.Worksheets.Count = 0 Then
                            list(i).ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
                        Else
                            list(i).ProcessingStatus = VbmBudgetFileProcessingStatus.Ready
                        End If
                    End If
                Else
                    ' A status without transfer sets NotReady on files of every type.
                    list(i).ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
                End If
                ' Each file commits separately. A failure stops the loop, and earlier files stay
                ' at the new status.
                If DatabaseUpdate(list(i), False) = False Then
                    Return False
                End If
            Next
        Catch ex As Exception
            oAgora.Debug.Warning("Unable to reset processing status on all workbooks", ex.Message)
            Return False
        End Try
        Return True
    End Function

End Class

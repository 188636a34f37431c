''' <summary>
''' Stores and maintains the rows that give a user a permission value on a budget object, where each
''' row is keyed by a user id and an object type and guid. ReadHelper turns the current recordset
''' row into a VbmBudgetUser, and GetResultSingle and GetResultList feed every SELECT through it.
''' Every write method opens a transaction on the shared connection and jumps out with Exit Try on
''' the first failed step, which leads to a rollback and a False result; success commits instead.
''' Non-batch writes also record a BudgetUser last-update mark and a synchronisation record, while
''' batch callers such as Restore and AddDefaultUsers write those once at the end.
''' </summary>
Public Class DatabaseHandlerBudgetUser
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    Public Sub New(ByVal ConnectionIndex As Integer)
        ' The base class is given the connection index and the base table name, and it supplies
        ' TableName, TableNameBase and Connection to the rest of the class.
        MyBase.New(ConnectionIndex, "lasAG_GvbmBudgetUser")
    End Sub

    ''' <summary>
    ''' Reads the four columns of the row the recordset is on without moving it, so callers must
    ''' call MoveNext themselves. Trailing spaces are trimmed from ObjectGuid so that it compares
    ''' equal to guids passed in from elsewhere, as in AddDefaultUsers.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetUser
        Dim Item As New VbmBudgetUser

        Item.UserId = CType(rs.Fields("UserId").Value, Integer)
        Item.ObjectType = CType(rs.Fields("ObjectType").Value, VbmBudgetObjectStyle)
        Item.ObjectGuid = CType(rs.Fields("ObjectGuid").Value, String).TrimEnd
        Item.Permissions = CType(rs.Fields("Permissions").Value, Integer)

        Return Item
    End Function

    ''' <summary>
    ''' Only the first row of the result is read. Both an empty result and a failed query give
    ''' Nothing, so callers cannot tell "not found" from "error".
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetUser
        '
        ' Used for return values - so just the one
        '
        Dim rs As ADODB.Recordset = Nothing 

        Try

            ' The product has to be selected on the shared Fenteno object before the recordset is
            ' opened on this connection.
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)
            If rs.EOF Then
                Return Nothing
            End If
            Return ReadHelper(rs)

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            ' Runs on every path, including the early Return Nothing on EOF, so the recordset is
            ' always wrapped up.
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' An empty result gives an empty list, but a failed read gives Nothing, so a caller that uses
    ''' Count straight away needs the query to succeed.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetUser)
        '
        ' Used for building up lists of values
        '
        Dim List As New List(Of VbmBudgetUser)
        Dim rs As ADODB.Recordset = Nothing 

        Try

            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)

            Do While Not rs.EOF
                List.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop

            Return List

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

#Region "Database actions"

#Region "Insert"

    ''' <summary>
    ''' Non-batch insert, so a successful add also writes the last-update mark and the
    ''' synchronisation record.
    ''' </summary>
    Public Function Add(ByVal Item As VbmBudgetUser) As Boolean
        Return DatabaseInsert(Item, False)
    End Function

    ''' <summary>
    ''' Inserts one row in its own transaction. With IsBatchMode True it skips the last-update mark
    ''' and the synchronisation record, so the caller must write both after the batch.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmBudgetUser, ByVal IsBatchMode As Boolean) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            ' A UserId of 0 means "not yet assigned" and is replaced by the next free UserId in
            ' this table. The new value is written back into the caller's item.
            If Item.UserId = 0 Then
                Item.UserId = Connection.Database.SqlTableIntegerFieldNextGet("UserId", TableName)
            End If

            ' Values are added by position with no column names, so their order must stay UserId,
            ' ObjectType, ObjectGuid, Permissions to match the table layout that ReadHelper reads.
            Dim insert As New Agora.Needle.SqlHandlerInsert(TableName)

            insert.AddValue(Item.UserId)
            insert.AddValue(CType(Item.ObjectType, Integer))
            insert.AddValue(Item.ObjectGuid)
            insert.AddValue(Item.Permissions)

            If Not insert.Execute(Connection.Object, Connection.FentenoProductCode) Then
                '
                ' Constraint violation?
                '
                Exit Try
            End If

            If Not IsBatchMode Then

                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                    Exit Try
                End If

                If Not Connection.WriteSynchronisationRecord Then
                    Exit Try
                End If

            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        ' Reached both through Exit Try and after a caught exception.
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

#End Region

#Region "Delete"

    ''' <summary>
    ''' Removes rows by UserId alone, so every budget object row for that user goes, whatever the
    ''' item's ObjectType and ObjectGuid.
    ''' </summary>
    Public Function Delete(ByVal Item As VbmBudgetUser) As Boolean
        Return DatabaseDelete(Item)
    End Function

    Private Function DatabaseDelete(ByVal Item As VbmBudgetUser) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim delete As New Agora.Needle.SqlHandlerDelete(TableName)

            delete.AddWhereValue("UserId", Item.UserId)

            If Not delete.Execute(Connection.Object, Connection.FentenoProductCode) Then
                Exit Try
            End If

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                Exit Try
            End If

            If Not Connection.WriteSynchronisationRecord Then
                Exit Try
            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

#End Region

#Region "Update"

    Public Function Update(ByVal Item As VbmBudgetUser) As Boolean
        Return DatabaseUpdate(Item)
    End Function

    ''' <summary>
    ''' Sets the same Permissions on every row of the user, across all objects. This overload writes
    ''' the last-update mark but no synchronisation record.
    ''' </summary>
    Public Function Update(ByVal UserId As Integer, ByVal Permissions As Integer) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim updateHandler As New Agora.Needle.SqlHandlerUpdate(TableName)

            updateHandler.AddUpdateValue("Permissions", Permissions)
            updateHandler.AddWhereValue("UserId", UserId)

            If Not updateHandler.Execute(Connection.Object, Connection.FentenoProductCode) Then
                Exit Try
            End If

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                Exit Try
            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Only Permissions is changed. The row is found by UserId, ObjectType and ObjectGuid together,
    ''' so an item whose key fields do not match an existing row changes nothing.
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Item As VbmBudgetUser) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim update As New Agora.Needle.SqlHandlerUpdate(TableName)

            update.AddUpdateValue("Permissions", Item.Permissions)
            update.AddWhereValue("UserId", Item.UserId)
            update.AddWhereValue("ObjectType", CType(Item.ObjectType, Integer))
            update.AddWhereValue("ObjectGuid", Item.ObjectGuid)

            If Not update.Execute(Connection.Object, Connection.FentenoProductCode) Then
                Exit Try
            End If

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                Exit Try
            End If

            If Not Connection.WriteSynchronisationRecord Then
                Exit Try
            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

#End Region

#Region "Find"

    ''' <summary>
    ''' ObjectType is not part of the filter. Single quotes in the guid are doubled so the literal
    ''' stays valid SQL, for example a'b becomes 'a''b'.
    ''' </summary>
    Public Function FindByIdAndGuid(ByVal UserId As Integer, ByVal ObjectGuid As String) As VbmBudgetUser

        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE UserId=" & UserId & " AND ObjectGuid='" & Replace(ObjectGuid, "'", "''") & "'")

    End Function

#End Region

#End Region

#Region "Backup & Restore"

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        ' Sorting by ObjectGuid then UserId makes the backup order stable from run to run.
        Dim List As List(Of VbmBudgetUser) = GetResultList("SELECT * FROM " & TableName & " ORDER BY ObjectGuid, UserId")

        Writer.WriteStartElement(TableNameBase)
        ' Count has to stay the first attribute written, because Restore reads it back with
        ' GetAttribute(0) rather than by name.
        Writer.WriteAttributeString("Count", List.Count.ToString)

        For Idx As Integer = 0 To List.Count - 1
            Writer.WriteStartElement("Item")
            List(Idx).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next Idx

        Writer.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Reads the Count attribute, then inserts each Item element as a batch-mode row. After the
    ''' loop it writes the last-update mark and the synchronisation record once.
    ''' </summary>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim StatusMax As Integer
        Dim StatusIdx As Integer
        Dim StatusItem As Needle.GenericStatusBarDataItem = Nothing
        Dim StatusText As String = ""
        Dim Item As VbmBudgetUser = Nothing

        StatusMax = CType(Reader.GetAttribute(0), Integer)

        ' An empty table section is finished with no reads and no marks written.
        If StatusMax = 0 Then
            Return True
        End If

        ' Moves the reader on twice so that ReadStartElement("Item") finds the first item element.
        Reader.Read()
        Reader.Read()

        For Idx As Integer = 0 To StatusMax - 1

            ' The status bar item and its original text are fetched once, on the first row, and
            ' the original text is the base for every later progress message.
            If StatusItem Is Nothing Then
                StatusItem = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), Needle.GenericStatusBarDataItem)
                StatusText = StatusItem.Text
            End If
            StatusIdx += 1
            ' The progress text changes only on every 15th row. For example, with StatusMax 120,
            ' row 15 shows "text ( 15/120)", because the counter is padded to the three digits of
            ' 120.
            If StatusIdx Mod 15 = 0 Then
                StatusItem.Text = StatusText & " (" & _
                    StatusIdx.ToString.PadLeft(StatusMax.ToString.Length) & _
                    "/" & StatusMax.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If

            ' Each item element is consumed start to end, so the reader sits on the next item when
            ' the loop goes round again.
            Reader.ReadStartElement("Item")
            Item = New VbmBudgetUser
            Item.Restore(Reader, BackupVersion, WorkingFolder)
            ' Rows are inserted in batch mode, so the last-update mark and synchronisation record
            ' are written once after the loop. A row whose insert fails ends the restore with a
            ' failure result.
            If Not DatabaseInsert(Item, True) Then Return False
            Reader.ReadEndElement()

        Next Idx

        ' Each inserted row was committed in its own transaction, so this rollback does not take
        ' back the restored rows.
        If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
            SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
            Return False
        End If

        If Not Connection.WriteSynchronisationRecord Then
            SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
            Return False
        End If

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

#End Region

#Region "Report"

    ''' <summary>
    ''' Applies a permission value to one user on a list of budget objects. If IsAddUsers is True,
    ''' the user and any missing rows are created first.
    ''' </summary>
    Public Sub SafeUpdate(ByVal UserName As String, ByVal SiteId As String, ByVal Permissions As Integer, ByVal BudgetObjects As List(Of SytarelBudgetObject), ByVal IsAddUsers As Boolean, ByVal MaskNormal As Integer, ByVal MaskGrey As Integer)

        Const msg As String = "Error updating user"

        '
        ' See if our user is here at all??
        '
        Dim VbmUser As VbmUser = Connection.Database.TableHandlers.User.FindByNameAndSiteId(UserName, SiteId)

        ' When the user is missing and IsAddUsers is False, nothing is changed.
        If VbmUser Is Nothing Then
            If IsAddUsers Then

                VbmUser = New VbmUser
                VbmUser.UserName = UserName
                VbmUser.SiteId = SiteId
                VbmUser.Permissions = Permissions

                Connection.Database.TableHandlers.User.Add(VbmUser)

                ' The user is read back after Add so that VbmUser carries the UserId the database
                ' assigned. That id is then used as the key for every budget row below.
                VbmUser = Connection.Database.TableHandlers.User.FindByNameAndSiteId(VbmUser.UserName, VbmUser.SiteId)

                If VbmUser Is Nothing Then
                    SytarelMain.oAgora.Debug.Warning("Couldn't add new user", UserName)
                    Return
                End If
            Else
                Return
            End If
        End If

        For Idx As Integer = 0 To BudgetObjects.Count - 1

            Dim BudgetObject As SytarelBudgetObject = BudgetObjects.Item(Idx)
            ' Each lookup runs in its own query, so a list of n objects costs n SELECTs on top of
            ' the writes.
            Dim BudgetUser As VbmBudgetUser = FindByIdAndGuid(VbmUser.UserId, BudgetObject.Guid)

            Try

                If BudgetUser Is Nothing Then

                    If Not IsAddUsers Then
                        Continue For
                    End If

                    '
                    ' We want to ADD the user but only if they exist
                    '
                    BudgetUser = New VbmBudgetUser()
                    BudgetUser.UserId = VbmUser.UserId
                    BudgetUser.ObjectGuid = BudgetObject.Guid
                    BudgetUser.ObjectType = BudgetObject.Style
                    ' The stored value is what PermissionsApply makes of the two masks and the
                    ' requested Permissions, not Permissions as passed in. The update branch uses
                    ' the same calculation.
                    BudgetUser.Permissions = SecuritySettings.PermissionsApply(MaskNormal, MaskGrey, Permissions)

                    ' Non-batch insert, so each new row commits on its own and writes its own
                    ' marks.
                    If Not DatabaseInsert(BudgetUser, False) Then
                        Throw New Exception(msg)
                    End If

                Else

                    '
                    ' We want to update the user based on our Mask
                    '
                    BudgetUser.Permissions = SecuritySettings.PermissionsApply(MaskNormal, MaskGrey, Permissions)
                    If Not DatabaseUpdate(BudgetUser) Then
                        Throw New Exception(msg)
                    End If

                End If

            Catch ex As Exception

                SytarelMain.oAgora.Debug.Warning( _
                    SytarelMain.oNeedle.String.DebugMessageBuild(msg, ex.Message, VbmUser.UserName, MaskNormal.ToString, MaskGrey.ToString))

                ' The first failure logs the message and stops the whole loop. Rows already
                ' inserted or updated for earlier objects stay committed.
                Exit For

            End Try

        Next Idx

    End Sub

    ''' <summary>
    ''' Filters on both ObjectType and ObjectGuid, with quotes in the guid doubled.
    ''' </summary>
    Public Function FindList(ByVal o As SytarelBudgetObject) As List(Of VbmBudgetUser)

        Return GetResultList("SELECT * FROM " & TableName & _
                             " WHERE ObjectType=" & CInt(o.Style).ToString & _
                             " AND ObjectGuid='" & Replace(o.Guid, "'", "''") & "' ORDER BY ObjectGuid, UserId")

    End Function

#End Region

#Region "Utilities"
    ''' <summary>
    ''' Gives a new budget object its first rows inside one outer transaction. The current user
    ''' always gets a row first. A Budget then gets a row for every other user, and any other style
    ''' copies the rows of ParentGuid. All inserts are in batch mode, so the User and BudgetUser
    ''' marks and the synchronisation record are written once at the end.
    ''' </summary>
    Public Function AddDefaultUsers(ByVal Style As VbmBudgetObjectStyle, ByVal ObjectGuid As String, ByVal ParentGuid As String) As Boolean
        '
        ' So we make AG_user records for the things that don't have them. Background dupes
        ' will handle the rest of it
        '
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            '
            ' First create a record for the current user
            '
            Dim CurrentVbmUser As VbmUser = Connection.Database.TableHandlers.User.EnsureUserExists(SytarelMain.User.UserName, SytarelMain.User.SiteId)

            ' EnsureUserExists on the user table may create the current user, and this is why the
            ' User last-update mark is also written below.
            If CurrentVbmUser Is Nothing Then
                SytarelMain.oAgora.Debug.Warning("Can't find current user", SytarelMain.User.UserName, SytarelMain.User.UserId.ToString)
                Exit Try
            End If

            ' The current user's row takes its Permissions from the VbmUser record, not from the
            ' parent object's rows.
            Dim BudgetUser As VbmBudgetUser = ConvertVbmUserToBudgetUser(CurrentVbmUser, Style, ObjectGuid)

            If BudgetUser Is Nothing Then
                SytarelMain.oAgora.Debug.Warning("Can't create budget user", CurrentVbmUser.UserName, CurrentVbmUser.SiteId)
                Exit Try
            End If

            If Not DatabaseInsert(BudgetUser, True) Then
                Exit Try
            End If

            Select Case Style

                Case VbmBudgetObjectStyle.Budget
                    '
                    ' For a budget, all users get _ALL permissions. The users will sort themselves
                    ' out over time. It's a PITA but better than an integrity violation
                    '
                    Dim VbmUserList As List(Of VbmUser) = Connection.Database.TableHandlers.User.FindList
                    For Idx As Integer = 0 To VbmUserList.Count - 1
                        ' Equals is used to skip the current user, who already has a row from the
                        ' insert above.
                        If Not CurrentVbmUser.Equals(VbmUserList.Item(Idx)) Then

                            BudgetUser = ConvertVbmUserToBudgetUser(VbmUserList.Item(Idx), Style, ObjectGuid)

                            If BudgetUser Is Nothing Then
                                SytarelMain.oAgora.Debug.Warning("Can't create budget user", VbmUserList.Item(Idx).UserName, VbmUserList.Item(Idx).SiteId)
                                Exit Try
                            End If

                            If Not DatabaseInsert(BudgetUser, True) Then
                                Exit Try
                            End If

                        End If
                    Next Idx
                Case Else
                    '
                    ' For others. Trawl the entire table and basically dupe up the
                    ' parent records so that they own the new record. Inheritance passed down outside of the UI
                    '
                    Dim BudgetUserList As List(Of VbmBudgetUser) = GetResultList("SELECT * FROM " & TableName & " ORDER BY ObjectGuid, UserId")
                    Dim BudgetUserNew As VbmBudgetUser

                    For Idx As Integer = 0 To BudgetUserList.Count - 1
                        BudgetUserNew = BudgetUserList.Item(Idx)

                        If BudgetUserNew.ObjectGuid = ParentGuid Then
                            '
                            ' When this user looks up the tree user the model below, they will find
                            ' a similar user here, possibly themselves
                            '
                            BudgetUserNew = CType(BudgetUserNew.Clone, VbmBudgetUser)
                            BudgetUserNew.ObjectGuid = ObjectGuid
                            BudgetUserNew.ObjectType = Style

                            ' BudgetUser still holds the current user's row here. This check stops
                            ' a second insert for the same user on the new object.
                            If BudgetUser.UserId = BudgetUserNew.UserId Then
                                ' We already did this one
                            Else
                                If Not DatabaseInsert(BudgetUserNew, True) Then
                                    Exit Try
                                End If
                            End If
                        End If
                    Next Idx

            End Select

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.User) Then
                Exit Try
            End If

            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                Exit Try
            End If

            If Not Connection.WriteSynchronisationRecord Then
                Exit Try
            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Builds an unsaved row that takes the user's id and default Permissions. Nothing is written
    ''' to the database here.
    ''' </summary>
    Private Function ConvertVbmUserToBudgetUser(ByVal VbmUser As VbmUser, ByVal Style As VbmBudgetObjectStyle, ByVal ObjectGuid As String) As VbmBudgetUser
        Dim BudgetUser As New VbmBudgetUser

        BudgetUser.UserId = VbmUser.UserId
        BudgetUser.ObjectType = Style
        BudgetUser.ObjectGuid = ObjectGuid
        BudgetUser.Permissions = VbmUser.Permissions

        Return BudgetUser
    End Function

    ''' <summary>
    ''' Returns the existing row for the user and guid, or adds one that takes the user's own
    ''' Permissions. Nothing is returned when the user is missing, the UserId is 0, the guid is
    ''' Nothing, or the add fails.
    ''' </summary>
    Public Function EnsureUserExists(ByVal Style As VbmBudgetObjectStyle, ByVal VbmUser As VbmUser, ByVal ObjectGuid As String) As VbmBudgetUser
        If VbmUser Is Nothing Then
            Return Nothing
        End If

        If VbmUser.UserId = 0 Then
            Return Nothing
        End If

        If ObjectGuid Is Nothing Then
            Return Nothing
        End If

        ' The lookup ignores ObjectType, so a row for the same guid under another type counts as
        ' existing.
        Dim CurrentBudgetUser As VbmBudgetUser = FindByIdAndGuid(VbmUser.UserId, ObjectGuid)

        If CurrentBudgetUser Is Nothing Then
            CurrentBudgetUser = New VbmBudgetUser

            CurrentBudgetUser.UserId = VbmUser.UserId
            CurrentBudgetUser.ObjectType = Style
            CurrentBudgetUser.ObjectGuid = ObjectGuid
            CurrentBudgetUser.Permissions = VbmUser.Permissions

            ' Add runs a full non-batch insert, so the new row is committed before it is returned.
            If Not Add(CurrentBudgetUser) Then
                SytarelMain.oAgora.Debug.Warning("Unable to add user", VbmUser.UserName)
                Return Nothing
            End If

        End If

        Return CurrentBudgetUser
    End Function

    ''' <summary>
    ''' Removes every user row for the object. Batch callers must write the last-update mark and the
    ''' synchronisation record themselves.
    ''' </summary>
    Public Function Delete(ByVal ObjectGuid As String, Optional ByVal IsBatchMode As Boolean = False) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim deleteHandler As New Agora.Needle.SqlHandlerDelete(TableName)

            deleteHandler.AddWhereValue("ObjectGuid", ObjectGuid)

            If Not deleteHandler.Execute(Connection.Object, Connection.FentenoProductCode) Then
                Exit Try
            End If

            If Not IsBatchMode Then

                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                    Exit Try
                End If

                If Not Connection.WriteSynchronisationRecord Then
                    Exit Try
                End If

            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Removes the rows of one user on one object. IsBatchMode skips the marks, as in the
    ''' single-guid overload.
    ''' </summary>
    Public Function Delete(ByVal UserId As Integer, ByVal ObjectGuid As String, ByVal IsBatchMode As Boolean) As Boolean

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim deleteHandler As New Agora.Needle.SqlHandlerDelete(TableName)

            deleteHandler.AddWhereValue("UserId", UserId)
            deleteHandler.AddWhereValue("ObjectGuid", ObjectGuid)

            If Not deleteHandler.Execute(Connection.Object, Connection.FentenoProductCode) Then
                Exit Try
            End If

            If Not IsBatchMode Then

                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then
                    Exit Try
                End If

                If Not Connection.WriteSynchronisationRecord Then
                    Exit Try
                End If

            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

#End Region

#Region "Report"

    ''' <summary>
    ''' Builds a plain-text report of every row, grouped under the full path of each object and with
    ''' one line per user, followed by a legend. If any step throws, the warning is logged and the
    ''' text built so far is returned without the legend.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim rs As ADODB.Recordset = Nothing 
        Dim sql As String
        Dim b As New System.Text.StringBuilder
        Dim Item As VbmBudgetUser

        ' Sorting by ObjectType and then ObjectGuid keeps all rows of one object together, so one
        ' heading per guid change is enough.
        sql = "SELECT ObjectType, ObjectGuid, UserId, Permissions " & _
                "FROM " & TableName & _
                " ORDER BY ObjectType, ObjectGuid, UserId"

        Try
            Dim PrevObjectGuid As String
            Dim PrevObjectName As String
            Dim PrevObjectFullPath As String
            Dim VbmUser As VbmUser


            b.Append(SytarelMain.oAgora.Translate("@REPORT_BUDUSER").ToUpper)
            b.Append(vbCrLf)
            b.Append(vbCrLf)
            b.Append(SytarelMain.oAgora.Translate("@BUDGET_ITEM_NM"))
            b.Append(vbCrLf)
            b.Append(SytarelMain.oAgora.Translate("@SITE_CODE").PadRight(15) & _
                     " " & _
                     SytarelMain.oAgora.Translate("@USER_NAME").PadRight(15) & _
                     "  " & _
                     SecuritySettings.ConvertPermissionToReportHeader)
            b.Append(vbCrLf)
            b.Append(New String("-"c, 104))
            b.Append(vbCrLf)
            b.Append(vbCrLf)
            Item = Nothing
            VbmUser = Nothing
            PrevObjectGuid = ""
            PrevObjectName = ""
            PrevObjectFullPath = ""

            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, sql)

            Do While Not rs.EOF

                Item = New VbmBudgetUser

                Item.UserId = CType(rs.Fields("UserId").Value, Integer)
                Item.ObjectType = CType(rs.Fields("ObjectType").Value, VbmBudgetObjectStyle)
                Item.ObjectGuid = CType(rs.Fields("ObjectGuid").Value, String)
                Item.Permissions = CType(rs.Fields("Permissions").Value, Integer)

                ' A new guid starts a new group. Every group except the first is set apart by a
                ' blank line, and the path heading is underlined with one dash per character.
                If Item.ObjectGuid <> PrevObjectGuid Then
                    If PrevObjectGuid <> "" Then
                        b.Append(vbCrLf)
                    End If
                    PrevObjectGuid = Item.ObjectGuid
                    PrevObjectName = GetObjectName(PrevObjectGuid)
                    PrevObjectFullPath = Connection.BudgetObjectFullPathGet(Item.ObjectGuid)
                    b.Append(PrevObjectFullPath & vbCrLf & New String("-"c, PrevObjectFullPath.Length))
                    b.Append(vbCrLf)
                End If

                ' One user lookup is made for each row. If it finds no user, the resulting error
                ' ends the report early.
                VbmUser = Connection.Database.TableHandlers.User.FindByUserId(Item.UserId)
                b.Append(VbmUser.SiteId.PadRight(15))
                b.Append(" ")
                b.Append(VbmUser.UserName.PadRight(15))
                b.Append(" ")
                b.Append(SecuritySettings.ConvertPermissionToReportValue(Item.Permissions))
                b.Append(vbCrLf)

                rs.MoveNext()

            Loop

            b.Append(vbCrLf)
            b.Append(SytarelMain.oAgora.Translate("@CHART_LEGEND"))
            b.Append(vbCrLf)
            b.Append(New String("-"c, SytarelMain.oAgora.Translate("@CHART_LEGEND").Length))
            b.Append(vbCrLf)
            b.Append(SecuritySettings.ConvertPermissionToReportLegend)


        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try

        ' Runs after the Try block on both the success and the exception path.
        SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)

        Return b.ToString

    End Function

    ''' <summary>
    ''' Tries budgets, then budget groups, then workbook files, and returns the first non-empty
    ''' name, or "??" if none match. Because of On Error Resume Next, a lookup that throws leaves
    ''' Name as it was, and the next source is tried.
    ''' </summary>
    Private Function GetObjectName(ByVal ObjectGuid As String) As String
        On Error Resume Next

        Dim Name As String = Connection.Database.TableHandlers.Budget.FindByGuid(ObjectGuid).Name

        If Name <> "" Then
            Return Name
        End If

        Name = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ObjectGuid).Name

        If Name <> "" Then
            Return Name
        End If

        Name = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(ObjectGuid).File.Name

        If Name <> "" Then
            Return Name
        End If

        Return "??"

    End Function

    ''' <summary>
    ''' Wraps the single guid in a list and uses the list overload.
    ''' </summary>
    Public Function IsUserPermissionsConflict(ByVal UserId As Integer, ByVal Permissions As Integer, ByVal StartGuid As String) As Boolean
        '
        ' Do we have a permissions flag
        '
        Dim Guids As New List(Of String)

        Guids.Add(StartGuid)

        IsUserPermissionsConflict = IsUserPermissionsConflict(UserId, Permissions, Guids)

    End Function

    ''' <summary>
    ''' Returns True when the user has at least one row whose Permissions is greater than or equal
    ''' to the given value, limited to the listed guids. It returns False on no match and also on a
    ''' failed query.
    ''' </summary>
    Public Function IsUserPermissionsConflict(ByVal UserId As Integer, ByVal Permissions As Integer, ByVal Guids As List(Of String)) As Boolean
        '
        ' Do we have a permissions flag
        '
        Dim SqlHandler As New Agora.Needle.SqlHandlerSelect(TableName)
        Dim Command As String
        Dim Count As Integer

        SqlHandler.AddSelectColumnName("UserId")
        SqlHandler.AddWhereValue("UserId", UserId)
        SqlHandler.AddWhereValue("Permissions", Permissions, Needle.SqlHandlerOperator.GreaterThanEqualTo)

        '
        ' Access is linked to a trigger to ensure that it's contained
        ' by the same parents. By default it is selected just for the
        ' base group user adding a user to this
        '
        Try
            If Guids.Count <> 0 Then
                Dim Builder As New System.Text.StringBuilder
                Builder.Append("IN (")

                ' Empty guids are left out, and the separator goes before every entry after the
                ' first. For example, "", "A", "B" gives Count 2 and a list of the two formatted
                ' values A and B.
                For Idx As Integer = 0 To Guids.Count - 1
                    If Guids(Idx) <> "" Then
                        Count += 1
                        If Count <> 1 Then
                            Builder.Append(", ")
                        End If
                        Builder.Append(SytarelMain.oAgora.Fenteno.ValueFormatForSql(Guids(Idx)))
                    End If
                Next Idx

                Builder.Append(")")

                ' If every guid was empty, no ObjectGuid condition is added, and the check then
                ' covers all of the user's objects.
                If Count <> 0 Then
                    SqlHandler.AddWhereValue("ObjectGuid", Builder.ToString, True)
                End If
            End If

        Catch ex As Exception
            Exit Try
        End Try

        ' Finish is called on every exit path after Execute, so the handler's result set is
        ' released whether or not a row was found.
        If Not SqlHandler.Execute(Connection.Object, Connection.FentenoProductCode) Then
            SqlHandler.Finish()
            Return False
        End If

        If SqlHandler.EOF Then
            SqlHandler.Finish()
            Return False
        End If

        SqlHandler.Finish()
        Return True

    End Function

    ''' <summary>
    ''' Copies every user row of SourceGuid to NewGuid in one INSERT ... SELECT, keeping each row's
    ''' UserId, ObjectType and Permissions. No transaction is opened and no last-update mark or
    ''' synchronisation record is written here.
    ''' </summary>
    Public Function DuplicatePermissions(ByVal SourceGuid As String, ByVal NewGuid As String) As Boolean

        Dim b As New System.Text.StringBuilder

        b.Append("INSERT INTO " & TableName & "                                                               " & vbCrLf)
        b.Append("SELECT UserId, ObjectType, " & SytarelMain.oAgora.Fenteno.ValueFormatForSql(NewGuid) & ", Permissions    " & vbCrLf)
        b.Append("FROM lasAG_GvbmBudgetUser                                                                    " & vbCrLf)
        b.Append("WHERE ObjectGuid=" & SytarelMain.oAgora.Fenteno.ValueFormatForSql(SourceGuid) & "                        " & vbCrLf)

        Try
            Dim Exception As Exception = Nothing
            ' A failure is reported either through the False result or through an exception, and
            ' both give False to the caller.
            If Not SytarelMain.oAgora.Fenteno.ConnectionExecute(Connection.Object, b.ToString, Exception) Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

#End Region

End Class

' Reads and writes the rows of one contact table, turning each row into a VbmContact and back.
' Reads go through three private helpers. Each opens a client-side recordset for a SQL string,
' copies rows through ReadHelper, logs a warning and returns Nothing on any exception, and always
' wraps up the recordset. Add, Delete and Update each run in one transaction that also writes a
' contact last-update mark and a synchronisation record, and the whole transaction rolls back if
' any step fails. Persist and Restore move the rows to and from XML for backup, and Lookup shows a
' selection dialog built from the same list the manager uses.
Imports Agora.Needle

Partial Public Class DatabaseHandlerContact
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmContact")
    End Sub


    ''' <summary>
    ''' Copies only the current row and never moves the cursor, so callers must call MoveNext
    ''' themselves. Trailing blanks are trimmed from every text column. A DBNull column makes CStr
    ''' throw, and the calling helper catches that.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmContact
        Dim Item As New VbmContact
        Item.Guid = CStr(rs.Fields("Guid").Value).TrimEnd
        Item.Name = CStr(rs.Fields("Name").Value).TrimEnd
        Item.Description = CStr(rs.Fields("Description").Value).TrimEnd
        Item.Email = CStr(rs.Fields("Email").Value).TrimEnd
        Item.Telephone = CStr(rs.Fields("Telephone").Value).TrimEnd
        Item.Facsimile = CStr(rs.Fields("Facsimile").Value).TrimEnd
        Return Item
    End Function


    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmContact
        Dim rs As ADODB.Recordset = Nothing
        Try
            ' The product is selected before the recordset is opened on the connection, and every
            ' read in this class makes the same pair of calls in this order.
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' No matching row gives Nothing, which is also the result of a failed read, so callers
            ' cannot tell the two apart. When several rows match, only the first is returned.
            If rs.EOF Then Return Nothing
            Return ReadHelper(rs)
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            ' Runs on every path, including the early returns, so the recordset is released even
            ' when the query throws.
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function


    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmContact)
        Dim List As New List(Of VbmContact)
        Dim rs As ADODB.Recordset = Nothing
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' A query with no rows gives an empty list, while an exception gives Nothing.
            Do While Not rs.EOF
                List.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop
            Return List
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function


    Private Function GetResultSortedList(ByVal SqlCommand As String) As SortedList(Of String, VbmContact)
        Dim List As New SortedList(Of String, VbmContact)
        Dim rs As ADODB.Recordset = Nothing
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            Dim Item As VbmContact
            Do While Not rs.EOF
                Item = ReadHelper(rs)
                ' Keys are Guids, so the list comes back ordered by Guid whatever order the SQL
                ' used. A duplicate Guid makes Add throw, which lands in the Catch and discards
                ' the whole read.
                List.Add(Item.Guid, Item)
                rs.MoveNext()
            Loop
            Return List
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function


    ''' <summary>
    ''' Gets all values that should be put into the ListViewManager underneath
    ''' a row for the "Contact" class.
    ''' </summary>
    Public Function FindListForManager() As List(Of VbmContact)
        ' Ordering by Guid gives the manager, the lookup dialog and the backup the same stable row
        ' order.
        Return GetResultList( _
            "SELECT * FROM " & TableName & " ORDER BY Guid")
    End Function


    ''' <summary>
    ''' Adds an item to the database and writes a synchronisation (if enabled).
    ''' </summary>
    Public Function Add(ByVal Item As VbmContact) As Boolean
        ' Always a non-batch insert, so the last-update mark and synchronisation record are
        ' written for this single item.
        Return DatabaseInsert(Item)
    End Function


    ''' <summary>
    ''' Persists an item to the database and writes a synchronisation (if enabled).
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmContact, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            ' A blank Guid is generated from the connection's date and time before the insert, so
            ' a new item gets its key here.
            If Item.Guid = "" Then Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
            Dim Handler As New SqlHandlerInsert(TableName)
            ' No column names are given, so the order of these calls is what places each value in
            ' its column.
            Handler.AddValue(Item.Guid, False)
            Handler.AddValue(Item.Name, False)
            Handler.AddValue(Item.Description, False)
            Handler.AddValue(Item.Email, False)
            Handler.AddValue(Item.Telephone, False)
            Handler.AddValue(Item.Facsimile, False)
            If Not Handler.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo RollbackTransaction
            ' Restore passes batch mode to skip the per-row update mark and synchronisation
            ' record, and it writes them once after the last row instead.
            If IsBatchMode = False Then
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Contact) Then GoTo RollbackTransaction
                If Not Connection.WriteSynchronisationRecord Then GoTo RollbackTransaction
            End If
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            ' An exception falls through to the rollback label below, so a thrown error and a
            ' failed step both end in a rollback and False.
            oAgora.Debug.Warning(ex.Message)
        End Try
RollbackTransaction:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function


    ''' <summary>
    ''' Deletes an item from the database and writes a synchronisation (if enabled).
    ''' </summary>
    Public Function Delete(ByVal Item As VbmContact) As Boolean
        Return DatabaseDelete(Item)
    End Function


    ''' <summary>
    ''' Deletes an item from the database and writes a synchronisation (if enabled).
    ''' </summary>
    Private Function DatabaseDelete(ByVal Item As VbmContact) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim Handler As New SqlHandlerDelete(TableName)
            ' Only the Guid of Item is read, so the other fields do not affect which row is
            ' removed.
            Handler.AddWhereValue("Guid", Item.Guid, "=")
            If Not Handler.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo RollbackTransaction
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Contact) Then GoTo RollbackTransaction
            If Not Connection.WriteSynchronisationRecord Then GoTo RollbackTransaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
RollbackTransaction:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function


    ''' <summary>
    ''' Updates an item from the database and writes a synchronisation (if enabled).
    ''' </summary>
    Public Function Update(ByVal Item As VbmContact)
        ' Passes on the Boolean from DatabaseUpdate, even though the signature declares no return
        ' type.
        Return DatabaseUpdate(Item)
    End Function


    ''' <summary>
    ''' Updates an item from the database and writes a synchronisation (if enabled).
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Item As VbmContact) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim Handler As New SqlHandlerUpdate(TableName)
            Handler.AddUpdateValue("Name", Item.Name)
            Handler.AddUpdateValue("Description", Item.Description)
            Handler.AddUpdateValue("Email", Item.Email)
            Handler.AddUpdateValue("Telephone", Item.Telephone)
            Handler.AddUpdateValue("Facsimile", Item.Facsimile)
            ' Guid is the key and is not itself updated, so this method cannot change an item's
            ' Guid.
            Handler.AddWhereValue("Guid", Item.Guid)
            If Not Handler.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo RollbackTransaction
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Contact) Then GoTo RollbackTransaction
            If Not Connection.WriteSynchronisationRecord Then GoTo RollbackTransaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
RollbackTransaction:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function


    ''' <summary>
    ''' Opens a LookupBasic window and returns the selected
    ''' Guid or an empty string if no item was selected
    ''' </summary>
    Public Function Lookup(ByVal SelectedGuid As String) As String
        Try
            Dim Detail As Agora.Needle.Lookup.DetailBasic = Nothing
            ' GetLookupData fills Detail by reference. The title and first column header are then
            ' set to translated text.
            GetLookupData(Detail, SelectedGuid)
            Detail.Text = oAgora.Translate("@CONTACT")
            Detail.ColumnHeader(0).Text = oAgora.Translate("@NAME")
            Using LB As New LookupBasic(Detail)
                LB.ShowDialog()
                If Not LB.IsResultValid Then Return ""
                ' The selected row's Tag is an index into Detail.Item, and the Tag of that entry
                ' is returned as the Guid.
                Return CStr(Detail.Item(CInt(LB.lvItem.SelectedItems(0).Tag)).Tag)
            End Using
        Catch ex As Exception
        End Try
        ' Any exception, including one from building or showing the dialog, is swallowed and
        ' reported the same way as no selection.
        Return ""
    End Function


    Public Function FindByName(ByVal Name As String) As VbmContact
        ' Single quotes are doubled so a name with an apostrophe stays inside the SQL literal. If
        ' several contacts share a name, only the first row read is returned.
        Return GetResultSingle( _
            "SELECT * FROM " & TableName & " WHERE Name='" & Replace(Name, "'", "''") & "'")
    End Function


    Public Function FindByGuid(ByVal Guid As String) As VbmContact
        Return GetResultSingle( _
            "SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function


    ''' <summary>
    ''' Linear search over a list the caller already holds. It returns -1 for no match or an empty
    ''' list. For example, Guids A, B, C searched for C give 2.
    ''' </summary>
    Public Function FindIndexByGuid(ByVal Item As List(Of VbmContact), ByVal Guid As String) As Integer
        For Index As Integer = 0 To Item.Count - 1
            If Item(Index).Guid = Guid Then Return Index
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Writes all records into XML.
    ''' </summary>
    Public Function Persist( _
                    ByVal Writer As System.Xml.XmlTextWriter, _
                    ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Dim List As List(Of VbmContact) = GetResultList( _
            "SELECT * FROM " & TableName & " ORDER BY Guid")
        ' Restore reads this element's first attribute as the record count, so Count must stay the
        ' first attribute written.
        Writer.WriteStartElement(TableNameBase)
        Writer.WriteAttributeString("Count", List.Count.ToString)
        For Index As Integer = 0 To List.Count - 1
            Writer.WriteStartElement("Item")
            ' Each record's own fields are written by VbmContact.Persist inside an Item element.
            List.Item(Index).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Return True
    End Function


    ''' <summary>
    ''' Reads all records from XML.
    ''' </summary>
    Public Function Restore( _
                    ByVal Reader As System.Xml.XmlTextReader, _
                    ByVal BackupVersion As Integer, _
                    ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        ' Reads the record count from the first attribute of the current element, which Persist
        ' writes as Count.
        Dim Count As Integer = CInt(Reader.GetAttribute(0))
        Dim RecordIndex As Integer
        Dim Item As VbmContact = Nothing
        Dim AppendText As String = ""
        Dim CurrentStepStatusBarItem As GenericStatusBarDataItem = Nothing

        ' A count of zero is False, so an empty backup skips the loop and writes no update mark or
        ' synchronisation record.
        If Count Then
            ' The two Read calls move on from the table element before the loop reads the first
            ' Item start tag.
            Reader.Read()
            Reader.Read()
            For RestoreIndex As Integer = 0 To Count - 1
                If CurrentStepStatusBarItem Is Nothing Then
                    ' The status text is captured once, at the first record, so each progress
                    ' update replaces the old counter instead of appending to it.
                    CurrentStepStatusBarItem = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                    AppendText = CurrentStepStatusBarItem.Text
                End If
                RecordIndex += 1
                ' Progress is shown every 15 records, padded to the width of the total. With 120
                ' records, the 15th shows the text followed by " ( 15/120)".
                If RecordIndex Mod 15 = 0 Then
                    CurrentStepStatusBarItem.Text = AppendText & " (" & RecordIndex.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If
                Reader.ReadStartElement("Item")
                Item = New VbmContact
                Item.Restore(Reader, BackupVersion, WorkingFolder)
                ' In batch mode each row commits in its own transaction, so a failure stops the
                ' restore with the earlier rows already stored.
                If Not DatabaseInsert(Item, True) Then Return False
                Reader.ReadEndElement()
            Next
            ' After the last row, one transaction writes the update mark and synchronisation
            ' record that the batch inserts skipped.
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Contact) Then GoTo PROC_RollbackTransaction
            If Not Connection.WriteSynchronisationRecord Then GoTo PROC_RollbackTransaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
        End If
        Return True
PROC_RollbackTransaction:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function


    ''' <summary>
    ''' Same name as the XML element written by Persist, which ties a backup section to this table.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

    ''' <summary>
    ''' The rows of the lookup dialog: one a record, in the manager's order.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal SelectedGuid As String)
        Dim List As List(Of VbmContact) = FindListForManager()
        ' Names become the displayed texts and Guids the keys. Both come from one list, so their
        ' positions line up, in Guid order.
        LookupDataFill(Detail, List.ConvertAll(Function(i) i.Name), List.ConvertAll(Function(i) i.Guid), SelectedGuid)
    End Sub

End Class

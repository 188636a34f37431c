' Reads and writes the rows of one profile table, and saves them to XML or loads them back for
' backup and restore. Queries go through GetResultSingle or GetResultList, which open a recordset
' and turn rows into items with ReadHelper. Both release the recordset on every path. Add, Delete
' and Update each run in their own transaction that also writes the profile last-update record and
' a synchronisation record, and any failed step rolls back all of them. Restore inserts in batch
' mode, which skips those two writes per row, and makes them once after the loop. The number of
' super field columns always comes from the connected database model.
Imports System.Xml

Imports ADODB
Imports Agora.Needle
Imports Agora.Needle.Lookup

Partial Public Class DatabaseHandlerProfile
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region "Misc Functions"

    ''' <summary>
    ''' The base class gets the fixed table name and supplies the TableName, TableNameBase and
    ''' Connection that every query here relies on.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmProfile")
    End Sub

    ''' <summary>
    ''' Builds an item from the recordset's current row without moving the cursor, because the
    ''' caller advances it. With a model count of 3, columns SuperFieldValue1 to SuperFieldValue3 go
    ''' into indices 0 to 2. Trailing spaces are trimmed from every text value. A DBNull value would
    ''' make CStr throw, and the exception reaches the caller's Catch.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As Recordset) As VbmProfileItem
        Dim oItem As New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)

        With oItem
            .Guid = CStr(rs.Fields.Item("Guid").Value).TrimEnd
            .Name = CStr(rs.Fields.Item("Name").Value).TrimEnd
            For i = 0 To Connection.Database.DatabaseModelSuperFieldCount - 1
                .SuperFieldValue(i) = CStr(rs.Fields.Item("SuperFieldValue" & (i + 1).ToString).Value).TrimEnd
            Next
            .TemplateGuid = CStr(rs.Fields.Item("TemplateGuid").Value).TrimEnd
            .TransferName = CStr(rs.Fields.Item("TransferName").Value).TrimEnd
        End With

        Return oItem
    End Function

    ''' <summary>
    ''' Only the first row is used and any further matches are ignored. Nothing is returned both
    ''' when no row matches and when the read fails, so callers can't tell the two cases apart.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmProfileItem
        Dim rs As Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)

            If rs.EOF Then
                Return Nothing
            End If

            Return ReadHelper(rs)
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            ' Finally runs after the Return value has been worked out, so the wrapup is called on
            ' every path, even when the open failed and rs is still Nothing.
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Rows are collected in the query's order. An empty table gives an empty list, but a failed
    ''' read gives Nothing rather than a partial list.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmProfileItem)
        Dim Item As New List(Of VbmProfileItem)
        Dim rs As Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)

            While Not rs.EOF
                Item.Add(ReadHelper(rs))
                rs.MoveNext()
            End While

            Return Item
        Catch ex As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Public Function Add(ByVal Item As VbmProfileItem) As Boolean
        Return DatabaseInsert(Item)
    End Function

    ''' <summary>
    ''' An empty Guid is filled from a serialised form of the connection's date and time before the
    ''' row is built. In batch mode only the row is written, so the caller must write the update and
    ''' synchronisation records afterwards. Every failure or exception jumps to the rollback label,
    ''' so the commit is reached only when every step has succeeded.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmProfileItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            If Item.Guid = "" Then Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)

            Dim oSql As New SqlHandlerInsert(TableName)
            ' The values carry no column names, so their order must follow the table's columns:
            ' Guid, Name, the super field values (blank past those a restored item holds),
            ' TemplateGuid, TransferName.
            With Item
                oSql.AddValue(.Guid)
                oSql.AddValue(.Name)
                For i = 0 To Connection.Database.DatabaseModelSuperFieldCount - 1
                    oSql.AddValue(If(i < .SuperFieldValue.Length, .SuperFieldValue(i), ""))
                Next
                oSql.AddValue(.TemplateGuid)
                oSql.AddValue(.TransferName)
            End With
            If Not oSql.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo RollbackTransaction
            If Not IsBatchMode Then
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Profile) Then GoTo RollbackTransaction
                If Not Connection.WriteSynchronisationRecord Then GoTo RollbackTransaction
            End If
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo RollbackTransaction
        End Try

        oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Return True

RollbackTransaction:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Delete(ByVal Item As VbmProfileItem) As Boolean
        Return DatabaseDelete(Item)
    End Function

    ''' <summary>
    ''' Deletes the row by Guid. Exit Try leaves at the first failed step and skips the commit and
    ''' Return True, so control falls through to the rollback after End Try.
    ''' </summary>
    Private Function DatabaseDelete(ByVal Item As VbmProfileItem) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim oSql As New SqlHandlerDelete(TableName)
            oSql.AddWhereValue("Guid", Item.Guid)

            If Not oSql.Execute(Connection.Object, Connection.FentenoProductCode) Then Exit Try
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Profile) Then Exit Try
            If Not Connection.WriteSynchronisationRecord Then Exit Try

            ' The row change, the last-update record and the synchronisation record are committed
            ' together or not at all.
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Exit Try
        End Try

        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Update(ByVal Item As VbmProfileItem) As Boolean
        Return DatabaseUpdate(Item)
    End Function

    ''' <summary>
    ''' Unlike the insert, this code indexes SuperFieldValue directly. The item's array must
    ''' therefore hold at least the model's count of values, or the exception rolls the update back.
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Item As VbmProfileItem) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim oSql As New SqlHandlerUpdate(TableName)
            ' Name, the super fields, TemplateGuid and TransferName are written, and the row is
            ' matched by Guid. The number of super fields follows the database model.
            With Item
                oSql.AddUpdateValue("Name", .Name)

                For i = 0 To Connection.Database.DatabaseModelSuperFieldCount - 1
                    oSql.AddUpdateValue("SuperfieldValue" & (i + 1).ToString, .SuperFieldValue(i))
                Next
                oSql.AddUpdateValue("TemplateGuid", .TemplateGuid)
                oSql.AddUpdateValue("TransferName", .TransferName)

                oSql.AddWhereValue("Guid", .Guid)
            End With
            If Not oSql.Execute(Connection.Object, Connection.FentenoProductCode) Then Exit Try
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Profile) Then Exit Try
            If Not Connection.WriteSynchronisationRecord Then Exit Try

            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Exit Try
        End Try

        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Returns the Guid-bearing Tag of the chosen detail item, or an empty string when the dialog
    ''' is not confirmed or anything throws. The bare Catch discards all errors.
    ''' </summary>
    Public Function Lookup(ByVal SelectedGuid As String) As String
        Try
            Dim oDetail As DetailBasic = Nothing

            ' Detail starts as Nothing and is passed ByRef. If it is still Nothing after this
            ' call, the next line throws and the method returns "".
            GetLookupData(oDetail, SelectedGuid)
            oDetail.Text = oAgora.Translate("@PROFILE")
            oDetail.ColumnHeader(0).Text = oAgora.Translate("@NAME")

            Using oLookup As New LookupBasic(oDetail)

                oLookup.ShowDialog()
                If Not oLookup.IsResultValid Then Return ""

                ' The selected list row's Tag is used as the key into the detail's items. This
                ' assumes a valid result always has at least one selected row.
                Return oDetail.Item(oLookup.lvItem.SelectedItems.Item(0).Tag).Tag
            End Using
        Catch
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Persist runs the same query, so a backup and the manager list show records in the same Guid
    ''' order.
    ''' </summary>
    Public Function FindListForManager() As List(Of VbmProfileItem)
        Return GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")
    End Function

    ''' <summary>
    ''' Single quotes are doubled so they stay inside the SQL literal, so Kit's List becomes 'Kit''s
    ''' List'. If several rows share the name, only the first one the database returns is used.
    ''' </summary>
    Public Function FindByName(ByVal Name As String) As VbmProfileItem
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Name='" & Replace(Name, "'", "''") & "'")
    End Function

    Public Function FindByGuid(ByVal Guid As String) As VbmProfileItem
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' A linear search over a list already in memory, with no database access. It returns -1 when
    ''' the Guid is absent or the list is empty.
    ''' </summary>
    Public Function FindIndexByGuid(ByVal Item As List(Of VbmProfileItem), ByVal Guid As String) As Integer
        For i = 0 To Item.Count - 1
            If Item(i).Guid = Guid Then Return i
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Writes one element named after the base table, with Count as its first attribute, then one
    ''' Item element per record, each filled by the item's own Persist. Restore reads Count by
    ''' position, so it must stay the first attribute. If the read fails, oList is Nothing and the
    ''' Count line throws to the caller.
    ''' </summary>
    Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Dim oList As List(Of VbmProfileItem) = GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")

        Writer.WriteStartElement(TableNameBase)
        Writer.WriteAttributeString("Count", oList.Count.ToString)

        For i = 0 To oList.Count - 1
            Writer.WriteStartElement("Item")
            oList(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next

        Writer.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Reads Count from the element's first attribute. A zero count reads no further and returns
    ''' True. Each item is inserted in batch mode and commits on its own, so a failure partway
    ''' returns False with the earlier items already in the table.
    ''' </summary>
    Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim oItem As VbmProfileItem
        Dim MyCount As Integer
        Dim ItemCount As Integer
        Dim StatusItem As GenericStatusBarDataItem = Nothing
        Dim StatusPrefix As String = ""

        oItem = Nothing

        MyCount = CInt(Reader.GetAttribute(0))
        If MyCount <> 0 Then
            Reader.Read() 'header
            Reader.Read() 'data element
            For i = 0 To MyCount - 1
                ' The status item is fetched once, on the first item. Its original text is kept as
                ' a prefix, so each progress update replaces the previous count instead of
                ' appending to it.
                If StatusItem Is Nothing Then
                    StatusItem = Connection.GEM.Active.frmStatus.StatusBarData.Items(0)
                    StatusPrefix = StatusItem.Text
                End If
                ItemCount += 1
                If ItemCount Mod 15 = 0 Then
                    ' With MyCount 120, the fifteenth item pads "15" to the width of "120" and
                    ' shows the prefix followed by " ( 15/120)".
                    StatusItem.Text = StatusPrefix & " (" & ItemCount.ToString.PadLeft(MyCount.ToString.Length) & "/" & MyCount.ToString & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If
                Reader.ReadStartElement("Item")
                ' A fresh item sized to the model's super field count is made for each record, so
                ' no values carry over from the previous one.
                oItem = New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)
                oItem.Restore(Reader, BackupVersion, WorkingFolder)
                If Not DatabaseInsert(oItem, True) Then Return False
                Reader.ReadEndElement() 'end of item element
            Next
            ' The last-update and synchronisation records are written once for the whole restore
            ' instead of once per restored row.
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Profile) Then GoTo RollbackTransaction
            If Not Connection.WriteSynchronisationRecord Then GoTo RollbackTransaction
        End If

        Return True

RollbackTransaction:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

#End Region

#Region "IBackupAndRestore"

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            ' Matches the element name Persist writes, so the backup name and the XML element name
            ' stay the same.
            Return TableNameBase
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: one a record, in the manager's order.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal SelectedGuid As String)
        Dim List As List(Of VbmProfileItem) = FindListForManager()
        ' Both lists are built from the same query result, so position i in the names and in the
        ' Guids refers to the same record.
        LookupDataFill(Detail, List.ConvertAll(Function(i) i.Name), List.ConvertAll(Function(i) i.Guid), SelectedGuid)
    End Sub


End Class

' Keeps the table that links user-defined fields to budget items per object type, each link
' holding a display position. Add, Delete and DeleteByBudgetGuid wrap the row change and the
' matching change to field values in the UserDefinedFieldsBudgetItemValue handler in one
' transaction, committing only when every step succeeds and rolling back otherwise. AddMap and
' DeleteMap ask the user which field to link or unlink and then call those. Display positions run
' from 1 within each budget and object type: new links go after GetMaxDisplayIndex, and OrderFix
' closes gaps after a delete. Persist and Restore write and read the whole table as XML for
' backup.
Imports System.Xml
Imports Agora.Needle

Public Class DatabaseHandlerUserDefinedFieldBudgetItemMap
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' Binds the handler to the connection at ConnectionIndex and to the table named here;
    ''' TableName and TableNameBase used below come from the base class.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmUdfBudgetItemMap")
    End Sub

#Region "Add"
    ''' <summary>
    ''' Inserts the link row first, then lets the value handler add values for the field; a False
    ''' from either step, or an exception, skips the commit and reaches the rollback below, so no
    ''' half-added link is committed.
    ''' </summary>
    Public Function Add(ByVal BudgetItem As VbmBudgetItem, ByVal Item As VbmUserDefinedFieldBudgetItemMap, ByVal Udf As VbmUserDefinedField) As Boolean
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not DatabaseInsert(Item) Then Exit Try
            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.AddMap(BudgetItem, Item, Udf) Then Exit Try
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        ' Reached only when a step returned False or threw, since the success path returns
        ' straight after the commit.
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
    ''' <summary>
    ''' Writes one row with positional values in the order BudgetGuid, UdfGuid, ObjectType,
    ''' DisplayIndex, so this order must match the table's columns. It runs its own begin, commit
    ''' and rollback, and Restore calls it directly for each restored row.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmUserDefinedFieldBudgetItemMap) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim s As New SqlHandlerInsert(TableName)
            s.AddValue(Item.BudgetGuid, False)
            s.AddValue(Item.UdfGuid, False)
            ' The object type is stored as its integer value; ReadHelper and OrderFix convert it
            ' back.
            s.AddValue(CInt(Item.ObjectType), False)
            s.AddValue(Item.DisplayIndex, False)
            If Not s.Execute(Connection.Object, Connection.FentenoProductCode) Then Exit Try
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Removes the field's links across all budgets and object types, renumbers the remaining
    ''' display positions, then removes the field's values through the value handler, all in one
    ''' transaction.
    ''' </summary>
    Public Function Delete(ByVal UdfGuid As String) As Boolean
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not DatabaseDelete(UdfGuid) Then Exit Try
            ' Runs after the delete so the renumbering sees only the rows that remain.
            If Not OrderFix() Then Exit Try
            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.DeleteMap(UdfGuid) Then Exit Try
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
    ''' <summary>
    ''' Same sequence as Delete, but only the link for this one budget item and object type is
    ''' removed, with the field's values on the objects of that type in the budget.
    ''' </summary>
    Public Function DeleteByBudgetGuid(ByVal BudgetItem As VbmBudgetItem, ByVal UdfGuid As String, ByVal ObjectType As VbmBudgetObjectStyle) As Boolean
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not DatabaseDeleteByBudgetGuid(BudgetItem.Guid, UdfGuid, ObjectType) Then Exit Try
            If Not OrderFix() Then Exit Try
            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.DeleteMap(BudgetItem, UdfGuid, ObjectType) Then Exit Try
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
    Private Function DatabaseDelete(ByVal UdfGuid As String) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim s As New SqlHandlerDelete(TableName)
            s.AddWhereValue("UdfGuid", UdfGuid, "=")
            If Not s.Execute(Connection.Object, Connection.FentenoProductCode) Then Exit Try
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
    ''' <summary>
    ''' Narrows the delete to one budget, field and object type, so the same field stays linked to
    ''' other budgets or object types.
    ''' </summary>
    Private Function DatabaseDeleteByBudgetGuid(ByVal BudgetGuid As String, ByVal UdfGuid As String, ByVal ObjectType As VbmBudgetObjectStyle) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim s As New SqlHandlerDelete(TableName)
            s.AddWhereValue("BudgetGuid", BudgetGuid, "=")
            s.AddWhereValue("UdfGuid", UdfGuid, "=")
            s.AddWhereValue("ObjectType", CInt(ObjectType), "=")
            If Not s.Execute(Connection.Object, Connection.FentenoProductCode) Then Exit Try
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
#End Region

#Region "Persist : Restore"
    Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        ' Rows are read in a fixed sort order, so backups of the same data produce the same XML.
        Dim l As List(Of VbmUserDefinedFieldBudgetItemMap) = GetResultList("SELECT * FROM " & TableName & " ORDER BY BudgetGuid, UdfGuid, ObjectType, DisplayIndex")
        Writer.WriteStartElement(TableNameBase)
        ' Count is the first attribute written; Restore reads it back as attribute 0 to know how
        ' many Item elements follow.
        Writer.WriteAttributeString("Count", l.Count.ToString)
        For i As Integer = 0 To l.Count - 1
            Writer.WriteStartElement("Item")
            l(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Return True
    End Function
    Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim Count As Integer
        Dim i As Integer
        Dim Item As VbmUserDefinedFieldBudgetItemMap
        Dim DataItem As Needle.GenericStatusBarDataItem = Nothing
        Dim SaveText As String = Nothing

        ' Attribute 0 is the Count written by Persist; when it is zero no Item elements exist and
        ' nothing more is read.
        Count = Reader.GetAttribute(0)
        If Count <> 0 Then
            ' The two reads move the reader off the table element toward the first Item element
            ' before the loop starts.
            Reader.Read()
            Reader.Read()

            For j As Integer = 0 To Count - 1
                ' The status bar's first item and its text are captured once, on the first row, so
                ' progress is always appended to the original text rather than to earlier
                ' progress.
                If DataItem Is Nothing Then
                    DataItem = Connection.GEM.Active.frmStatus.StatusBarData.Items(0)
                    SaveText = DataItem.Text
                End If
                i += 1
                ' Progress shows on every 15th row. For example, with Count 120 the counter is
                ' padded to three characters, so row 15 appends " ( 15/120)".
                If i Mod 15 = 0 Then
                    DataItem.Text = SaveText & " (" & i.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If
                Reader.ReadStartElement("Item")
                Item = New VbmUserDefinedFieldBudgetItemMap
                Item.Restore(Reader, BackupVersion, WorkingFolder)
                ' Each row is inserted with the DisplayIndex stored in the backup; a failed insert
                ' stops the restore and returns False.
                If Not DatabaseInsert(Item) Then Return False
                Reader.ReadEndElement()
            Next
        End If
        Return True
    End Function
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns the highest DisplayIndex among links of one budget and object type, 0 when there are
    ''' none because MAX gives NULL, or -1 when the query cannot be opened or fails. AddMap aborts
    ''' on -1 and otherwise adds 1, so the first link gets position 1, matching OrderFix.
    ''' </summary>
    Public Function GetMaxDisplayIndex(ByVal BudgetGuid As String, ByVal ObjectType As VbmBudgetObjectStyle) As Integer
        ' Order will only move within a BudgetGuid and ObjectType
        Dim SqlCommand As String = "SELECT MAX(DisplayIndex) FROM " & TableName & " WHERE BudgetGuid=" & oAgora.Fenteno.ValueFormatForSql(BudgetGuid, False) & " AND ObjectType=" & oAgora.Fenteno.ValueFormatForSql(CInt(ObjectType), False)
        Dim rs As ADODB.Recordset = Nothing
        Try
            If Not oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True) Then
                oAgora.Debug.Warning("Connection error", SqlCommand)
                Return -1
            End If
            If Not IsDBNull(rs.Fields(0).Value) Then
                Return rs.Fields(0).Value
            End If
            Return 0
        Catch ex As System.Exception
            oAgora.Debug.Warning("Failed to read records " & TableName, ex.Message)
            Return -1
        Finally
            ' Runs for every return above, including the early ones.
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Offers only fields not yet linked to the object; returns False when there are none, when the
    ''' user cancels, when the position query fails, or when Add fails.
    ''' </summary>
    Public Function AddMap(ByVal SourceObject As SytarelBudgetObject) As Boolean
        ' Get all the Udfs for this Budget that are not currently selected
        Dim SourceList As List(Of VbmUserDefinedField) = Connection.Database.TableHandlers.UserDefinedFields.FindListExcluded(SourceObject)
        If SourceList.Count = 0 Then Return False

        ' Build the List of names
        Dim NameList As List(Of String) = DatabaseHandlerUserDefinedField.ToListOfNames(SourceList)

        ' Find which one the user wants
        Dim Cancel As Boolean
        ' MapIndex is used directly as an index into SourceList, so NameList must keep
        ' SourceList's order.
        Dim MapIndex As Integer = oNeedle.InputComboBox(oAgora.Translate("@UDF_SELADD"), NameList, 0, Cancel, oAgora.Translate("@BGT_UDFPICKER"), "SYTAREL:UserDefinedFields", oNeedle.ResourceManager.IconGet(IconHashTable, "Manage User Defined Fields", Needle.IconManager.IconStyle.SmallTransparent))
        If Cancel Then Return False

        ' Get the budget item for this object
        Dim BudgetItem As VbmBudgetItem = SourceObject(Connection)

        ' Build the map structure
        Dim Item As New VbmUserDefinedFieldBudgetItemMap
        ' The link is keyed by the budget item's Guid and the object's Style, the same pair
        ' GetMaxDisplayIndex groups by.
        Item.BudgetGuid = BudgetItem.Guid
        Item.UdfGuid = SourceList(MapIndex).Guid
        Item.ObjectType = SourceObject.Style
        ' The new link goes after the current last position in its group; for example, existing
        ' positions 1 and 2 give 3.
        Item.DisplayIndex = GetMaxDisplayIndex(BudgetItem.Guid, SourceObject.Style)
        If Item.DisplayIndex = -1 Then Return False
        Item.DisplayIndex += 1

        ' At last, add it
        If Add(BudgetItem, Item, SourceList(MapIndex)) = False Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Mirror of AddMap over the fields already linked; the chosen link is removed only for this
    ''' object's budget item and style, and OrderFix then closes the gap.
    ''' </summary>
    Public Function DeleteMap(ByVal SourceObject As SytarelBudgetObject) As Boolean
        ' Get all the Udfs for this Budget that are currently selected
        Dim SourceList As List(Of VbmUserDefinedField) = Connection.Database.TableHandlers.UserDefinedFields.FindListIncluded(SourceObject)
        If SourceList.Count = 0 Then Return False

        ' Build the List of names
        Dim NameList As List(Of String) = DatabaseHandlerUserDefinedField.ToListOfNames(SourceList)

        ' Find which one the user wants
        Dim Cancel As Boolean
        Dim MapIndex As Integer = oNeedle.InputComboBox(oAgora.Translate("@UDF_SELREMOVE"), NameList, 0, Cancel, oAgora.Translate("@UDF_REMOVE"), "SYTAREL:UserDefinedFields", oNeedle.ResourceManager.IconGet(IconHashTable, "Manage User Defined Fields", Needle.IconManager.IconStyle.SmallTransparent))
        If Cancel Then Return False

        ' At last, remove it
        If DeleteByBudgetGuid(SourceObject(Connection), SourceList(MapIndex).Guid, SourceObject.Style) = False Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Maps the current record to an item without moving the cursor; callers advance it. The guid
    ''' columns have trailing blanks trimmed, as OrderFix also does before comparing them.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmUserDefinedFieldBudgetItemMap
        Dim Item As New VbmUserDefinedFieldBudgetItemMap
        Item.BudgetGuid = CType(rs.Fields("BudgetGuid").Value, String).TrimEnd
        Item.UdfGuid = CType(rs.Fields("UdfGuid").Value, String).TrimEnd
        Item.ObjectType = CType(rs.Fields("ObjectType").Value, Integer)
        Item.DisplayIndex = CType(rs.Fields("DisplayIndex").Value, Integer)
        Return Item
    End Function
    ''' <summary>
    ''' Returns the first row of the query, or Nothing when there is none; errors while opening or
    ''' reading are logged and also give Nothing.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmUserDefinedFieldBudgetItemMap
        Dim rs As ADODB.Recordset = Nothing
        Try
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
                If rs.EOF Then Return Nothing
                Return ReadHelper(rs)
            Catch ex As System.Exception
                oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
                Return Nothing
            End Try
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function
    ''' <summary>
    ''' Returns every row in query order; on an error it logs and returns Nothing rather than an
    ''' empty list.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmUserDefinedFieldBudgetItemMap)
        Dim ThisList As New List(Of VbmUserDefinedFieldBudgetItemMap)
        Dim rs As ADODB.Recordset = Nothing
        Try
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
                While Not rs.EOF
                    ThisList.Add(ReadHelper(rs))
                    rs.MoveNext()
                End While
                Return ThisList
            Catch ex As System.Exception
                oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
                Return Nothing
            End Try
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Public Function FindListByBudgetGuidAndObjectType(ByVal BudgetGuid As String, ByVal ObjectType As VbmBudgetFileType) As List(Of VbmUserDefinedFieldBudgetItemMap)
        Return GetResultList("SELECT * FROM " & TableName & " WHERE BudgetGuid=" & oAgora.Fenteno.ValueFormatForSql(BudgetGuid, False) & " AND ObjectType=" & ObjectType)
    End Function

    ''' <summary>
    ''' Renumbers DisplayIndex across the whole table to 1, 2, 3 and so on within each BudgetGuid
    ''' and ObjectType group, keeping the existing order; for example, positions 1, 3, 4 left after
    ''' a delete become 1, 2, 3. Changes are made on the open recordset and written row by row with
    ''' Update.
    ''' </summary>
    Public Function OrderFix() As Boolean
        Dim SqlCommand As String = "SELECT * FROM " & TableName & " ORDER BY BudgetGuid, ObjectType, DisplayIndex"
        Dim rs As ADODB.Recordset = Nothing
        ' Index is the next position to hand out in the current group.
        Dim Index As Integer = 1
        Dim BudgetGuid As String = ""
        Dim BudgetGuidLast As String = ""
        Dim ObjectType As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid
        Dim ObjectTypeLast As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
            While Not rs.EOF
                BudgetGuid = CType(rs.Fields("BudgetGuid").Value, String).TrimEnd
                ' Sorting by BudgetGuid then ObjectType keeps each group's rows together, so a
                ' change in either value starts a new group at 1.
                If BudgetGuid <> BudgetGuidLast Then
                    Index = 1
                    BudgetGuidLast = BudgetGuid
                End If
                ObjectType = CType(rs.Fields("ObjectType").Value, Integer)
                If ObjectType <> ObjectTypeLast Then
                    Index = 1
                    ObjectTypeLast = ObjectType
                End If
                ' Every row is rewritten, even when its position is already correct.
                rs.Fields("DisplayIndex").Value = Index
                Index += 1
                rs.Update()
                rs.MoveNext()
            End While
            ' The recordset is wrapped up on both the success and the error path, since this
            ' method has no Finally block.
            oAgora.Fenteno.RecordSetWrapup(rs)
            Return True
        Catch ex As System.Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to update records", SqlCommand, ex.Message)
            Return False
        End Try
    End Function

End Class

' Stores the values of user-defined fields for budget objects (budgets, groups and workbooks) in
' one table, with each row keyed by object guid, object type and field guid. The stored text is in
' a database format: ReadHelper, DatabaseInsert and DatabaseUpdate convert between it and a user
' format according to the field's type, while the database-format paths copy values unchanged for
' backup and restore. AddMap and AddFromMap seed default-valued rows for the objects a field map
' reaches, DeleteMap and DeleteObject remove rows, and MoveToNewBudget combines deleting and
' seeding. Most write paths open a transaction on the shared connection, commit on success and
' roll back on a false result or an exception.
Imports Agora.Needle

Public Class DatabaseHandlerUserDefinedFieldBudgetItemValue
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' The connection index and this handler's table name go to the base class, which supplies
    ''' Connection, TableName and TableNameBase to every method below.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmUdfBudgetItemValue")
    End Sub

#Region "Read Records"
    ''' <summary>
    ''' Copies the current recordset row with UdfValue left in its stored form, trimming trailing
    ''' spaces from the text columns. Persist and Restore rely on this raw form so that a backup
    ''' reloads without any type conversion.
    ''' </summary>
    Private Function ReadHelperDatabaseFormat(ByVal rs As ADODB.Recordset) As VbmUserDefinedFieldBudgetItemValue
        Dim Item As New VbmUserDefinedFieldBudgetItemValue
        Item.ObjectGuid = CStr(rs.Fields("ObjectGuid").Value).TrimEnd
        Item.ObjectType = CType(rs.Fields("ObjectType").Value, VbmBudgetObjectStyle)
        Item.UdfGuid = CStr(rs.Fields("UdfGuid").Value).TrimEnd
        Item.UdfValue = CStr(rs.Fields("UdfValue").Value).TrimEnd
        Return Item
    End Function

    ''' <summary>
    ''' Builds the user-facing form of a row, so Udf must describe the field named by the row's
    ''' UdfGuid. An empty stored value stays empty, and no converter is called on it. A field type
    ''' outside the three handled cases leaves UdfValue at whatever a new item holds.
    ''' </summary>
    Private Function ReadHelper(ByVal Udf As VbmUserDefinedField, ByVal rs As ADODB.Recordset) As VbmUserDefinedFieldBudgetItemValue
        Dim Item As New VbmUserDefinedFieldBudgetItemValue
        Item.ObjectGuid = CStr(rs.Fields("ObjectGuid").Value).TrimEnd
        Item.ObjectType = CType(rs.Fields("ObjectType").Value, VbmBudgetObjectStyle)
        Item.UdfGuid = CStr(rs.Fields("UdfGuid").Value).TrimEnd
        Dim DbValue As String = CStr(rs.Fields("UdfValue").Value).TrimEnd
        If DbValue = "" Then
            Item.UdfValue = ""
        Else
            Select Case Udf.UdfType
                Case VbmUdfStyle.String
                    Item.UdfValue = VbmUserDefinedField.ConvertValueStringToUserFormat(DbValue)
                Case VbmUdfStyle.Numeric
                    Item.UdfValue = CStr(VbmUserDefinedField.ConvertValueNumericToUserFormat(DbValue))
                Case VbmUdfStyle.DateTime
                    Item.UdfValue = CStr(VbmUserDefinedField.ConvertValueDateToUserFormat(DbValue))
            End Select
        End If
        Return Item
    End Function

    ''' <summary>
    ''' Reads only the first row of the result. Nothing is returned both when no row matches and
    ''' when the read throws, so a caller cannot tell the two cases apart.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmUserDefinedFieldBudgetItemValue
        Dim rs As ADODB.Recordset = Nothing
        Try
            Try
                oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
                ' The recordset is opened client-side with a keyset cursor. The Finally block
                ' releases it on every return path, including the early returns inside the inner
                ' Try.
                oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
                If rs.EOF = True Then
                    Return Nothing
                Else
                    Return ReadHelperDatabaseFormat(rs)
                End If
            Catch ex As Exception
                oAgora.Debug.Warning("Failed to read records from table " & _
                    Me.TableName, New String() {ex.Message})
                Return Nothing
            End Try
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' IsDisplayFormat selects ReadHelper (converted values) or ReadHelperDatabaseFormat (raw
    ''' values). A failure returns Nothing, not an empty list, and any rows collected before the
    ''' failure are dropped.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String, ByVal IsDisplayFormat As Boolean) As List(Of VbmUserDefinedFieldBudgetItemValue)
        Dim Results As New List(Of VbmUserDefinedFieldBudgetItemValue)
        Dim rs As ADODB.Recordset = Nothing
        Try
            Try
                oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
                While rs.EOF = False
                    If IsDisplayFormat = True Then
                        ' Display format needs the field definition for each row, so every row
                        ' performs its own UserDefinedFields.FindByGuid lookup on the row's
                        ' UdfGuid.
                        Results.Add(ReadHelper(Me.Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(CStr(rs.Fields("UdfGuid").Value).TrimEnd), rs))
                    Else
                        Results.Add(ReadHelperDatabaseFormat(rs))
                    End If
                    rs.MoveNext()
                End While
                Return Results
            Catch ex As Exception
                oAgora.Debug.Warning("Failed to read records from table " & _
                    Me.TableName, New String() {ex.Message})
                Return Nothing
            End Try
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function
#End Region

#Region "Database Table Conversion"
    ''' <summary>
    ''' Item.UdfValue must be in user format. DatabaseInsert converts it to the stored format using
    ''' Udf.UdfType.
    ''' </summary>
    Public Function Add(ByVal Udf As VbmUserDefinedField, _
            ByVal Item As VbmUserDefinedFieldBudgetItemValue) As Boolean
        Return DatabaseInsert(Udf, Item)
    End Function

    ''' <summary>
    ''' Columns are added by position (ObjectGuid, ObjectType as an integer, UdfGuid, UdfValue), so
    ''' this order must match the table layout. A UdfValue that CDbl or CDate cannot parse throws
    ''' inside the Try, is logged, and ends in a rollback with a False result.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Udf As VbmUserDefinedField, _
            ByVal Item As VbmUserDefinedFieldBudgetItemValue) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            Dim SqlHandler As New SqlHandlerInsert(Me.TableName)
            SqlHandler.AddValue(Item.ObjectGuid, False)
            SqlHandler.AddValue(CInt(Item.ObjectType), False)
            SqlHandler.AddValue(Item.UdfGuid, False)
            ' An empty value is stored as empty for every field type, so that clearing a field
            ' never goes through CDbl or CDate.
            If Item.UdfValue = "" Then
                SqlHandler.AddValue(Item.UdfValue, False)
            Else
                Select Case Udf.UdfType
                    Case VbmUdfStyle.String
                        SqlHandler.AddValue(VbmUserDefinedField.ConvertValueStringToDatabaseFormat(Item.UdfValue), False)
                    Case VbmUdfStyle.Numeric
                        SqlHandler.AddValue(VbmUserDefinedField.ConvertValueNumericToDatabaseFormat(CDbl(Item.UdfValue)), False)
                    Case VbmUdfStyle.DateTime
                        SqlHandler.AddValue(VbmUserDefinedField.ConvertValueDateToDatabaseFormat(CDate(Item.UdfValue)), False)
                End Select
            End If
            If SqlHandler.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) = True Then
                oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
                Return True
            End If
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Used by Restore: the value is inserted exactly as read from the backup, because Persist
    ''' wrote it in stored format. Each call commits or rolls back its own transaction.
    ''' </summary>
    Private Function DatabaseInsertDatabaseFormat(ByVal Item As VbmUserDefinedFieldBudgetItemValue) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            Dim SqlHandler As New SqlHandlerInsert(Me.TableName)
            SqlHandler.AddValue(Item.ObjectGuid, False)
            SqlHandler.AddValue(CInt(Item.ObjectType), False)
            SqlHandler.AddValue(Item.UdfGuid, False)
            SqlHandler.AddValue(Item.UdfValue, False)
            If SqlHandler.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) = True Then
                oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
                Return True
            End If
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Removes the field's values from every object of every type, with no budget filter, as a
    ''' single delete statement.
    ''' </summary>
    Public Function DeleteMap(ByVal UdfGuid As String) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            Dim SqlHandler As New SqlHandlerDelete(Me.TableName)
            SqlHandler.AddWhereValue("UdfGuid", UdfGuid, "=")
            If SqlHandler.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) = True Then
                oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
                Return True
            End If
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Removes the value of one field from the objects of one type in one budget, those that
    ''' AddMap gave it to.
    ''' </summary>
    Public Function DeleteMap(ByVal BudgetItem As VbmBudgetItem, ByVal UdfGuid As String, ByVal ObjectType As VbmBudgetObjectStyle) As Boolean
        ' The target objects are found in the same way as in AddMap: the budget itself, or the
        ' guids of its groups or its workbooks. For any other type the list stays Nothing and the
        ' method returns False before a transaction is opened.
        Dim ObjectGuids As List(Of String) = Nothing
        Select Case ObjectType
            Case VbmBudgetObjectStyle.Budget
                ObjectGuids = New List(Of String)
                ObjectGuids.Add(BudgetItem.Guid)
            Case VbmBudgetObjectStyle.Group
                ObjectGuids = Me.Connection.Database.TableHandlers.BudgetGroup.FindGuidListByBudget(BudgetItem)
            Case VbmBudgetObjectStyle.Workbook
                ObjectGuids = Me.Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidListByBudget(BudgetItem)
        End Select
        If ObjectGuids Is Nothing Then Return False
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            ' Each object gets a separate delete on all three key columns. The first delete that
            ' reports failure jumps past the commit to the rollback.
            For i As Integer = 0 To ObjectGuids.Count - 1
                Dim SqlHandler As New SqlHandlerDelete(Me.TableName)
                SqlHandler.AddWhereValue("ObjectGuid", ObjectGuids(i), "=")
                SqlHandler.AddWhereValue("ObjectType", CInt(ObjectType), "=")
                SqlHandler.AddWhereValue("UdfGuid", UdfGuid, "=")
                If Not SqlHandler.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) Then GoTo Failure
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
Failure:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    Public Function Update(ByVal Udf As VbmUserDefinedField, ByVal Item As VbmUserDefinedFieldBudgetItemValue) As Boolean
        Return DatabaseUpdate(Udf, Item)
    End Function

    ''' <summary>
    ''' Only UdfValue is rewritten. The update is matched on ObjectGuid and UdfGuid alone, so
    ''' ObjectType plays no part in which rows change.
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Udf As VbmUserDefinedField, ByVal Item As VbmUserDefinedFieldBudgetItemValue) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            Dim SqlHandler As New SqlHandlerUpdate(Me.TableName)
            ' Empty values skip conversion, as in DatabaseInsert. A non-empty value that will not
            ' parse as a number or a date throws and leads to the rollback below.
            If Item.UdfValue = "" Then
                SqlHandler.AddUpdateValue("UdfValue", "")
            Else
                Select Case Udf.UdfType
                    Case VbmUdfStyle.String
                        SqlHandler.AddUpdateValue("UdfValue", VbmUserDefinedField.ConvertValueStringToDatabaseFormat(Item.UdfValue))
                    Case VbmUdfStyle.Numeric
                        SqlHandler.AddUpdateValue("UdfValue", VbmUserDefinedField.ConvertValueNumericToDatabaseFormat(CDbl(Item.UdfValue)))
                    Case VbmUdfStyle.DateTime
                        SqlHandler.AddUpdateValue("UdfValue", VbmUserDefinedField.ConvertValueDateToDatabaseFormat(CDate(Item.UdfValue)))
                End Select
            End If
            SqlHandler.AddWhereValue("ObjectGuid", Item.ObjectGuid)
            SqlHandler.AddWhereValue("UdfGuid", Item.UdfGuid)
            If SqlHandler.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) = True Then
                oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
                Return True
            End If
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    Public Function Persist(ByVal Writer As Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        ' Rows are read in stored format and sorted on the full key, so the same table contents
        ' always produce the same backup output.
        Dim Items As List(Of VbmUserDefinedFieldBudgetItemValue) = GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY ObjectType, ObjectGuid, UdfGuid", False)

        ' The element is named after TableNameBase, the same name that BackupAndRestoreName
        ' reports. Its Count attribute is the value that Restore reads back as attribute 0.
        Writer.WriteStartElement(Me.TableNameBase)
        Writer.WriteAttributeString("Count", Items.Count.ToString)
        For i As Integer = 0 To Items.Count - 1
            Writer.WriteStartElement("Item")
            Items(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Return True
    End Function

    Public Function Restore(ByVal Reader As Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        ' Count comes from the first attribute of the current element, which is the Count written
        ' by Persist. When Count is zero no further reading is done, and the reader stays on the
        ' start element.
        Dim Count As Integer = CType(Reader.GetAttribute(0), Integer)
        Dim Counter As Integer
        If Count <> 0 Then
            ' The two Read calls step the reader from the table element onto the first Item
            ' element, so that ReadStartElement("Item") can consume it.
            Reader.Read()

            Dim Item As VbmUserDefinedFieldBudgetItemValue
            Dim st As Needle.GenericStatusBarDataItem = Nothing
            Dim OriginalStatusBar As String = Nothing
            Reader.Read()
            For i As Integer = 0 To Count - 1
                ' The status bar item and its original text are captured once, on the first item.
                ' Progress is appended to that original text so the suffixes do not pile up.
                If st Is Nothing Then
                    st = CType(Me.Connection.GEM.Active.frmStatus.StatusBarData.Items(0), Needle.GenericStatusBarDataItem)
                    OriginalStatusBar = st.Text
                End If
                Counter += 1
                ' Progress is shown every 15 items. For example, with Count = 120 the counter is
                ' padded to three characters, so item 15 shows " (  15/120)" and item 120 shows "
                ' ( 120/120)".
                If (Counter Mod 15) = 0 Then
                    st.Text = OriginalStatusBar & " (" & Counter.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
                    Me.Connection.GEM.Active.frmStatus.Show()
                End If

                Reader.ReadStartElement("Item")
                Item = New VbmUserDefinedFieldBudgetItemValue
                Item.Restore(Reader, BackupVersion, WorkingFolder)
                ' The first failed insert stops the restore with False. Items inserted before it
                ' were each committed in their own transaction.
                If DatabaseInsertDatabaseFormat(Item) = False Then Return False
                Reader.ReadEndElement()
            Next
        End If

        Return True
    End Function

#End Region

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

#Region "Custom Table Handler"
    Public Function FindListByObject(ByVal bo As SytarelBudgetObject) As List(Of VbmUserDefinedFieldBudgetItemValue)
        Return Me.GetResultList("SELECT v.* FROM " & _
                    Me.TableName & " v, " & _
                    Me.Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.TableName & _
                    " m WHERE v.ObjectGuid=" & oAgora.Fenteno.ValueFormatForSql(bo.Guid, False) & _
                    " AND m.BudgetGuid=" & oAgora.Fenteno.ValueFormatForSql(bo.Budget(Me.Connection).Guid, False) & _
                    " AND v.ObjectType=m.ObjectType" & _
                    " AND v.UdfGuid=m.UdfGuid" & _
                    " ORDER BY v.ObjectGuid, m.DisplayIndex", True)
    End Function

    Public Function FindGuidListByObjectType(ByVal ObjectType As VbmBudgetObjectStyle) As List(Of String)
        Dim guids As New List(Of String)
        Dim SqlCommand As String = "SELECT DISTINCT ObjectGuid FROM " & _
                    Me.TableName & _
                    " WHERE ObjectType=" & _
                    oAgora.Fenteno.ValueFormatForSql(CInt(ObjectType), False) & _
                    " ORDER BY ObjectGuid"
        Dim rs As ADODB.Recordset = Nothing
        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            While rs.EOF = False
                guids.Add(CStr(rs.Fields(0).Value).TrimEnd)
                rs.MoveNext()
            End While
            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning("Failed to read", New String() {SqlCommand, ex.Message})
            Return Nothing
        End Try
        Return guids
    End Function

    ''' <summary>
    ''' Seeds a default value for the mapped field on every object of the map's type in the budget.
    ''' If the object type is not Budget, Group or Workbook, nothing is written and the result is
    ''' False.
    ''' </summary>
    Public Function AddMap(ByVal BudgetItem As VbmBudgetItem, ByVal Item As VbmUserDefinedFieldBudgetItemMap, ByVal Udf As VbmUserDefinedField) As Boolean
        Dim ObjectGuids As List(Of String) = Nothing
        Select Case Item.ObjectType
            Case VbmBudgetObjectStyle.Budget
                ObjectGuids = New List(Of String)
                ObjectGuids.Add(BudgetItem.Guid)
            Case VbmBudgetObjectStyle.Group
                ObjectGuids = Me.Connection.Database.TableHandlers.BudgetGroup.FindGuidListByBudget(BudgetItem)
            Case VbmBudgetObjectStyle.Workbook
                ObjectGuids = Me.Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidListByBudget(BudgetItem)
        End Select
        If ObjectGuids Is Nothing Then Return False

        Dim Values As List(Of VbmUserDefinedFieldValue) = Me.Connection.Database.TableHandlers.UserDefinedFieldsValues.FindListByUdfGuid(Udf)
        Dim BudgetItemValue As New VbmUserDefinedFieldBudgetItemValue
        BudgetItemValue.ObjectType = Item.ObjectType
        BudgetItemValue.UdfGuid = Item.UdfGuid
        ' DatabaseInsert expects a user-format value and converts it back to the stored format. A
        ' DateTime default is therefore put into user format first, so that its CDate parse
        ' receives the same form that ReadHelper produces.
        BudgetItemValue.UdfValue = VbmUserDefinedField.GetDefaultValue(Udf.UdfType)
        If Udf.UdfType = VbmUdfStyle.DateTime Then
            BudgetItemValue.UdfValue = CStr(VbmUserDefinedField.ConvertValueDateToUserFormat(BudgetItemValue.UdfValue))
        End If

        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            ' One item instance is reused for every object, with only ObjectGuid changing, so all
            ' the rows share the same field and default value. Any failed insert skips the commit
            ' and ends in the rollback.
            For i As Integer = 0 To ObjectGuids.Count - 1
                BudgetItemValue.ObjectGuid = ObjectGuids.Item(i)
                If Me.DatabaseInsert(Udf, BudgetItemValue) = False Then GoTo Failure
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo Failure
        End Try
        Return True
Failure:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Gives the object a default value for each field that the target budget maps to the object's
    ''' style. The target is the object's current budget, unless NewBudgetGuid is supplied, which is
    ''' how MoveWorkbookToNewBudget seeds the new budget's fields.
    ''' </summary>
    Public Function AddFromMap(ByVal Item As SytarelBudgetObject, Optional ByVal NewBudgetGuid As String = "") As Boolean
        Dim target As String = ""
        If NewBudgetGuid = "" Then
            target = Item.Budget(Connection).Guid
        Else
            target = NewBudgetGuid
        End If

        Dim Maps As List(Of VbmUserDefinedFieldBudgetItemMap) = Me.Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.FindListByBudgetGuidAndObjectType(target, CType(Item.Style, VbmBudgetFileType))
        Dim BudgetItemValue As New VbmUserDefinedFieldBudgetItemValue
        BudgetItemValue.ObjectGuid = Item.Guid
        BudgetItemValue.ObjectType = Item.Style
        Dim Udf As VbmUserDefinedField
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            ' A map whose UdfGuid has no field definition leaves Udf as Nothing, and reading
            ' UdfType then throws. That is caught below and rolls back the whole call.
            For i As Integer = 0 To Maps.Count - 1
                Udf = Me.Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(Maps(i).UdfGuid)
                BudgetItemValue.UdfGuid = Maps(i).UdfGuid
                BudgetItemValue.UdfValue = VbmUserDefinedField.GetDefaultValue(Udf.UdfType)
                If Udf.UdfType = VbmUdfStyle.DateTime Then
                    BudgetItemValue.UdfValue = CStr(VbmUserDefinedField.ConvertValueDateToUserFormat(BudgetItemValue.UdfValue))
                End If

                ' A failed insert stops the loop and rolls back every map.
                If Me.DatabaseInsert(Udf, BudgetItemValue) = False Then GoTo Failure
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo Failure
        End Try
        Return True
Failure:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Inserts the cross product of objects and the new budget's maps for one style. For example,
    ''' three group guids and two group maps give six inserts, in object-major order.
    ''' </summary>
    Public Function AddFromMap(ByVal GuidList As List(Of String), ByVal ObjectStyle As VbmBudgetObjectStyle, ByVal NewBudgetGuid As String) As Boolean
        Dim Maps As List(Of VbmUserDefinedFieldBudgetItemMap) = Me.Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.FindListByBudgetGuidAndObjectType(NewBudgetGuid, CType(ObjectStyle, VbmBudgetFileType))
        Dim BudgetItemValue As New VbmUserDefinedFieldBudgetItemValue
        BudgetItemValue.ObjectType = ObjectStyle
        Dim Udf As VbmUserDefinedField
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            For i As Integer = 0 To GuidList.Count - 1
                BudgetItemValue.ObjectGuid = GuidList(i)
                For j As Integer = 0 To Maps.Count - 1
                    Udf = Me.Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(Maps(j).UdfGuid)
                    BudgetItemValue.UdfGuid = Maps(j).UdfGuid
                    BudgetItemValue.UdfValue = VbmUserDefinedField.GetDefaultValue(Udf.UdfType)
                    If Udf.UdfType = VbmUdfStyle.DateTime Then
                        BudgetItemValue.UdfValue = CStr(VbmUserDefinedField.ConvertValueDateToUserFormat(BudgetItemValue.UdfValue))
                    End If

                    If Me.DatabaseInsert(Udf, BudgetItemValue) = False Then GoTo Failure
                Next
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo Failure
        End Try
        Return True
Failure:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Deletes the object's values of every type and field, without opening a transaction of its
    ''' own, so it joins whatever transaction the caller already holds, as in
    ''' MoveWorkbookToNewBudget.
    ''' </summary>
    Public Function DeleteObject(ByVal ObjectGuid As String) As Boolean
        Dim SqlCommand As String = "DELETE FROM " & Me.TableName & _
                " WHERE ObjectGuid=" & _
                oAgora.Fenteno.ValueFormatForSql(ObjectGuid, False)
        Try
            If oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, SqlCommand, False) = False Then Return False
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The {OLI} placeholder is replaced with each formatted guid in turn. An empty list runs no
    ''' statements, yet still commits and returns True.
    ''' </summary>
    Public Function DeleteObject(ByVal ObjectGuidList As List(Of String)) As Boolean
        Dim SqlCommandTemplate As String = "DELETE FROM " & Me.TableName & _
                " WHERE ObjectGuid={OLI}"
        Dim SqlCommand As String
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            For i As Integer = 0 To ObjectGuidList.Count - 1
                SqlCommand = SqlCommandTemplate.Replace("{OLI}", oAgora.Fenteno.ValueFormatForSql(ObjectGuidList(i), False))
                If oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, SqlCommand, False) = False Then GoTo ErrHandle
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo ErrHandle
        End Try

        Return True
ErrHandle:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Only groups and workbooks can be moved. A Budget style, or any other style, is logged and
    ''' refused.
    ''' </summary>
    Public Function MoveToNewBudget(ByVal CutItem As SytarelBudgetObject, ByVal NewBudgetGuid As String) As Boolean
        Select Case CutItem.Style
            Case VbmBudgetObjectStyle.Group
                Return MoveGroupToNewBudget(CutItem, NewBudgetGuid)

            Case VbmBudgetObjectStyle.Workbook
                Return MoveWorkbookToNewBudget(CutItem, NewBudgetGuid)

            Case Else
                oAgora.Debug.Warning("Invalid style", New String() {CutItem.Style.ToString})
                Return False
        End Select

    End Function

    ''' <summary>
    ''' The old values are deleted before defaults are seeded from the new budget's maps. The object
    ''' therefore ends up with only the new budget's fields, set to their defaults, and its previous
    ''' values are not carried over.
    ''' </summary>
    Private Function MoveWorkbookToNewBudget(ByVal CutItem As SytarelBudgetObject, ByVal NewBudgetGuid As String) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        If DeleteObject(CutItem.Guid) = False Then GoTo Failure
        If AddFromMap(CutItem, NewBudgetGuid) = False Then GoTo Failure
        oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Return True
Failure:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' FindGuidListsWithinGroup fills the two lists with the group guids and workbook guids found
    ''' within the cut group. If that lookup fails, the method returns before any transaction is
    ''' started.
    ''' </summary>
    Private Function MoveGroupToNewBudget(ByVal CutItem As SytarelBudgetObject, ByVal NewBudgetGuid As String) As Boolean
        Dim GuidListGroup As New List(Of String)
        Dim GuidListBooks As New List(Of String)
        If Me.Connection.Database.TableHandlers.BudgetGroup.FindGuidListsWithinGroup(CutItem.Guid, GuidListGroup, GuidListBooks) = False Then Return False

        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            ' All deletes run before any adds, and groups and workbooks are seeded from their own
            ' style's maps in the new budget. A failure at any step skips the commit and rolls
            ' back.
            If DeleteObject(GuidListGroup) = False Then GoTo Failure
            If DeleteObject(GuidListBooks) = False Then GoTo Failure
            If AddFromMap(GuidListGroup, VbmBudgetObjectStyle.Group, NewBudgetGuid) = False Then GoTo Failure
            If AddFromMap(GuidListBooks, VbmBudgetObjectStyle.Workbook, NewBudgetGuid) = False Then GoTo Failure

            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo Failure
        End Try

        Return True
Failure:
        oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

#End Region

End Class

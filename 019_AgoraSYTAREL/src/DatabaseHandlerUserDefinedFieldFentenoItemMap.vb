' Stores and reads rows that tie a profile and a user-defined field to three FentenoData strings,
' and backs the whole table up to XML and restores it. Reads go through GetResultList or
' GetResultSingle, which open an ADODB recordset and turn each row into an item via ReadHelper.
' Writes go through DatabaseInsert, which wraps one insert in its own begin, commit or rollback.
' Write replaces a profile's whole set by deleting and then inserting inside an outer transaction.
' Persist writes rows sorted by ProfileGuid and UdfGuid under a Count attribute, and Restore reads
' that Count to know how many Item elements to insert.
Imports Agora.Needle
Imports Agora.SYTAREL.SytarelMain
Imports System.Xml
Imports System.Text


''' <summary>
''' Handler for the table that maps each (ProfileGuid, UdfGuid) pair to three FentenoData values for
''' the external product.
''' </summary>
Public Class DatabaseHandlerUserDefinedFieldFentenoItemMap
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region "Constructor and properties"
    ''' <summary>
    ''' Passes the connection index and the table name to the base class; TableName, TableNameBase
    ''' and Connection used below come from that base.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmUdfFentenoItemMap")
    End Sub
#End Region

#Region "Read and write database and disk"

    ''' <summary>
    ''' Values are added without column names, so their order must match the table's column order:
    ''' ProfileGuid, UdfGuid, FentenoData1, FentenoData2, FentenoData3.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmUserDefinedFieldFentenoItemMap) As Boolean
        ' The transaction is opened before the Try, so every exit below reaches either the commit
        ' or the rollback at ouch.
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            Dim c As New SqlHandlerInsert(Me.TableName)
            c.AddValue(Item.ProfileGuid, False)
            c.AddValue(Item.UdfGuid, False)
            c.AddValue(Item.FentenoData1, False)
            c.AddValue(Item.FentenoData2, False)
            c.AddValue(Item.FentenoData3, False)

            ' A failed Execute jumps straight to the rollback; an exception is logged in the Catch
            ' and then falls through to the same label, so both failures end in rollback and
            ' False.
            If c.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) = False Then GoTo ouch
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

ouch:   oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        ' Sorting by ProfileGuid and then UdfGuid gives the backup the same row order on every
        ' run.
        Dim a As List(Of VbmUserDefinedFieldFentenoItemMap) = Me.GetResultList("SELECT * FROM " + Me.TableName + " ORDER BY ProfileGuid, UdfGuid")

        Writer.WriteStartElement(TableNameBase)
        ' Restore reads this as attribute 0 to learn how many Item children follow, so it must
        ' stay the first attribute on the element.
        Writer.WriteAttributeString("Count", a.Count.ToString)

        For i As Integer = 0 To a.Count - 1
            Writer.WriteStartElement("Item")
            a(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next i

        Writer.WriteEndElement()

        Return True
    End Function

    Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim ItemCounter As Integer
        Dim StatusText As String = Nothing
        Dim StatusItem As GenericStatusBarDataItem = Nothing

        ' A Count of 0 returns True at once, without moving the reader.
        Dim ItemCount As Integer = CType(Reader.GetAttribute(0), Integer)
        If ItemCount = 0 Then Return True

        ' Two reads advance the reader from the table element toward the first Item before
        ' ReadStartElement consumes it.
        Reader.Read()
        Reader.Read()
        For i As Integer = 0 To ItemCount - 1
            ' The status item is fetched on the first pass only, and its original text is kept so
            ' each update appends the counter to that text rather than to the previous progress
            ' text.
            If StatusItem Is Nothing Then
                StatusItem = CType(Me.Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                StatusText = StatusItem.Text
            End If
            ItemCounter += 1
            ' The text is refreshed every 15 items, with the counter padded to the width of the
            ' total: with 120 items, item 15 shows " ( 15/120)".
            If ItemCounter Mod 15 = 0 Then
                StatusItem.Text = StatusText + " (" + ItemCounter.ToString.PadLeft(ItemCount.ToString.Length) + "/" + ItemCount.ToString + ")"
                Me.Connection.GEM.Active.frmStatus.Show()
            End If

            Reader.ReadStartElement("Item")
            Dim item As New VbmUserDefinedFieldFentenoItemMap
            item.Restore(Reader, BackupVersion, WorkingFolder)
            ' Each item is inserted and committed on its own, so a failed insert stops the restore
            ' with False while the items before it stay in the table.
            If DatabaseInsert(item) = False Then Return False
            Reader.ReadEndElement()
        Next

        Return True
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return Me.TableNameBase
        End Get
    End Property

    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmUserDefinedFieldFentenoItemMap
        Dim a As New VbmUserDefinedFieldFentenoItemMap

        ' TrimEnd drops trailing spaces from each column, so the values match what was written.
        a.ProfileGuid = CType(rs.Fields("ProfileGuid").Value, String).TrimEnd()
        a.UdfGuid = CType(rs.Fields("UdfGuid").Value, String).TrimEnd()
        a.FentenoData1 = CType(rs.Fields("FentenoData1").Value, String).TrimEnd()
        a.FentenoData2 = CType(rs.Fields("FentenoData2").Value, String).TrimEnd()
        a.FentenoData3 = CType(rs.Fields("FentenoData3").Value, String).TrimEnd()

        Return a
    End Function

    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmUserDefinedFieldFentenoItemMap
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

            ' Only the first row is read. No matching row gives Nothing, the same result as a read
            ' error.
            If rs.EOF = True Then Return Nothing

            Return Me.ReadHelper(rs)
        Catch Reason As Exception
            oAgora.Debug.Warning("Failed to read records from table " + Me.TableName, Reason.Message)
            Return Nothing
        Finally
            ' Runs on every exit, including the early returns, and is called even if the open
            ' failed and rs is still Nothing.
            oAgora.Fenteno.RecordSetWrapup(rs)     ' Safety check
        End Try
    End Function

    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmUserDefinedFieldFentenoItemMap)
        Dim a As New List(Of VbmUserDefinedFieldFentenoItemMap)
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

            While rs.EOF = False
                a.Add(ReadHelper(rs))
                rs.MoveNext()
            End While

            Return a
        Catch Reason As Exception
            oAgora.Debug.Warning("Failed to read records from table " + Me.TableName, Reason.Message)
            ' On error the partly filled list is dropped and Nothing is returned, which differs
            ' from the empty list given for a query with no rows.
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)     ' Safety check
        End Try
    End Function

    Public Function FindListByProfileGuid(ByVal ProfileGuid As String) As List(Of VbmUserDefinedFieldFentenoItemMap)
        Return Me.GetResultList("SELECT * FROM " + Me.TableName + " WHERE ProfileGuid=" + oAgora.Fenteno.ValueFormatForSql(ProfileGuid, False) + " ORDER BY UdfGuid")
    End Function

    Public Function Write(ByVal ProfileGuid As String, ByVal Items As List(Of VbmUserDefinedFieldFentenoItemMap)) As Boolean
        Try
            ' The outer transaction makes the delete and all inserts one unit, and the first
            ' failure jumps to ouch and rolls back. An empty Items list only deletes the profile's
            ' rows.
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

            If Me.DeleteByProfileGuid(ProfileGuid) = False Then GoTo ouch
            For i As Integer = 0 To Items.Count - 1
                If Me.DatabaseInsert(Items(i)) = False Then GoTo ouch
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo ouch
        End Try

        ' Reached only after the commit; because it comes before the label, the success path never
        ' runs the rollback.
        Return True

ouch:   oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    Public Function DeleteByProfileGuid(ByVal ProfileGuid As String) As Boolean
        Dim SqlCommand As String = "DELETE FROM " + Me.TableName + " WHERE ProfileGuid=" + oAgora.Fenteno.ValueFormatForSql(ProfileGuid, False)

        Try
            If oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, SqlCommand, False) = False Then Return False
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        Return True
    End Function

    Public Function FindItem(ByVal ProfileGuid As String, ByVal Udf As VbmUserDefinedField) As VbmUserDefinedFieldFentenoItemMap
        Return Me.GetResultSingle("SELECT * FROM " + Me.TableName + " WHERE ProfileGuid=" + oAgora.Fenteno.ValueFormatForSql(ProfileGuid, False) + " AND UdfGuid=" + oAgora.Fenteno.ValueFormatForSql(Udf.Guid, False))
    End Function

    Public Function GetObjectValues(ByVal ObjectGuid As String) As List(Of VbmUdfFentenoItemValue)
        Dim Items As New List(Of VbmUdfFentenoItemValue)

        ' Determine profile guid
        Dim ObjectItem As VbmBudgetFileItem = Me.Connection.Database.TableHandlers.BudgetFile.FindByGuid(ObjectGuid)
        ' An unknown object gives an empty list and no query is run.
        If ObjectItem Is Nothing Then Return Items

        ' Compose SQL command
        Dim SqlCommand As New StringBuilder()
        SqlCommand.Append("SELECT v.*, s.* " + vbNewLine)
        SqlCommand.Append("FROM " + Me.Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.TableName + " v, " + Me.Connection.Database.TableHandlers.UserDefinedFieldsFentenoItemMap.TableName + " s " + vbNewLine)
        ' Joins value rows to map rows on UdfGuid, keeping only this object's values and the map
        ' rows of the object's own profile. A field with no map entry for that profile therefore
        ' yields no row.
        SqlCommand.Append("WHERE(v.UdfGuid = s.UdfGuid)" + vbNewLine)
        SqlCommand.Append("AND v.ObjectGuid=" + oAgora.Fenteno.ValueFormatForSql(ObjectGuid, False) + vbNewLine)
        SqlCommand.Append("AND s.ProfileGuid=" + oAgora.Fenteno.ValueFormatForSql(ObjectItem.ProfileGuid, False) + vbNewLine)

        ' Read records
        Dim rs As ADODB.Recordset = Nothing
        Dim Reason As Exception = Nothing

        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

            ' This overload reports its error through Reason and returns False, so the failure is
            ' logged together with the SQL text.
            If oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand.ToString, Reason, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True) = False Then
                oAgora.Debug.Warning("Can't get T Code Values", Reason.Message, SqlCommand.ToString)
                GoTo ouch
            End If

            While rs.EOF = False
                Dim Item As New VbmUdfFentenoItemValue
                ' SELECT v.*, s.* puts both tables' columns in one row: UdfValue comes from the
                ' value table and the three FentenoData columns from the map.
                Item.Value = CType(rs.Fields("UdfValue").Value, String).TrimEnd()
                Item.FentenoData1 = CType(rs.Fields("FentenoData1").Value, String).TrimEnd()
                Item.FentenoData2 = CType(rs.Fields("FentenoData2").Value, String).TrimEnd()
                Item.FentenoData3 = CType(rs.Fields("FentenoData3").Value, String).TrimEnd()

                Items.Add(Item)

                rs.MoveNext()
            End While

            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo ouch
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)     ' Safety check
        End Try

        ' Success returns past the rollback. On any failure the rollback runs and the items read
        ' so far are still returned, so callers get a possibly partial list, never Nothing.
        Return Items
ouch:   oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return Items
    End Function

    ''' <summary>
    ''' Removes the map rows for one user-defined field across every profile, with no transaction of
    ''' its own.
    ''' </summary>
    Public Function DeleteByUdfGuid(ByVal UdfGuid As String) As Boolean
        Dim SqlCommand As String = "DELETE FROM " + Me.TableName + " WHERE UdfGuid=" + oAgora.Fenteno.ValueFormatForSql(UdfGuid, False)

        Try
            If oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, SqlCommand, False) = False Then Return False
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        Return True
    End Function
#End Region

End Class

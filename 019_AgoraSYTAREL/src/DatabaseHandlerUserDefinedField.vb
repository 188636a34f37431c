' Stores user defined field records, each with a guid, a name and an integer type, in one database
' table through an ADODB recordset layer and SQL builder helpers. All reads go through
' GetResultSingle or GetResultList, which open a client-side keyset recordset and map rows with
' ReadHelper. Each write runs in its own connection transaction together with the system
' last-write update and the synchronisation record, and any failed step rolls the whole
' transaction back. Persist writes the table as an XML element with a Count attribute and one Item
' child per record, and Restore reads that shape back through batch-mode inserts. Lookup dialogs
' list field names and return either a guid or the chosen list item.
Option Strict Off
Option Explicit On 

Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports System.Xml
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.Collections
Imports Agora.Needle.Database
Imports Agora.Needle.Extensions
Imports Agora.Needle.Forms
Imports Agora.Needle.Lookup
Imports Agora.Needle.GenericClasses


Partial Public Class DatabaseHandlerUserDefinedField
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region "Constructors"
    Public Sub New(ByVal ConnectionIndex As Integer)
        ' The connection index and the table name base go to DatabaseHandlerBase, and the
        ' Connection, TableName and TableNameBase used below refer to them.
        MyBase.New(ConnectionIndex, "lasAG_GvbmUdf")
    End Sub
#End Region

#Region "Polymorphic helpers"
    ''' <summary>
    ''' Maps the recordset's current row without moving it, so callers advance the cursor
    ''' themselves. Guid and UdfName lose trailing spaces, so a padded column value compares equal
    ''' to an unpadded guid in FindIndexByGuid. A null in any of these columns makes the cast throw,
    ''' and the callers catch that.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmUserDefinedField

        Dim item As New VbmUserDefinedField
        item.Guid = CType(rs.Fields("Guid").Value, String).TrimEnd
        item.UdfName = CType(rs.Fields("UdfName").Value, String).TrimEnd
        item.UdfType = CType(rs.Fields("UdfType").Value, Integer)

        Return item
    End Function

    ''' <summary>
    ''' Returns only the first row. It returns Nothing both when no row matches and when the query
    ''' fails, so callers cannot tell those cases apart.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmUserDefinedField
        Dim lrs As ADODB.Recordset = Nothing

        Try
            With oAgora.Fenteno
                .ProductFind(Connection.FentenoProductCode)
                ' The connection's product is selected before the recordset is opened. The Finally
                ' block still wraps up the recordset after the Return inside this With block.
                .ConnectionOpenRecordSet(Connection.Object, lrs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
                If lrs.EOF Then Return Nothing
                Return ReadHelper(lrs)
            End With

        Catch exception As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, exception.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(lrs)
        End Try
    End Function
    ''' <summary>
    ''' Returns an empty list when no rows match, but Nothing rather than a partial list when
    ''' opening or reading fails.
    ''' </summary>
    Private Function GetResultList(SqlCommand As String) As List(Of VbmUserDefinedField)
        Dim items As New List(Of VbmUserDefinedField)
        Dim lrs As ADODB.Recordset = Nothing

        Try
            With oAgora.Fenteno
                .ProductFind(Connection.FentenoProductCode)
                .ConnectionOpenRecordSet(Connection.Object, lrs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

                Do While Not lrs.EOF()
                    items.Add(ReadHelper(lrs))
                    lrs.MoveNext()
                Loop

                Return items
            End With

        Catch exception As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, exception.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(lrs)
        End Try
    End Function
#End Region

#Region "CRUD"
    Public Function Add(ByVal Item As VbmUserDefinedField) As Boolean
        Return DatabaseInsert(Item, False)
    End Function
    ''' <summary>
    ''' Inserts the record into the table
    ''' </summary>
    ''' <param name="Item">Record to be inserted</param>
    ''' <param name="IsBatchMode">If true, synchronisation and last write updates will be ignored. Use this when batch updating records.</param>
    ''' <remarks>DATABASE METHOD</remarks>
    Private Function DatabaseInsert(ByVal Item As VbmUserDefinedField, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        ' The transaction starts before the Try, so the rollback at Failed always has an open
        ' transaction to roll back.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            'Get a guid
            If Item.Guid = "" Then
                ' A guid is generated only when the item has none. Restore passes items that
                ' already carry their backed-up guids, so those guids are kept.
                Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
            End If

            'Add the record
            With New SqlHandlerInsert(Me.TableName)
                ' Values are added without column names, in the order Guid, UdfName, UdfType.
                .AddValue(Item.Guid, False)
                .AddValue(Item.UdfName, False)
                .AddValue(CInt(Item.UdfType), False)
                ' A failed step jumps past the commit to the rollback. An exception also reaches
                ' the rollback, after its message is logged.
                If Not .Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo Failed
            End With

            'Update the system last write
            If Not IsBatchMode Then
                ' Batch mode skips the last-write and synchronisation updates for each record.
                ' Restore then performs them once after its loop.
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.UserDefinedField) Then GoTo Failed
                If Not Connection.WriteSynchronisationRecord Then GoTo Failed
            End If

            'Commit the transaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch exception As Exception
            oAgora.Debug.Warning(exception.Message)
        End Try
Failed:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)

        Return False
    End Function

    Public Function Delete(ByVal Item As VbmUserDefinedField) As Boolean
        Return DatabaseDelete(Item)
    End Function
    Private Function DatabaseDelete(ByVal Item As VbmUserDefinedField) As Boolean
        ' The field, its values, its budget item maps and its fenteno item maps are deleted in
        ' one transaction, so either all of them go or none do.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        ' The field row goes first, then its values, budget item maps and fenteno item maps, all
        ' keyed by the field's guid. A failure at any of these steps undoes the earlier ones.
        Try
            'Delete the record
            With New SqlHandlerDelete(Me.TableName)
                .AddWhereValue("Guid", Item.Guid, "=")
                If Not .Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo Failed
            End With

            'Delete the UDF values
            If Not Connection.Database.TableHandlers.UserDefinedFieldsValues.DeleteByUdfGuid(Item.Guid) Then GoTo Failed

            'Delete the budget item maps
            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.Delete(Item.Guid) Then GoTo Failed

            'Delete the fenteno item maps
            If Not Connection.Database.TableHandlers.UserDefinedFieldsFentenoItemMap.DeleteByUdfGuid(Item.Guid) Then GoTo Failed

            'Update the system last write
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.UserDefinedField) Then GoTo Failed
            If Not Connection.WriteSynchronisationRecord Then GoTo Failed

            'Commit the transaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch exception As Exception
            oAgora.Debug.Warning(exception.Message)
        End Try
Failed:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Update(ByVal Item As VbmUserDefinedField) As Boolean
        Return DatabaseUpdate(Item)
    End Function
    ''' <summary>
    ''' Update a record to the repository
    ''' </summary>
    ''' <returns>Boolean value depending on success</returns>
    ''' <remarks>DATABASE METHOD</remarks>
    Private Function DatabaseUpdate(ByVal Item As VbmUserDefinedField) As Boolean
        ' Only UdfName and UdfType are changed. The guid is the key and stays fixed.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            'Get the old record
            Dim OldItem As VbmUserDefinedField = FindByGuid(Item.Guid)

            'Update the record
            With New SqlHandlerUpdate(Me.TableName)
                .AddUpdateValue("UdfName", Item.UdfName)
                .AddUpdateValue("UdfType", CInt(Item.UdfType))
                .AddWhereValue("Guid", Item.Guid)
                If Not .Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo Failed
            End With

            'Update the system last write
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.UserDefinedField) Then GoTo Failed
            If Not Connection.WriteSynchronisationRecord Then GoTo Failed

            'Commit the transaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch exception As Exception
            oAgora.Debug.Warning(exception.Message)
        End Try
Failed:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
#End Region

#Region "Lookups"
    ''' <summary>
    ''' Returns the guid of the row the user picks. It returns an empty string when the dialog is
    ''' cancelled or any step throws.
    ''' </summary>
    Public Function Lookup(ByVal SelectedGuid As String) As String
        Dim Detail As DetailBasic
        Dim Frm As LookupBasic
        Try
            Detail = Nothing
            GetLookupData(Detail, SelectedGuid)
            Detail.Text = oAgora.Translate("@BGT_UDF& &-")
            Detail.ColumnHeader(0).Text = oAgora.Translate("@NAME")
            Frm = New LookupBasic(Detail)
            Frm.ShowDialog()
            If Not Frm.IsResultValid Then
                Return ""
            Else
                ' The selected list row's Tag is an index into Detail's items, and GetLookupData
                ' supplies the guids as those items' tags.
                Return CType(Detail.Item(CType(Frm.lvItem.SelectedItems(0).Tag, Integer)).Tag, String)
            End If
        Catch e As Exception
            Return ""
        Finally
            ' The form is disposed whether a guid was returned, the dialog was cancelled or an
            ' exception was caught.
            If Frm IsNot Nothing Then Frm.Dispose()
        End Try
    End Function
#End Region

#Region "Find"
    Public Function FindByName(ByVal Name As String) As VbmUserDefinedField
        ' Single quotes are doubled, so a name such as Bob's is sent as 'Bob''s' and matches
        ' exactly. When several rows share a name, only the first one returned is used.
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE UdfName='" & Replace(Name, "'", "''") & "'")
    End Function
    Public Function FindByGuid(ByVal Guid As String) As VbmUserDefinedField
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' A linear scan with exact string comparison. It returns the first matching position, or -1
    ''' when no item has that guid.
    ''' </summary>
    Public Function FindIndexByGuid(ByVal Item As List(Of VbmUserDefinedField), ByVal Guid As String) As Integer
        For i As Integer = 0 To Item.Count - 1
            If Item(i).Guid = Guid Then Return i
        Next
        Return -1
    End Function
#End Region

#Region "Persistance and Restore"
    Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        ' Ordering by Guid makes repeated backups of the same data write the items in the same
        ' order.
        Dim UdfList As List(Of VbmUserDefinedField) = Me.GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")

        'Write the header
        Writer.WriteStartElement(TableNameBase)
        ' Restore reads the record count back from this attribute by position, as attribute 0.
        Writer.WriteAttributeString("Count", UdfList.Count.ToString)

        'Write the records
        With UdfList
            For i As Integer = 0 To .Count - 1
                Writer.WriteStartElement("Item")
                ' Each field writes its own content inside the Item element opened here.
                .Item(i).Persist(Writer, WorkingFolder)
                Writer.WriteEndElement()
            Next
        End With

        'Write footer
        Writer.WriteEndElement()
        Return True
    End Function
    Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim iCount As Integer
        Dim iProgress As Integer
        Dim Udf As VbmUserDefinedField
        Dim StatusItem As Agora.Needle.GenericStatusBarDataItem = Nothing
        Dim StatusMessage As String = Nothing

        'Restore the UDFs
        iCount = Reader.GetAttribute(0)
        ' A count of zero skips the reading loop as well as the last-write and synchronisation
        ' updates.
        If iCount Then

            'Start the backup
            Reader.Read()
            ' These two reads move the reader past the table's start element towards the first
            ' Item before the loop consumes it.
            Reader.Read()
            For i As Integer = 0 To iCount - 1

                'Set the progress
                If StatusItem Is Nothing Then
                    ' The status item and its text are captured once, so every progress update
                    ' builds on the original message.
                    StatusItem = Connection.GEM.Active.frmStatus.StatusBarData.Items(0)
                    StatusMessage = StatusItem.Text
                End If
                iProgress += 1
                ' Progress is shown every 15 items. With 120 items, the 15th item sets the text to
                ' the message followed by "( 15/120)", because the counter is padded to the width
                ' of the total.
                If iProgress Mod 15 = 0 Then
                    StatusItem.Text = StatusMessage & " (" & iProgress.ToString.PadLeft(iCount.ToString.Length) & "/" & iCount.ToString & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If

                'Create and restore item
                Reader.ReadStartElement("Item")
                Udf = New VbmUserDefinedField
                Udf.Restore(Reader, BackupVersion, WorkingFolder)
                ' Each insert commits in its own transaction. The first failed insert ends the
                ' restore with False and leaves the records inserted before it in place.
                If Not Me.DatabaseInsert(Udf, True) Then Return False
                Reader.ReadEndElement()
            Next

            'Update the system last write
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.UserDefinedField) Then GoTo Failed
            If Not Connection.WriteSynchronisationRecord Then GoTo Failed
        End If

        Return True
Failed:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            ' The backup name matches the element name that Persist writes.
            Return TableNameBase
        End Get
    End Property
#End Region

#Region "Dynamic finds"
    ''' <summary>
    ''' Selects fields that have no budget item map row linking them to this object's guid and
    ''' style. The correlated NOT EXISTS matches a.Guid to b.UdfGuid, and the style is appended as a
    ''' number without quotes.
    ''' </summary>
    Public Function FindListExcluded(ByVal SourceObject As SytarelBudgetObject) As List(Of VbmUserDefinedField)
        Return Me.GetResultList("SELECT * FROM " & TableName & " a WHERE NOT EXISTS (SELECT 1 FROM " & _
                                Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.TableName & " b WHERE a.Guid = b.UdfGuid AND " & _
                                "b.BudgetGuid='" & Replace(SourceObject(Connection).Guid, "'", "''") & "' AND b.ObjectType=" & SourceObject.Style & ")")
    End Function
    ''' <summary>
    ''' Uses the same correlated test without NOT. For any one object, this list and
    ''' FindListExcluded together cover every field exactly once.
    ''' </summary>
    Public Function FindListIncluded(ByVal SourceObject As SytarelBudgetObject) As List(Of VbmUserDefinedField)
        Return Me.GetResultList("SELECT * FROM " & TableName & " a WHERE EXISTS (SELECT 1 FROM " & _
                                Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.TableName & " b WHERE a.Guid = b.UdfGuid AND " & _
                                "b.BudgetGuid='" & Replace(SourceObject(Connection).Guid, "'", "''") & "' AND b.ObjectType=" & SourceObject.Style & ")")
    End Function

    ''' <summary>
    ''' The names keep the order of UdfList, so index i in the result names UdfList(i).
    ''' </summary>
    Public Shared Function ToListOfNames(ByVal UdfList As List(Of VbmUserDefinedField)) As List(Of String)
        Dim Result As New List(Of String)

        For i As Integer = 0 To UdfList.Count - 1
            Result.Add(UdfList(i).UdfName)
        Next

        Return Result
    End Function

#End Region

#Region "Finds"
    Public Function FindList() As List(Of VbmUserDefinedField)
        ' Ordering by Guid gives the lookup dialog and the backup the same stable row order.
        Return GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")
    End Function
    Public Function FindListForManager() As List(Of VbmUserDefinedField)
        ' Runs the same query as FindList.
        Return GetResultList("SELECT * FROM " & TableName & " ORDER BY Guid")
    End Function
    ''' <summary>
    ''' Returns the chosen element of Items itself rather than a guid. It returns Nothing when the
    ''' dialog is cancelled or any step throws.
    ''' </summary>
    Public Function LookupByList(ByVal Items As List(Of VbmUserDefinedField)) As VbmUserDefinedField
        Dim Detail As DetailBasic
        Dim Frm As LookupBasic

        Try
            Detail = Nothing
            GetLookupDataForList(Items, Detail)
            Detail.Text = oAgora.Translate("@BGT_UDF& &-")
            Detail.ColumnHeader(0).Text = oAgora.Translate("@NAME")
            Frm = New LookupBasic(Detail)
            Frm.ShowDialog()
            If Not Frm.IsResultValid Then
                Return Nothing
            Else
                ' The row tags are positions in Items, as set by GetLookupDataForList.
                Return Items(CType(Frm.lvItem.SelectedItems(0).Tag, Integer))
            End If
        Catch e As Exception
            Return Nothing
        Finally
            If Frm IsNot Nothing Then Frm.Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: the user defined fields.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal SelectedGuid As String)
        ' Names become the row text and guids the row tags, and SelectedGuid is passed on with
        ' them.
        Dim List As List(Of VbmUserDefinedField) = FindList()
        LookupDataFill(Detail, List.ConvertAll(Function(i) i.UdfName), List.ConvertAll(Function(i) i.Guid), SelectedGuid)
    End Sub


    ''' <summary>
    ''' The rows of the lookup dialog: the given user defined fields, each row tagged with its position in Items.
    ''' </summary>
    Public Sub GetLookupDataForList(ByVal Items As List(Of VbmUserDefinedField), ByRef Detail As Agora.Needle.Lookup.DetailBasic)
        ' The tags are the positions 0 to Count - 1, so LookupByList can index Items directly. No
        ' selection is passed.
        LookupDataFill(Detail, Items.ConvertAll(Function(i) i.UdfName), Enumerable.Range(0, Items.Count).ToList, Nothing)
    End Sub


End Class

' Keeps the values entered for user-defined fields, one row per UdfGuid and ItemId, and converts
' them between user format and database text according to the field's UdfType. FindListByUdfGuid
' reads rows converted to user format through ReadHelper. Write takes values in that same user
' format, deletes the field's rows and inserts each value through DatabaseInsert, which converts
' it back. Backup and restore skip conversion: Persist reads raw database text with
' ReadHelperDatabaseFormat, and Restore writes it back unchanged through
' DatabaseInsertDatabaseFormat, so a backup holds the stored form.
Imports Agora.Needle
Imports Agora.SYTAREL.SytarelMain
Imports System.Xml

Public Class DatabaseHandlerUserDefinedFieldValue
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region "Constructor and properties"
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmUdfValue")
    End Sub
#End Region

#Region "Read and write database and disk"
    ''' <summary>
    ''' Udf is required because its UdfType picks the conversion used for the third column.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Udf As VbmUserDefinedField, ByVal Item As VbmUserDefinedFieldValue) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            Dim c As New SqlHandlerInsert(Me.TableName)
            c.AddValue(Item.UdfGuid, False)
            c.AddValue(Item.ItemId, False)

            ' A UdfType matching none of the cases adds no third value, so the insert carries only
            ' UdfGuid and ItemId. A numeric or date ItemValue that CType cannot convert throws, is
            ' logged below, and ends in rollback and False.
            Select Case Udf.UdfType
                Case VbmUdfStyle.String
                    c.AddValue(VbmUserDefinedField.ConvertValueStringToDatabaseFormat(Item.ItemValue), False)
                Case VbmUdfStyle.Numeric
                    c.AddValue(VbmUserDefinedField.ConvertValueNumericToDatabaseFormat(CType(Item.ItemValue, Double)), False)
                Case VbmUdfStyle.DateTime
                    c.AddValue(VbmUserDefinedField.ConvertValueDateToDatabaseFormat(CType(Item.ItemValue, Date)), False)
            End Select

            If c.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) = False Then GoTo ouch
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

            Return True
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
        End Try

ouch:   oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Writes ItemValue exactly as given, for values already in database format, such as those read
    ''' back from a backup.
    ''' </summary>
    Private Function DatabaseInsertDatabaseFormat(ByVal Item As VbmUserDefinedFieldValue) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            Dim c As New SqlHandlerInsert(Me.TableName)
            c.AddValue(Item.UdfGuid, False)
            c.AddValue(Item.ItemId, False)
            c.AddValue(Item.ItemValue, False)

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
        ' False asks GetResultList for raw database text, so the backup stores what the table
        ' holds and Restore can insert it without knowing any field's type.
        Dim a As List(Of VbmUserDefinedFieldValue) = Me.GetResultList("SELECT * FROM " + Me.TableName + " ORDER BY UdfGuid, ItemId", False)

        Writer.WriteStartElement(TableNameBase)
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

        ' The Count attribute written by Persist sets how many Item elements are read; 0 returns
        ' at once.
        Dim ItemCount As Integer = CType(Reader.GetAttribute(0), Integer)
        If ItemCount = 0 Then Return True

        Reader.Read()
        Reader.Read()
        For i As Integer = 0 To ItemCount - 1
            If StatusItem Is Nothing Then
                StatusItem = CType(Me.Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                StatusText = StatusItem.Text
            End If
            ItemCounter += 1
            ' Progress updates every 15 items, padded to the total's width: with 1000 items, item
            ' 30 shows " (  30/1000)".
            If ItemCounter Mod 15 = 0 Then
                StatusItem.Text = StatusText + " (" + ItemCounter.ToString.PadLeft(ItemCount.ToString.Length) + "/" + ItemCount.ToString + ")"
                Me.Connection.GEM.Active.frmStatus.Show()
            End If

            Reader.ReadStartElement("Item")
            Dim item As New VbmUserDefinedFieldValue
            item.Restore(Reader, BackupVersion, WorkingFolder)
            ' Restored values go in through the raw insert, matching the raw text Persist wrote,
            ' and the first failure stops the restore.
            If DatabaseInsertDatabaseFormat(item) = False Then Return False
            Reader.ReadEndElement()
        Next

        Return True
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return Me.TableNameBase
        End Get
    End Property

    Private Function ReadHelperDatabaseFormat(ByVal rs As ADODB.Recordset) As VbmUserDefinedFieldValue
        Dim Item As New VbmUserDefinedFieldValue

        Item.UdfGuid = CType(rs.Fields("UdfGuid").Value, String).TrimEnd()
        Item.ItemId = CType(rs.Fields("ItemId").Value, Integer)
        ' ItemValue stays in database format, so no UdfType is needed here.
        Item.ItemValue = CType(rs.Fields("ItemValue").Value, String).TrimEnd()

        Return Item
    End Function

    Private Function ReadHelper(ByVal Udf As VbmUserDefinedField, ByVal rs As ADODB.Recordset) As VbmUserDefinedFieldValue
        Dim a As New VbmUserDefinedFieldValue

        a.UdfGuid = CType(rs.Fields("UdfGuid").Value, String).TrimEnd()
        a.ItemId = CType(rs.Fields("ItemId").Value, Integer)
        Dim Value As String = CType(rs.Fields("ItemValue").Value, String).TrimEnd()

        ' Each type has its own converter back to user text; numeric and date results are cast to
        ' String because ItemValue holds text. An unmatched type leaves ItemValue unset.
        Select Case Udf.UdfType
            Case VbmUdfStyle.String
                a.ItemValue = VbmUserDefinedField.ConvertValueStringToUserFormat(Value)
            Case VbmUdfStyle.Numeric
                a.ItemValue = CType(VbmUserDefinedField.ConvertValueNumericToUserFormat(Value), String)
            Case VbmUdfStyle.DateTime
                a.ItemValue = CType(VbmUserDefinedField.ConvertValueDateToUserFormat(Value), String)
        End Select

        Return a
    End Function

    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmUserDefinedFieldValue
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

            If rs.EOF = True Then Return Nothing

            ' Returns the raw database form, unlike the converted values from FindListByUdfGuid.
            Return Me.ReadHelperDatabaseFormat(rs)
        Catch Reason As Exception
            oAgora.Debug.Warning("Failed to read records from table " + Me.TableName, Reason.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)     ' Safety check
        End Try
    End Function

    Private Function GetResultList(ByVal SqlCommand As String, ByVal IsDisplayValue As Boolean) As List(Of VbmUserDefinedFieldValue)
        Dim a As New List(Of VbmUserDefinedFieldValue)
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

            While rs.EOF = False
                If IsDisplayValue = True Then
                    ' Display mode looks up each row's field by its UdfGuid to learn the type that
                    ' ReadHelper needs, so it does one lookup per row.
                    a.Add(ReadHelper(Me.Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(CType(rs.Fields("UdfGuid").Value, String).TrimEnd()), rs))
                Else
                    a.Add(ReadHelperDatabaseFormat(rs))
                End If
                rs.MoveNext()
            End While

            Return a
        Catch Reason As Exception
            oAgora.Debug.Warning("Failed to read records from table " + Me.TableName, Reason.Message)
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)     ' Safety check
        End Try
    End Function

    Public Function FindListByUdfGuid(ByVal Udf As VbmUserDefinedField) As List(Of VbmUserDefinedFieldValue)
        Return Me.GetResultList("SELECT * FROM " + Me.TableName + " WHERE UdfGuid=" + oAgora.Fenteno.ValueFormatForSql(Udf.Guid, False) + " ORDER BY ItemId", True)
    End Function

    Public Function Write(ByVal Udf As VbmUserDefinedField, ByVal Items As List(Of VbmUserDefinedFieldValue)) As Boolean
        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

            ' Deletes all of the field's values and then inserts the given list inside one
            ' transaction, and the first failure rolls everything back. Items are expected in user
            ' format, since DatabaseInsert converts them.
            If Me.DeleteByUdfGuid(Udf.Guid) = False Then GoTo ouch
            For i As Integer = 0 To Items.Count - 1
                If Me.DatabaseInsert(Udf, Items(i)) = False Then GoTo ouch
            Next
            oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo ouch
        End Try

        Return True

ouch:   oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Can also be called on its own to clear a field's values; it opens no transaction of its own.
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

''' <summary>
''' Stores, reads and backs up extension-module profile items, kept per profile and product code in
''' one table with one row per item holding its position, name, value, key, mandatory flag and
''' version. Reads go through GetResultList or GetResultSingle, which open a recordset and turn each
''' row into a VbmProfileExtend via ReadHelper; GetDetail then rebuilds those rows into a list
''' ordered by position. Writes wrap each change in a connection transaction and, unless batch mode
''' is set, also write a system last-update entry and a synchronisation record after the row change.
''' Update and Restore call the row-level delete and insert in batch mode and write those two
''' records once at the end. Persist and Restore move the whole table to and from XML as one element
''' with a Count attribute and one Item element per row.
''' </summary>
Public Class DatabaseHandlerProfileExtend
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' The table name given here is the base name; the methods below build SQL against Me.TableName
    ''' and name the backup element TableNameBase.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmProfileExtend")
    End Sub

    '****************************************************************************
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmProfileExtend
        ' Maps the recordset's current row to a VbmProfileExtend without moving the cursor; text
        ' fields lose trailing spaces, so a stored value ending in blanks reads back shorter.
        Dim pe As New VbmProfileExtend
        pe.ProfileGuid = CStr(rs.Fields("ProfileGuid").Value).TrimEnd
        pe.ProductCode = CStr(rs.Fields("ProductCode").Value).TrimEnd
        pe.ItemIndex = CInt(rs.Fields("ItemIndex").Value)
        pe.Name = CStr(rs.Fields("Name").Value).TrimEnd
        pe.Value = CStr(rs.Fields("Value").Value).TrimEnd
        pe.ItemKey = CStr(rs.Fields("ItemKey").Value).TrimEnd
        pe.IsMandatory = CBool(rs.Fields("IsMandatory").Value)
        pe.Version = CInt(rs.Fields("Version").Value)
        Return pe
    End Function

    ''' <summary>
    ''' Returns the first row of the query, or Nothing both when no row matches and when the read
    ''' fails, the failure being only logged as a warning. ProductFind selects the connection's
    ''' product before the recordset is opened, and the recordset is wrapped up in Finally on every
    ''' path.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmProfileExtend
        Dim rs As ADODB.Recordset = Nothing
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                        rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, _
                                        ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            If rs.EOF Then Return Nothing
            Return ReadHelper(rs)
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows in query order. An empty result gives an empty list, while a failure gives
    ''' Nothing after a logged warning, so GetDetail tests for Nothing to tell the two apart.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmProfileExtend)
        Dim Result As New List(Of VbmProfileExtend)
        Dim rs As ADODB.Recordset = Nothing
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, _
                                        rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, _
                                        ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            Do Until rs.EOF
                Result.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop
            Return Result
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Lists all rows sorted by profile, product and item index, the same order Persist writes them
    ''' in.
    ''' </summary>
    Public Function FindList() As List(Of VbmProfileExtend)
        Return GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY ProfileGuid, ProductCode, ItemIndex")
    End Function

    ''' <summary>
    ''' Rebuilds one product's items for a profile as a list positioned by stored ItemIndex. Empty
    ''' arguments, a failed read or no matching row give Nothing; Version -1 marks that no row has
    ''' been seen yet and is replaced by the first row's version, which in ItemIndex order belongs
    ''' to the lowest index.
    ''' </summary>
    Public Function GetDetail(ByVal ProfileGuid As String, ByVal ProductCode As String) As SytarelExtensionModuleProfileDetail
        If ProfileGuid = "" Then Return Nothing
        If ProductCode = "" Then Return Nothing
        Dim ResultList As List(Of VbmProfileExtend)
        Dim Detail As New SytarelExtensionModuleProfileDetail
        Detail.Version = -1
        ' Single quotes are doubled so each argument stays inside its SQL string literal; the sort
        ' by ItemIndex makes the last row carry the highest index.
        ResultList = GetResultList("SELECT * FROM " & Me.TableName & " WHERE ProfileGuid='" & ProfileGuid.Replace("'", "''") & "' AND ProductCode='" & ProductCode.Replace("'", "''") & "' ORDER BY ItemIndex")
        If ResultList Is Nothing Then Return Nothing
        ' The array bound in VB is the upper index: the highest stored ItemIndex (the last row,
        ' in ItemIndex order), as the array is indexed by the stored ItemIndex, not by row position.
        Dim ResultArray(If(ResultList.Count = 0, 0, ResultList.Item(ResultList.Count - 1).ItemIndex)) As SytarelExtensionModuleProfileItem
        Dim MaxIdx As Integer = -1
        For idx As Integer = 0 To ResultList.Count - 1
            ResultArray(ResultList.Item(idx).ItemIndex) = CType(ResultList.Item(idx).ToSytarelExtensionModuleProfileItem.Clone, SytarelExtensionModuleProfileItem)
            If ResultList.Item(idx).ItemIndex > MaxIdx Then MaxIdx = ResultList.Item(idx).ItemIndex
            If Detail.Version = -1 Then Detail.Version = ResultList.Item(idx).Version
        Next
        If Detail.Version = -1 Then Return Nothing
        Detail.Item = New List(Of SytarelExtensionModuleProfileItem)
        ' An ItemIndex with no row gets a blank item at that position in Detail.Item.
        For idx As Integer = 0 To MaxIdx
            Detail.Item.Add(If(ResultArray(idx), New SytarelExtensionModuleProfileItem))
        Next
        Detail.IsInitialised = True
        Return Detail
    End Function

    ''' <summary>
    ''' Writes one row for an item at the given index and version inside its own begin/commit pair,
    ''' rolling back and returning False on any failed step or exception. With IsBatchMode set it
    ''' skips the last-update and synchronisation records so the caller can write them once after
    ''' all rows.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As SytarelExtensionModuleProfileItem, ByVal Index As Integer, ByVal Version As Integer, ByVal ProfileGuid As String, ByVal ProductCode As String, ByVal IsBatchMode As Boolean) As Boolean
        '1-THIS FUNCTION ASSUMES THAT WE ARE IN A TRANSACTION
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim SqlHandler As New Agora.Needle.SqlHandlerInsert(Me.TableName)
            ' Values carry no column names; they follow the field order ReadHelper reads: profile,
            ' product, index, name, value, key, mandatory flag, version.
            SqlHandler.AddValue(ProfileGuid, False)
            SqlHandler.AddValue(ProductCode, False)
            SqlHandler.AddValue(Index, False)
            SqlHandler.AddValue(Item.Name, False)
            SqlHandler.AddValue(Item.Value, False)
            SqlHandler.AddValue(Item.Key, False)
            SqlHandler.AddValue(Item.IsMandatory, False)
            SqlHandler.AddValue(Version, False)
            If Not SqlHandler.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo ErrorExit
            If Not IsBatchMode Then
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.ProfileExtend) Then GoTo ErrorExit
                If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorExit
            End If
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            'DONT GO TO 'RETURN TRUE'
        End Try
' Reached by GoTo on a failed step and by falling out of Catch; either way the transaction begun
' at the start is rolled back.
ErrorExit:
        'ERROR EXIT
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Removes the rows of every product for one profile and always writes the last-update and
    ''' synchronisation records in the same transaction, unlike the overload below, which can skip
    ''' them.
    ''' </summary>
    Public Function Delete(ByVal ProfileGuid As String) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim sqlh As New Agora.Needle.SqlHandlerDelete(Me.TableName)
            sqlh.AddWhereValue("ProfileGuid", ProfileGuid, "=")
            If Not sqlh.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo ErrorExit
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.ProfileExtend) Then GoTo ErrorExit
            If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorExit
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            'DONT GO TO 'RETURN TRUE'
        End Try
ErrorExit:
        'ERROR EXIT
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Removes one product's rows for a profile; Update calls it in batch mode as the first step of
    ''' replacing them.
    ''' </summary>
    Public Function Delete(ByVal ProfileGuid As String, ByVal ProductCode As String, ByVal IsBatchMode As Boolean) As Boolean
        '1-THIS FUNCTION ASSUMES THAT WE ARE IN A TRANSACTION
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            Dim sqlh As New Agora.Needle.SqlHandlerDelete(Me.TableName)
            sqlh.AddWhereValue("ProfileGuid", ProfileGuid, "=")
            sqlh.AddWhereValue("ProductCode", ProductCode, "=")
            If Not sqlh.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo ErrorExit
            If Not IsBatchMode Then
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.ProfileExtend) Then GoTo ErrorExit
                If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorExit
            End If
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            'DONT GO TO 'RETURN TRUE'
        End Try
ErrorExit:
        'ERROR EXIT
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Replaces a product's stored items by deleting them, then inserting each item with its list
    ''' position as ItemIndex and the detail's Version, so stored indexes become 0 to Count-1 with
    ''' no gaps. An empty item list returns True at once and leaves the existing rows in place.
    ''' Deletes and inserts run in batch mode, and the two tracking records are written once before
    ''' the commit.
    ''' </summary>
    Public Function Update(ByVal spi As SytarelExtensionModuleProfileDetail, ByVal ProfileGuid As String, ByVal ProductCode As String) As Boolean
        If spi.Item.Count = 0 Then Return True
        Try
            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not Delete(ProfileGuid, ProductCode, True) Then GoTo ErrorExit
            For idx As Integer = 0 To spi.Item.Count - 1
                If Not DatabaseInsert(spi.Item(idx), idx, spi.Version, ProfileGuid, ProductCode, True) Then GoTo ErrorExit
            Next
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.ProfileExtend) Then GoTo ErrorExit
            If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorExit
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As Exception
            ' Unlike the other writers, this exception goes to the diagnostic log; execution then
            ' falls through to ErrorExit and the rollback.
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
        End Try
ErrorExit:
        'ERROR EXIT
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    '****************************************************************************
    '* BACKUP AND RESTORE
    '****************************************************************************
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        ' Writes the table as one element named TableNameBase with the row count as its only
        ' attribute, which Restore reads back by position. Each row becomes an Item element whose
        ' contents VbmProfileExtend.Persist writes, ordered by profile, product and index.
        Dim ResultList As List(Of VbmProfileExtend)
        ResultList = GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY ProfileGuid, ProductCode, ItemIndex")
        Writer.WriteStartElement(TableNameBase)
        Writer.WriteAttributeString("Count", ResultList.Count.ToString)
        For idx As Integer = 0 To ResultList.Count - 1
            Writer.WriteStartElement("Item")
            ResultList(idx).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Return True
    End Function

    ''' <summary>
    ''' Reads back what Persist wrote, inserting each row with its stored ItemIndex and Version in
    ''' batch mode, then writing the last-update and synchronisation records once. A Count of zero
    ''' returns True without inserting or writing either record; a failed insert or record write
    ''' rolls back and returns False.
    ''' </summary>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim ItemCount As Integer
        Dim ItemProcessed As Integer
        Dim StatusBarOriginalText As String = ""
        Dim StatusBarDataItem As Agora.Needle.GenericStatusBarDataItem = Nothing
        Dim Item As VbmProfileExtend = Nothing
        '****************************************************************************
        ItemCount = CInt(Reader.GetAttribute(0))
        If ItemCount = 0 Then GoTo SkipTable
        Reader.Read() '-MOVE CURSOR TO <AReader.GetAttrivute(0)> WHICH SHOULD BE AN (Item = 1 TO x)
        Reader.Read() '-MOVE CURSOR TO STARTOF ITEMS SECTION
        For idx As Integer = 0 To ItemCount - 1
            ' The status bar item and its text are fetched once, on the first item, so the
            ' progress suffix is always appended to the unchanged original text.
            If StatusBarDataItem Is Nothing Then
                StatusBarDataItem = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), Agora.Needle.GenericStatusBarDataItem)
                StatusBarOriginalText = StatusBarDataItem.Text
            End If
            ItemProcessed += 1
            ' Progress is shown every 15 items, with the count padded to the width of the total,
            ' so with 120 items the fifteenth shows " ( 15/120)" after the original text.
            If ItemProcessed Mod 15 = 0 Then
                StatusBarDataItem.Text = StatusBarOriginalText & " (" & ItemProcessed.ToString.PadLeft(ItemCount.ToString.Length) & "/" & ItemCount.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If
            Reader.ReadStartElement("Item")
            Item = New VbmProfileExtend
            Item.Restore(Reader, BackupVersion, WorkingFolder)
            If Not DatabaseInsert(Item.ToSytarelExtensionModuleProfileItem, Item.ItemIndex, Item.Version, Item.ProfileGuid, Item.ProductCode, True) Then GoTo ErrorExit
            Reader.ReadEndElement()
        Next
        If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.ProfileExtend) Then GoTo ErrorExit
        If Not Connection.WriteSynchronisationRecord() Then GoTo ErrorExit
SkipTable:
        Return True
ErrorExit:
        'ERROR EXIT
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' Returns the same name Persist uses for the table's element.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

End Class

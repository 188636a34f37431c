' Reads and writes workbook templates (a Guid, a template name and a file image blob) in one
' table, and supports the backup and restore interface. Every read goes through GetResultSingle or
' GetResultList, which open a recordset and map each row with ReadHelper. Add, Update and Delete
' each run in a single connection transaction. Each records a template last-update in the system
' table and writes a synchronisation record before committing. Restore inserts rows in batch mode,
' so that bookkeeping runs once after the loop and not once per row.
Partial Public Class DatabaseHandlerWorkbookTemplate
  Inherits DatabaseHandlerBase
  Implements IBackupAndRestoreable

#Region "Constructor"

  Public Sub New(ByVal ConnectionIndex As Integer)
    ' The base class is given the connection index and the base table name, and it exposes them as
    ' Connection, TableName and TableNameBase.
    MyBase.New(ConnectionIndex, "lasAG_GvbmWorkbookTemplates")

  End Sub

#End Region

#Region "Read"

  Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmWorkbookTemplateItem
    Dim Result As New VbmWorkbookTemplateItem

    ' Trailing padding is trimmed from both text columns so the values compare equal to the values
    ' callers pass in, for example in FindIndexByGuid.
    Result.Guid = CType(rs.Fields("Guid").Value, String).TrimEnd()
    Result.TemplateName = CType(rs.Fields("TemplateName").Value, String).TrimEnd()
    Result.FileImage = CType(rs.Fields("FileImage").Value, Byte())

    Return Result

  End Function

  Private Function GetResultSingle(ByVal SqlCommand As String) As VbmWorkbookTemplateItem
    Dim rs As ADODB.Recordset = Nothing

    Try
      ' The connection's product must be selected before a recordset is opened on it, and every
      ' read and write path below repeats this call.
      SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
      SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

      ' Only the first row is mapped, and an empty result gives Nothing. The Finally block still
      ' releases the recordset after this early return.
      If rs.EOF Then Return Nothing

      Return ReadHelper(rs)

    Catch excp As Exception
      SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, excp.Message)
      Return Nothing

    Finally
      SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
    End Try

  End Function

  ''' <summary>
  ''' Returns an empty list when no rows match, but Nothing when the query throws, so callers that
  ''' need the difference must test for Nothing.
  ''' </summary>
  Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmWorkbookTemplateItem)
    Dim Result As New List(Of VbmWorkbookTemplateItem)
    Dim rs As ADODB.Recordset = Nothing

    Try
      SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
      SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)

      While Not rs.EOF
        Result.Add(ReadHelper(rs))
        rs.MoveNext()
      End While

      Return Result

    Catch excp As Exception
      SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, excp.Message)
      Return Nothing

    Finally
      SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
    End Try

  End Function

#End Region

#Region " Add "

  Public Function Add(ByVal Item As VbmWorkbookTemplateItem) As Boolean
    Return DatabaseInsert(Item)
  End Function

  ''' <summary>
  ''' Inserting takes two steps: the row is inserted with a placeholder image, then reopened by Guid
  ''' so the blob can be written through an updatable recordset. Both steps share one transaction,
  ''' so a failed blob write also removes the placeholder row. Any exception falls through to the
  ''' rollback label.
  ''' </summary>
  Private Function DatabaseInsert(ByVal Item As VbmWorkbookTemplateItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
    SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

    Try
      ' A blank Guid is replaced by a serialised string built from the connection's date-time. The
      ' new value is written back to the caller's item.
      If Item.Guid = "" Then Item.Guid = SytarelMain.oNeedle.GetSerialisedString(Me.Connection.GetDateTime)

      Dim Insert As New Needle.SqlHandlerInsert(Me.TableName)
      Insert.AddValue(Item.Guid, False)
      Insert.AddValue(Item.TemplateName, False)
      Insert.AddValue("0", True) ' Insert a blank image then update it
      If Not Insert.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo RollbackAndFail

      ' Update the blob field
      Dim sqlText As String = "SELECT * FROM " & Me.TableName & " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"

      Dim rs As ADODB.Recordset = Nothing
      Try
        SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
        SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, sqlText, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
        rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
        rs.Update()
        SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)

      Catch excp As Exception
        SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        SytarelMain.oAgora.Debug.Warning("Unable to update record", Me.TableName, excp.Message)
        GoTo RollbackAndFail
      End Try

      ' In batch mode the system last-update and synchronisation record are skipped, because
      ' Restore writes them once after all rows are inserted.
      If Not IsBatchMode Then
        If Not Me.Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Template) Then GoTo RollbackAndFail
        If Not Me.Connection.WriteSynchronisationRecord() Then GoTo RollbackAndFail
      End If

      SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
      Return True

    Catch excp As Exception
      SytarelMain.oAgora.Debug.Warning(excp.Message)

    End Try

RollbackAndFail:
    SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False

  End Function

#End Region

#Region " Delete "

  Public Function Delete(ByVal Item As VbmWorkbookTemplateItem) As Boolean
    Return DatabaseDelete(Item)
  End Function

  ''' <summary>
  ''' The delete, the system-table update and the synchronisation record commit together or roll
  ''' back together.
  ''' </summary>
  Private Function DatabaseDelete(ByVal Item As VbmWorkbookTemplateItem) As Boolean
    SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

    Try
      Dim Delete As New Needle.SqlHandlerDelete(Me.TableName)
      Delete.AddWhereValue("Guid", Item.Guid, "=")
      If Not Delete.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo RollbackAndFail
      If Not Me.Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Template) Then GoTo RollbackAndFail
      If Not Me.Connection.WriteSynchronisationRecord() Then GoTo RollbackAndFail

      SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
      Return True

    Catch excp As Exception
      SytarelMain.oAgora.Debug.Warning(excp.Message)

    End Try

RollbackAndFail:
    SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False

  End Function

#End Region

#Region " Update "

  Public Function Update(ByVal Item As VbmWorkbookTemplateItem) As Boolean
    Return DatabaseUpdate(Item)
  End Function

  ''' <summary>
  ''' Only TemplateName and FileImage are rewritten, and the row is located by Guid. If no row
  ''' matches, the recordset has no current record, so setting a field raises an error, which is
  ''' caught and leads to rollback.
  ''' </summary>
  Private Function DatabaseUpdate(ByVal Item As VbmWorkbookTemplateItem) As Boolean
    SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

    Try
      ' Update the blob field
      Dim sqlText As String = "SELECT * FROM " & Me.TableName & " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"

      Dim rs As ADODB.Recordset = Nothing
      Try
        SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
        SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, sqlText, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)

        rs.Fields("TemplateName").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.TemplateName)
        rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)

        rs.Update()
        SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)

      Catch excp As Exception
        SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        SytarelMain.oAgora.Debug.Warning("Unable to update record", Me.TableName, excp.Message)
        GoTo RollbackAndFail
      End Try

      If Not Me.Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Template) Then GoTo RollbackAndFail
      If Not Me.Connection.WriteSynchronisationRecord() Then GoTo RollbackAndFail

      SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
      Return True

    Catch excp As Exception
      SytarelMain.oAgora.Debug.Warning(excp.Message)

    End Try

RollbackAndFail:
    SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False

  End Function

#End Region

#Region "IBackupAndRestoreable"

  Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
    ' Rows are ordered by Guid, so repeated backups of the same data write items in the same
    ' order.
    Dim Collection As List(Of VbmWorkbookTemplateItem) = Me.GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY Guid")

    Writer.WriteStartElement(TableNameBase)
    ' Restore reads this attribute back as the first attribute of the element.
    Writer.WriteAttributeString("Count", Collection.Count.ToString)

    For Index As Integer = 0 To Collection.Count - 1
      Writer.WriteStartElement("Item")
      ' Each item writes its own fields inside its own Item element.
      Collection(Index).Persist(Writer, WorkingFolder)
      Writer.WriteEndElement()
    Next Index

    Writer.WriteEndElement()

    Return True

  End Function

  Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
    ' The reader is expected to be on the table element, whose first attribute is the Count
    ' written by Persist.
    Dim RecordCount As Integer = CInt(Reader.GetAttribute(0))
    Dim StatusText As String = ""
    Dim Status As Needle.GenericStatusBarDataItem = Nothing
    Dim RecordProcessed As Integer
    Dim Item As VbmWorkbookTemplateItem = Nothing

    ' For an empty table nothing is read past the start element, and the system bookkeeping is not
    ' touched.
    If RecordCount = 0 Then Return True

    ' These two reads move the reader off the table element and onto the first Item element.
    Reader.Read()

    Reader.Read()
    For RecordsModified As Integer = 0 To RecordCount - 1

      If Status Is Nothing Then
        ' The status bar's first item is fetched once, and its original text is kept so the
        ' counter can be appended to it each time without piling up.
        Status = CType(Me.Connection.GEM.Active.frmStatus.StatusBarData.Items(0), Agora.Needle.GenericStatusBarDataItem)
        StatusText = Status.Text
      End If

      RecordProcessed += 1
      ' Progress is shown every 15 records. For example, record 30 of 120 gives " ( 30/120)", with
      ' 30 left-padded to the three digits of 120.
      If RecordProcessed Mod 15 = 0 Then
        Status.Text = StatusText & " (" & RecordProcessed.ToString.PadLeft(RecordCount.ToString.Length) & "/" & RecordCount.ToString & ")"
        Me.Connection.GEM.Active.frmStatus.Show()
      End If

      Reader.ReadStartElement("Item")
      Item = New VbmWorkbookTemplateItem
      Item.Restore(Reader, BackupVersion, WorkingFolder)

      ' Each insert commits its own transaction. When one fails, the method returns at once and
      ' the rows already inserted stay in the table.
      If Not DatabaseInsert(Item, True) Then Return False
      Reader.ReadEndElement()
    Next RecordsModified

    If Not Me.Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Template) Then GoTo RollbackAndFail
    If Not Me.Connection.WriteSynchronisationRecord() Then GoTo RollbackAndFail

    Return True

RollbackAndFail:
    SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False

  End Function

  Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
    Get
      ' Matches the element name that Persist writes.
      Return TableNameBase
    End Get
  End Property

#End Region

#Region "Finders"

  Public Function FindListForManager() As List(Of VbmWorkbookTemplateItem)
    Return Me.GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY Guid")

  End Function

  Public Function FindByGuid(ByVal Guid As String) As VbmWorkbookTemplateItem
    ' Returns the first matching row, or Nothing when none matches or the read fails.
    Return Me.GetResultSingle("SELECT * FROM " & Me.TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")

  End Function

  ''' <summary>
  ''' This is a linear search over an in-memory list. It returns the first exact Guid match, or -1
  ''' when the list has none.
  ''' </summary>
  Public Function FindIndexByGuid(ByVal Item As List(Of VbmWorkbookTemplateItem), ByVal Guid As String) As Integer
    For Index As Integer = 0 To Item.Count - 1
      If Item(Index).Guid = Guid Then Return Index
    Next

    Return -1
  End Function

  Public Function FindByName(ByVal Name As String) As VbmWorkbookTemplateItem
    ' When names repeat, whichever matching row the database returns first is used.
    Return Me.GetResultSingle("SELECT * FROM " & Me.TableName & " WHERE TemplateName='" & Replace(Name, "'", "''") & "'")

  End Function

#End Region

#Region "Lookups"

  Public Function Lookup(ByVal SelectedGuid As String, ByVal IsInsertNone As Boolean) As String
    Try
      Dim Detail As Needle.Lookup.DetailBasic = Nothing
      ' Detail is created and filled through the ByRef parameter.
      GetLookupData(Detail, SelectedGuid, IsInsertNone)
      Detail.Text = SytarelMain.oAgora.Translate("@WB_TMPLTS")

      Using frm As New Needle.LookupBasic(Detail)
        frm.ShowDialog()
        If frm.IsResultValid = False Then Return ""

        ' The selected list row's Tag is an index into Detail.Item, and that entry's Tag holds the
        ' Guid. The "none" row gives "", which is the same value returned on cancel or on any
        ' exception.
        Return CType(Detail.Item(CType(frm.lvItem.SelectedItems.Item(0).Tag, Integer)).Tag, String)
      End Using

    Catch
    End Try

    Return ""
  End Function


#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: the templates, with a first row for no template where IsInsertNone.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal SelectedGuid As String, ByVal IsInsertNone As Boolean)
    ' Texts and Guids are parallel lists. Inserting at index 0 in both keeps each name beside its
    ' Guid, and the "none" row carries an empty Guid.
    Dim List As List(Of VbmWorkbookTemplateItem) = FindListForManager()
    Dim Texts As List(Of String) = List.ConvertAll(Function(i) i.TemplateName)
    Dim Guids As List(Of String) = List.ConvertAll(Function(i) i.Guid)
    If IsInsertNone Then
      Texts.Insert(0, SytarelMain.oAgora.Translate("@NONE"))
      Guids.Insert(0, "")
    End If
    LookupDataFill(Detail, Texts, Guids, SelectedGuid)
    End Sub


End Class

' Stores, reads, deletes and backs up note records held in a single table, using ADO recordsets on
' the connection supplied by the base class. All reads go through three private helpers. Each
' helper opens a client-side keyset recordset, turns rows into items with ReadHelper, closes the
' recordset in Finally and returns Nothing on any failure. Insert, update and delete each run
' inside a transaction on the shared connection, write the system last-update record and a
' synchronisation record, and only then commit. Any failure jumps to a label that rolls back and
' returns False. Persist and Restore move the whole table to and from XML; Restore inserts items
' in batch mode and writes the system records once at the end.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports ADODB
Imports Agora.Needle

Public Class DatabaseHandlerNotes
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    Public Sub New( _
        ByVal ConnectionIndex As Integer _
    )
        ' Passes the connection index and this table's base name to the base class, which supplies
        ' the connection and table names used below.
        MyBase.New(ConnectionIndex, "lasAG_GvbmNotes")
    End Sub

    '
    ' Read
    '

    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmNoteItem
        ' Text columns are trimmed at the end. The note text blob is decoded to a string and
        ' trimmed, and each literal {CrLf} becomes a real line break, so "a{CrLf}b  " reads back
        ' as "a", a line break, then "b".
        Dim Item As New VbmNoteItem

        Item.Guid = CStr(rs.Fields("Guid").Value).TrimEnd()
        Item.FileGuid = CStr(rs.Fields("FileGuid").Value).TrimEnd()
        Item.NoteDate = CDate(rs.Fields("NoteDate").Value)
        Item.NoteText = oNeedle.SqlHandlerMiscellaneous.ReadBlobToString(rs.Fields("NoteText").Value).TrimEnd().Replace("{CrLf}", vbCrLf)
        Return Item
    End Function

    Private Function GetResultSingle( _
        ByVal SqlCommand As String _
    ) As VbmNoteItem
        Dim rs As ADODB.Recordset = Nothing

        Try
            ' Every recordset opened in this class first selects the connection's product code
            ' this way.
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' Only the first row is read. Both "no match" and a failure return Nothing, so callers
            ' cannot tell the two apart.
            If rs.EOF Then
                Return Nothing
            End If
            Return ReadHelper(rs)
        Catch ex As Exception
            oAgora.Debug.Warning( _
                "Failed to read records from table " & Me.TableName, _
                ex.Message _
            )
            Return Nothing
        Finally
            ' Runs on every path, including the early Return statements, so the recordset is
            ' always wrapped up.
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Private Function GetResultList( _
        ByVal SqlCommand As String _
    ) As List(Of VbmNoteItem)
        Dim ListItem As New List(Of VbmNoteItem)
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' An empty result gives an empty list, not Nothing.
            While Not rs.EOF
                ListItem.Add(ReadHelper(rs))
                rs.MoveNext()
            End While
            Return ListItem
        Catch ex As Exception
            oAgora.Debug.Warning( _
                "Failed to read records from table " & Me.TableName, _
                ex.Message _
            )
            ' On failure the caller gets Nothing rather than an empty or partial list.
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Private Function GetResultSortedList( _
        ByVal SqlCommand As String _
    ) As SortedList(Of String, VbmNoteItem)
        Dim SortedListItem As New SortedList(Of String, VbmNoteItem)
        Dim rs As ADODB.Recordset = Nothing

        Try
            Dim Item As VbmNoteItem

            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            While Not rs.EOF
                Item = ReadHelper(rs)
                ' Keys are Guids, so the list is ordered by Guid. A duplicate Guid makes Add
                ' throw, and the whole result becomes Nothing.
                SortedListItem.Add(Item.Guid, Item)
                rs.MoveNext()
            End While
            Return SortedListItem
        Catch ex As Exception
            oAgora.Debug.Warning( _
                "Failed to read records from table " & Me.TableName, _
                ex.Message _
            )
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    '
    ' API
    '

    '
    ' CrUD
    '

    Public Function [Add]( _
        ByVal Item As VbmNoteItem _
    ) As Boolean
        ' Calls the insert with batch mode off, so the system update and synchronisation records
        ' are written for this single item.
        Return DatabaseInsert(Item)
    End Function

    Private Function DatabaseInsert( _
        ByVal Item As VbmNoteItem, _
        Optional ByVal IsBatchMode As Boolean = False _
    ) As Boolean
        ' The transaction starts before the Try, so every later failure path can reach the
        ' rollback at LBL_ERROR.
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            ' Generate a GUID if none was submitted
            If Item.Guid = "" Then
                ' An empty Guid is replaced by a serialised form of the connection's current
                ' date-time, and that Guid is used for the blob lookup below.
                Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime())
            End If

            Dim stmt As New SqlHandlerInsert(Me.TableName)

            ' Values are added without column names, in the order Guid, FileGuid, NoteDate, and a
            ' placeholder for NoteText.
            stmt.AddValue(Item.Guid, False)
            stmt.AddValue(Item.FileGuid, False)
            stmt.AddValue(Item.NoteDate, False)
            stmt.AddValue("0", True) ' NoteText

            Dim Result As Boolean = stmt.Execute(Connection.Object, Connection.FentenoProductCode)
            If Not Result Then
                ' The label sits after Return True, so it is reached only through these jumps.
                GoTo LBL_ERROR
            End If

            ' BEGIN CUT-AND-PASTE
            ' We update the blob later since we cannot do a direct insert (note the "0"
            ' in the statement above).  This is because we are using a blob whose length
            ' is stored in bytes and ADO uses a "binary" field when it appends to the blob.
            ' Could therefore have used a CHAR(1) field with a "CAST(x AS type)" to get
            ' the string in the blob.
            Dim SqlCommand As String = "SELECT * FROM " & Me.TableName & " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"
            ' The row is found again by its Guid, with quotes doubled, inside the same
            ' transaction. If the blob write fails, the rollback also undoes the insert.
            Dim rs As ADODB.Recordset = Nothing
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                oNeedle.SqlHandlerMiscellaneous.WriteStringToBlob(Item.NoteText, rs.Fields("NoteText").Value)
                rs.Update()
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Unable to update record", Me.TableName, ex.Message)
                GoTo LBL_ERROR
            End Try
            ' END CUT-AND-PASTE

            ' Write system data
            If Not IsBatchMode Then
                ' Write changed record
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Notes) Then
                    GoTo LBL_ERROR
                End If
                If Not Connection.WriteSynchronisationRecord() Then
                    GoTo LBL_ERROR
                End If
            End If

            ' Commits only after the row, the blob and, outside batch mode, both system records
            ' have all been written.
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo LBL_ERROR
        End Try

        Return True

' The shared failure exit for every step above rolls back the whole transaction and returns False.
LBL_ERROR:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function [Delete]( _
        ByVal Item As VbmNoteItem _
    ) As Boolean
        ' Removes one note by its Guid and records the change in the system and synchronisation
        ' records.
        Return DatabaseDelete(Item)
    End Function

    Private Function DatabaseDelete( _
        ByVal Item As VbmNoteItem _
    ) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim stmt As New SqlHandlerDelete(Me.TableName)

            ' Only the Guid is matched, so the other fields of Item play no part in which row is
            ' deleted.
            stmt.AddWhereValue("Guid", Item.Guid, "=")

            Dim Result As Boolean = stmt.Execute(Connection.Object, Connection.FentenoProductCode)
            If Not Result Then
                GoTo LBL_ERROR
            End If

            ' Write changed record
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Notes) Then
                GoTo LBL_ERROR
            End If
            If Not Connection.WriteSynchronisationRecord() Then
                GoTo LBL_ERROR
            End If

            oAgora.Fenteno.ConnectionCommit(Connection.Object)

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo LBL_ERROR
        End Try

        Return True

LBL_ERROR:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Update( _
        ByVal Item As VbmNoteItem _
    ) As Boolean

        Return DatabaseUpdate(Item)
    End Function

    Private Function DatabaseUpdate( _
        ByVal Item As VbmNoteItem _
    ) As Boolean
        Dim SqlCommand As String

        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            ' The Guid itself is never changed. Only FileGuid, NoteDate and the NoteText blob are
            ' rewritten on the matching row.
            SqlCommand = _
                "SELECT * " & _
                "FROM " & Me.TableName & _
                " WHERE Guid='" & Replace(Item.Guid, "'", "''") & "'"
            Dim rs As ADODB.Recordset = Nothing
            ' If no row matches, writing to the fields of an empty recordset raises an error. The
            ' inner Catch turns that into a rollback and a False result.
            Try
                oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                rs.Fields("FileGuid").Value = oAgora.Fenteno.ValueForRecordSet(Item.FileGuid)
                rs.Fields("NoteDate").Value = oAgora.Fenteno.ValueForRecordSet(Item.NoteDate)
                oNeedle.SqlHandlerMiscellaneous.WriteStringToBlob(Item.NoteText, rs.Fields("NoteText").Value)
                rs.Update()
                oAgora.Fenteno.RecordSetWrapup(rs)
            Catch ex As Exception
                oAgora.Fenteno.RecordSetWrapup(rs)
                oAgora.Debug.Warning("Unable to update record", Me.TableName, ex.Message)
                GoTo LBL_ERROR
            End Try

            ' Write changed record
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Notes) Then
                GoTo LBL_ERROR
            End If
            If Not Connection.WriteSynchronisationRecord() Then
                GoTo LBL_ERROR
            End If

            oAgora.Fenteno.ConnectionCommit(Connection.Object)

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo LBL_ERROR
        End Try

        Return True

LBL_ERROR:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function FindByGuid( _
        ByVal Guid As String _
    ) As VbmNoteItem
        Return Me.GetResultSingle("SELECT * FROM " & Me.TableName & " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' Searches the given in-memory list, not the table. It returns the first matching index, or
    ''' -1; for Guids "a","b","b" and "b" it returns 1.
    ''' </summary>
    Public Function FindIndexByGuid( _
        ByVal Item As List(Of VbmNoteItem), _
        ByVal Guid As String _
    ) As Integer
        For Index As Integer = 0 To Item.Count - 1
            If Item(Index).Guid = Guid Then
                Return Index
            End If
        Next

        Return -1
    End Function

    '
    ' Write Data To/From An XML File
    '

    Public Function Persist( _
        ByVal Writer As System.Xml.XmlTextWriter, _
        ByVal WorkingFolder As String _
    ) As Boolean Implements IBackupAndRestoreable.Persist
        ' Get the list of items we are to persist
        Dim ListItem As List(Of VbmNoteItem) = Me.GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY Guid")

        ' Writes an element named after the table, with a Count attribute, then one Item element
        ' per row in Guid order. Restore reads the count as attribute 0, so Count must stay the
        ' first attribute written.
        Writer.WriteStartElement(TableNameBase)
        Writer.WriteAttributeString("Count", ListItem.Count.ToString)
        For Index = 0 To ListItem.Count - 1
            Writer.WriteStartElement("Item")
            ListItem(Index).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Return True
    End Function

    '
    ' Restore from an XML File
    '
    Public Function Restore( _
        ByVal Reader As XmlTextReader, _
        ByVal BackupVersion As Integer, _
        ByVal WorkingFolder As String _
    ) As Boolean Implements IBackupAndRestoreable.Restore
        ' Initiliase variables
        Dim Count As Integer        ' Number of items to process
        Dim Counter As Integer      ' Item being processed
        Dim StatusBar As GenericStatusBarDataItem = Nothing
        Dim StatusBarMessage As String = Nothing
        Dim Item As VbmNoteItem     ' A record

        ' Reads the first attribute of the current element as the item count written by Persist. A
        ' zero count returns True at once, without reading further or writing system records.
        Count = CInt(Reader.GetAttribute(0))
        If Count = 0 Then
            Return True
        End If

        ' Skate over the StartElement: TABLE.TableNameBase
        Reader.Read()
        ' Skate over the StartElement: TABLE.TableNameBase.ITEM
        Reader.Read()
        ' Each pass consumes exactly one Item element, so the count must match the number of Item
        ' elements in the file.
        For ThisItem = 0 To Count - 1
            If StatusBar Is Nothing Then
                ' The status bar item is fetched on the first pass, and its original text is kept
                ' so the progress suffix can be replaced rather than appended.
                StatusBar = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                StatusBarMessage = StatusBar.Text
            End If
            Counter += 1
            ' The status text is refreshed on every 15th item. With 120 items, item 15 shows the
            ' saved text followed by " ( 15/120)", the counter padded to the width of the total.
            If (Counter Mod 15) = 0 Then
                StatusBar.Text = StatusBarMessage & " (" & Counter.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If
            Reader.ReadStartElement("Item")

            Item = New VbmNoteItem
            Item.Restore(Reader, BackupVersion, WorkingFolder)

            ' Each item commits or rolls back in its own transaction. An item that fails ends the
            ' restore with a failure result.
            If Not DatabaseInsert(Item, True) Then
                ' Items inserted before the failure stay committed, because each insert commits
                ' its own transaction.
                Return False
            End If

            ' Skate over the EndElement: TABLE.TableNameBase.ITEM
            Reader.ReadEndElement()
        Next
        ' We cannot move to the top EndElement - caller handles that

        ' Write system data
        If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Notes) Then
            GoTo LBL_ERROR
        End If
        If Not Connection.WriteSynchronisationRecord() Then
            GoTo LBL_ERROR
        End If

        Return True

LBL_ERROR:
        ' Reached only when one of the two system writes after the loop fails.
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            ' Uses the same table base name that Persist writes as the element name.
            Return TableNameBase
        End Get
    End Property

#Region "Custom SQL Handler"

    Public Function FindListByFileGuid( _
        ByVal FileGuid As String _
    ) As List(Of VbmNoteItem)
        ' Returns the notes linked to one file, ordered by Guid. The result is an empty list when
        ' none exist and Nothing on failure.
        Return Me.GetResultList("SELECT * FROM " & Me.TableName & " WHERE FileGuid='" & Replace(FileGuid, "'", "''") & "' ORDER BY Guid")
    End Function

    Public Function DeleteByFileGuid( _
        ByVal FileGuid As String _
    ) As Boolean
        ' Deletes every note for the file in one statement. Unlike Delete, it writes no system
        ' update or synchronisation record.
        Dim SqlStatement As String = "DELETE FROM " & Me.TableName & " WHERE FileGuid=" & oAgora.Fenteno.ValueFormatForSql(FileGuid, False)

        Try
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, SqlStatement, False) Then
                GoTo LBL_ERROR
            End If
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning( _
                "Failed to delete notes", _
                ex.Message, _
                SqlStatement, _
                FileGuid _
            )
            GoTo LBL_ERROR
        End Try

        Return True

LBL_ERROR:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function UpgradeSchemaFrom2To3ForData() As Boolean
        ' If we are restoring, then let the restore sort out locking issues and so on
        If Connection.IsRestoreInProgress Then Return True

        Dim SqlCommand As String
        Dim rs As ADODB.Recordset = Nothing
        Dim NoteText As String = ""

        SqlCommand = _
            "SELECT Guid, FileGuid, NoteText " & _
            "FROM " & Me.TableName & " " & _
            "ORDER BY Guid, FileGuid, NoteDate"
        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)

            ' The recordset stays open and updatable while every row is rewritten in place. No
            ' transaction is started here, so each row's update stands on its own.
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
            While Not rs.EOF
                ' Reads the stored blob bytes as ASCII text and writes them back through the blob
                ' writer that ReadHelper's reader expects. For example, bytes 72 and 105 become
                ' "Hi". Any byte above 127 becomes a question mark.
                NoteText = (New System.Text.ASCIIEncoding).GetString(rs.Fields("NoteText").Value)
                oNeedle.SqlHandlerMiscellaneous.WriteStringToBlob(NoteText, rs.Fields("NoteText").Value)
                rs.Update()
                rs.MoveNext()
            End While

            oAgora.Fenteno.RecordSetWrapup(rs)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(rs)
            oAgora.Debug.Warning( _
                "Failed to update records from table " & Me.TableName, _
                ex.Message _
            )
            ' A failure part way through leaves rows already rewritten as they are, and skips the
            ' system update write.
            Return False
        End Try

        ' Need to update lastchanged date so backups are aware that a change was made to the database.
        If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Notes) Then
            Return False
        End If

        Return True
    End Function

#End Region

End Class

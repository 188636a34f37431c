' Keeps the budget setup files of one connection in a single table, each row being a name and an
' optional binary image. Reads open a client-side recordset and turn each row into a
' VbmBudgetSetupFile. Add, Delete and Update each run in their own transaction, and each one ends
' by writing a last-update mark for budget setup files to the system table before committing.
' Persist writes every row to XML. Restore reads the rows back and inserts them in batch mode,
' then writes the system-table mark once after the last row.
Imports Agora.Needle
Imports Agora.Needle.Lookup

Partial Public Class DatabaseHandlerBudgetSetupFile
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region "Constructor"

    ''' <summary>
    ''' Hands the connection index and the table name to the base handler, which supplies
    ''' Connection, TableName and TableNameBase used throughout.
    ''' </summary>
    Public Sub New(ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmSetupFile")

    End Sub

#End Region

#Region "Result Reader Helper"

    ''' <summary>
    ''' Maps the current row of an open recordset to a new item and does not move the cursor.
    ''' Trailing blanks are cut from the name, so "Budget   " becomes "Budget". A null FileImage
    ''' leaves the property at its default instead of failing the cast.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetSetupFile
        Dim Item As New VbmBudgetSetupFile()

        Item.Name = CStr(rs.Fields("Name").Value).TrimEnd

        If (Not (rs.Fields("FileImage").Value Is DBNull.Value)) Then
            Item.FileImage = CType(rs.Fields("FileImage").Value, Byte())
        End If

        Return Item
    End Function

#End Region

#Region "SQL Command Result Handlers"

    ''' <summary>
    ''' Returns only the first row that the command yields. It returns Nothing both when there are
    ''' no rows and when any step throws, so callers cannot tell "not found" from "failed".
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetSetupFile
        Dim rs As ADODB.Recordset = Nothing
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            ' EOF straight after opening means the query matched no row.
            If rs.EOF Then
                Return Nothing
            End If
            Return ReadHelper(rs)
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            ' Runs on every path, including the early Return Nothing, so the recordset is always
            ' released.
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Reads every row in cursor order. No rows gives an empty list, but an error gives Nothing,
    ''' which callers that use Count or ConvertAll do not check.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetSetupFile)
        Dim List As New List(Of VbmBudgetSetupFile)
        Dim rs As ADODB.Recordset = Nothing
        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, True)
            While Not rs.EOF
                List.Add(ReadHelper(rs))
                rs.MoveNext()
            End While
            Return List
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

#End Region

#Region "Insert, Update, Delete, Find and Lookup"

    Public Function Add(ByVal Item As VbmBudgetSetupFile) As Boolean
        Return DatabaseInsert(Item)
    End Function
    ''' <summary>
    ''' Writes the row in two steps inside one transaction, and any failure jumps to the rollback.
    ''' IsBatchMode skips the system-table mark so Restore can insert many rows and write the mark
    ''' once.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmBudgetSetupFile _
                                    , Optional ByVal IsBatchMode As Boolean = False) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            'Create a temp record, read it back using locks, and update it

            'Add a temp record..
            Dim insert As New SqlHandlerInsert(TableName)
            insert.AddValue(Item.Name, False)
            ' The second column gets the placeholder "0" here, and the real image is written
            ' through the recordset below.
            insert.AddValue("0", True)
            If Not insert.Execute(Connection.Object, Connection.FentenoProductCode) Then
                SytarelMain.oAgora.Debug.Warning("Unable to insert temp record", TableName, Item.Name)
                GoTo aborted
            End If

            'Read back the temp record, lock it and update record ..
            Dim stmt As String = "SELECT * FROM " & TableName & " WHERE Name='" & Replace(Item.Name, "'", "''") & "'"
            Dim rs As ADODB.Recordset = Nothing
            Try
                SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                ' The last argument differs from the read helpers (False here, True there), so
                ' this recordset is opened for writing back.
                SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, stmt, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                ' The image goes in through the recordset field rather than the insert statement;
                ' rs.Update saves it to the row found by name.
                rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
                rs.Update()
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
            Catch exx As Exception
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
                SytarelMain.oAgora.Debug.Warning("Unable to update record", TableName, Item.Name, "", exx.Message)
                GoTo aborted
            End Try
            'DEBUG
            Try
                ' Any error while writing the debug copy is swallowed, so debug output can never
                ' abort the insert.
                If SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode Then
                    SytarelMain.oNeedle.ByteArrayToFile(Item.FileImage, "C:\Temp\" & Item.Name & " debug.txt")
                End If
            Catch ex As Exception
            End Try

            'Final update to the SystemTable
            If Not IsBatchMode Then
                ' A failed system-table write counts as a failed insert and rolls the row back.
                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetSetupFile) Then
                    GoTo aborted
                End If
            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo aborted
        End Try

' Shared exit for every failure in the method: the transaction is rolled back and False returned.
aborted:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Delete(ByVal Item As VbmBudgetSetupFile) As Boolean
        Return DatabaseDelete(Item)
    End Function
    ''' <summary>
    ''' Deletes by name only, so every row with that name is removed. Zero matching rows is not
    ''' treated as an error by this code.
    ''' </summary>
    Private Function DatabaseDelete(ByVal Item As VbmBudgetSetupFile) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try

            Dim deleteHandler As New SqlHandlerDelete(TableName)
            deleteHandler.AddWhereValue("Name", Item.Name, "=")
            ' The system-table mark is written after the delete and inside the same transaction,
            ' so both are committed together or rolled back together.
            If Not deleteHandler.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo aborted

            'Final update to the SystemTable
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetSetupFile) Then GoTo aborted

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo aborted
        End Try

aborted:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public Function Update(ByVal Item As VbmBudgetSetupFile) As Boolean
        Return DatabaseUpdate(Item)
    End Function
    ''' <summary>
    ''' Changes only FileImage. The name is the lookup key, and a record cannot be renamed through
    ''' this method.
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Item As VbmBudgetSetupFile) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try

            'Read the record, lock it and update record ..
            Dim stmt As String = "SELECT * FROM " & TableName & " WHERE Name='" & Replace(Item.Name, "'", "''") & "'"
            Dim rs As ADODB.Recordset = Nothing
            Try
                SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
                SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, stmt, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                ' If no row has this name, the recordset is at EOF, so the field access raises
                ' inside the inner Try and the whole transaction is rolled back.
                rs.Fields("FileImage").Value = SytarelMain.oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
                rs.Update()
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
            Catch exx As Exception
                SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
                SytarelMain.oAgora.Debug.Warning("Unable to update record", TableName, exx.Message)
                GoTo aborted
            End Try

            'Final update to the SystemTable
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetSetupFile) Then GoTo aborted

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

            Return True

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo aborted
        End Try

aborted:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

#End Region

#Region "Backup and Restore"

    ''' <summary>
    ''' Writes one parent element named after the table, with a Count attribute, then one Item
    ''' element per row in name order. Each item writes its own content.
    ''' </summary>
    Public Function Persist(ByVal Writer As Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Dim Listing As List(Of VbmBudgetSetupFile) = GetResultList("SELECT * FROM " & TableName & " ORDER BY Name")

        'Write the parent..
        Writer.WriteStartElement(TableNameBase)
        ' Restore reads this value back as the parent's first attribute, so it must stay the first
        ' attribute written.
        Writer.WriteAttributeString("Count", Listing.Count.ToString)

        'Write all of the details..
        For i As Integer = 0 To Listing.Count - 1
            Writer.WriteStartElement("Item")
            Listing(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Expects the reader to be positioned on the parent element written by Persist. It inserts
    ''' each item with DatabaseInsert in batch mode, stops at the first failed insert, and writes
    ''' the system-table mark once at the end.
    ''' </summary>
    Public Function Restore(ByVal Reader As Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Dim i As Integer
        ' Attribute index 0 is the Count attribute that Persist writes first.
        Dim Count As Integer = CInt(Reader.GetAttribute(0))

        Dim StatusItem As GenericStatusBarDataItem = Nothing
        Dim StatusText As String = ""
        Dim Item As VbmBudgetSetupFile = Nothing

        ' With no items, it returns at once, leaving the reader on the parent and skipping the
        ' system-table mark.
        If Count = 0 Then Return True

        'Skip past the /Count and Parent element..
        Reader.Read()
        ' Two reads move past the parent element to the first Item child.
        Reader.Read()

        If StatusItem Is Nothing Then
            StatusItem = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
            StatusText = StatusItem.Text
        End If

        'Start at the first child ..
        For CountLoop As Integer = 0 To Count - 1

            i += 1
            ' Refreshes the status text every 15 rows. With Count = 120, row 15 shows " (
            ' 15/120)", because i is padded to the width of Count (three characters).
            If i Mod 15 = 0 Then
                StatusItem.Text = StatusText & " (" & i.ToString.PadLeft(Count.ToString.Length) & "/" & Count.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If

            'Element..
            Reader.ReadStartElement("Item")

            'Create a database row from the XML element..
            Item = New VbmBudgetSetupFile()
            ' The item reads its own content between the Item start and end tags, which
            ' ReadStartElement and ReadEndElement consume around it.
            Item.Restore(Reader, BackupVersion, WorkingFolder)

            'Insert the record.. Pass the batch flag as true so that the update is not written ..
            If Not DatabaseInsert(Item, True) Then Return False

            'Go to next row..
            Reader.ReadEndElement()

        Next

        'Final update to the SystemTable
        If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetSetupFile) Then
            Return True
        End If

        'Error ..
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

#End Region

#Region "Find and Lookup"

    ''' <summary>
    ''' Quotes in the name are doubled so the name stays inside the SQL literal. If the name has
    ''' several rows, only the first one is returned.
    ''' </summary>
    Public Function FindByName(ByVal Name As String) As VbmBudgetSetupFile
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Name='" & Replace(Name, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' Returns rows in no set order; Persist adds ORDER BY Name when it needs a stable order.
    ''' </summary>
    Public Function FindList() As List(Of VbmBudgetSetupFile)
        Return GetResultList("SELECT * FROM " & TableName)
    End Function

    ''' <summary>
    ''' Shows a modal pick list of file names and returns the chosen name. It returns "" when there
    ''' is no data, when the dialog is cancelled, or when any exception is thrown, because the empty
    ''' Catch swallows all errors.
    ''' </summary>
    Public Function Lookup(ByVal SelectedName As String) As String
        Try

            Dim Data As DetailBasic = Nothing
            ' Data starts as Nothing and is set through the ByRef parameter before its properties
            ' are used below.
            GetLookupData(Data, SelectedName)

            Data.Text = SytarelMain.oAgora.Translate("@TRANSFER_FILE")
            Data.ColumnHeader(0).Text = SytarelMain.oAgora.Translate("@NAME")

            ' With no rows, a message is shown instead of an empty dialog.
            If Data.Item.Length = 0 Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@NO_DATA_FOUND"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
                Return ""
            End If

            Using lookupForm As New LookupBasic(Data)
                lookupForm.ShowDialog()
                If Not lookupForm.IsResultValid Then Return ""
                ' IsResultValid is checked first, so SelectedItems(0) is read only after a valid
                ' choice.
                Return lookupForm.lvItem.SelectedItems(0).Text
            End Using

        Catch
        End Try
        ' Reached only when an exception is swallowed by the empty Catch.
        Return ""
    End Function

#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: the transfer (setup) files, tagged with their names.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal SelectedName As String)
        ' The same name list is passed twice, so each row shows its name and also carries that
        ' name as its value.
        Dim Names As List(Of String) = FindList().ConvertAll(Function(i) i.Name)
        LookupDataFill(Detail, Names, Names, SelectedName)
    End Sub


End Class

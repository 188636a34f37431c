' Stores and reads name/value rows in a system table and in a system-message table, each through
' its own handler class built on a shared connection base. In the system table, one row per update
' area holds the time of that area's last change. UpdateRecordWrite stamps that time and
' UpdateRecordRead reads it back, so other code can tell whether its data has changed. The system
' handler also backs the table up to XML and restores it, and WriteSafe changes a row and its
' timestamp inside one transaction. The message handler logs "operation in progress" messages. It
' also tells other users about the oldest message and lets them cancel their own work.
Imports Agora.Needle
Imports ADODB

' database handler for the system table
Public Class DatabaseHandlerSystem
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' Fixed-width pattern with an eight-digit day part, a space and a nine-digit time part
    ''' including milliseconds. Values written in this shape sort as text in time order, and both
    ''' writing and ParseExact must use it.
    ''' </summary>
    Private Const _DateFormat As String = "yyyyMMdd HHmmssfff"
    Private Const _SystemTableLastUpdateName As String = "LastUpdateSystem"


#Region "declares"
    Private _CultureAustralian As System.Globalization.CultureInfo
    ''' <summary>
    ''' Maps a row name to the database time of its last check. UpdateRecordReadHelper uses it to
    ''' skip a query when the database clock has not moved since then.
    ''' </summary>
    Private _UpdateRecordLastUpdateHash As Hashtable 'contains a hashtable with the LastUpdate dates per Name

#End Region
#Region "public properties"

    Public Shared ReadOnly Property DateFormat() As String
        Get
            Return _DateFormat
        End Get
    End Property

    ''' <summary>
    ''' The parse is exact, so a string that differs from the pattern in any way throws instead of
    ''' returning a date.
    ''' </summary>
    Public Function ConvertStringToDate(ByVal Value As String, Optional ByVal DateFormat As String = _DateFormat) As Date
        Return DateTime.ParseExact(Value, DateFormat, _CultureAustralian)
    End Function

#End Region
#Region "constructors"
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmSystem")
        _UpdateRecordLastUpdateHash = New Hashtable
        _CultureAustralian = New System.Globalization.CultureInfo("en-AU")

        ' When the product lookup fails, the table is not checked or seeded.
        If Not SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode) Then Exit Sub

        Dim List As List(Of VbmSystemItem) = GetResultList("SELECT * FROM " & TableName & " ORDER BY Name")
        If List Is Nothing Then Exit Sub

        ' An empty table is seeded with a SchemaVersion row and a LastUpdateSystem timestamp row.
        ' A Nothing result from a failed read skips this step, so the seed rows are not written
        ' over a table that could not be read.
        If List.Count = 0 Then
            'initialize system data
            Dim SqlCommand As String = "INSERT INTO " & TableName & " VALUES('SchemaVersion','" & (3).ToString & " ')"

            If Not SytarelMain.oAgora.Fenteno.ConnectionExecute(Connection.Object, SqlCommand, False) Then
                SytarelMain.oAgora.Debug.Warning("Failed to create system data")
                Exit Sub
            End If

            UpdateRecordInsertDate(_SystemTableLastUpdateName)
        End If
    End Sub
#End Region


#Region "Reading"
    ''' <summary>
    ''' Trailing padding is trimmed from both columns, so names and values compare the same whatever
    ''' the column width.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As Recordset) As VbmSystemItem
        Dim bNew As New VbmSystemItem

        bNew.Name = CType(rs.Fields("Name").Value, String).TrimEnd()
        bNew.Value = CType(rs.Fields("Data").Value, String).TrimEnd()

        ReadHelper = bNew
    End Function

    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmSystemItem
        Dim rs As Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            ' The client-side keyset cursor gets the whole result to the client before the reader
            ' walks it.
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

            ' No matching row gives Nothing, the same result a read error gives.
            If rs.EOF Then Return Nothing

            Return ReadHelper(rs)
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            ' Runs on every path, including the early EOF return and the error path, so the
            ' recordset is always wrapped up.
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmSystemItem)
        Dim List As New List(Of VbmSystemItem)

        Dim rs As Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

            Do While Not rs.EOF
                List.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop

            Return List
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            ' On any error the partial list is dropped and Nothing is returned, which is how the
            ' constructor detects a failed read.
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

#End Region
#Region "formatting"
    Private Function UpdateRecordReadSystem(ByRef LastUpdated As Date) As Boolean
        Return UpdateRecordReadHelper(LastUpdated, ConvertSytarelSystemTableLastUpdateStyleToString(SytarelSystemTableLastUpdateStyle.System))
    End Function

    Private Function UpdateRecordInsertDate(ByVal NameColumnName As String) As Boolean
        With New SqlHandlerInsert(TableName)
            .AddValue(NameColumnName, False)
            ' Uses the database clock, not the local clock, so timestamps from different machines
            ' compare on one time base.
            .AddValue(Connection.GetDateTime.ToString(DateFormat), False)
            Return .Execute(Connection.Object, Connection.FentenoProductCode)
        End With
    End Function

    Private Function UpdateRecordUpdate(ByVal NameColumnName As String) As Boolean
        With New SqlHandlerUpdate(TableName)
            .AddUpdateValue("Data", Connection.GetDateTime.ToString(DateFormat))
            .AddWhereValue("Name", NameColumnName)
            Return .Execute(Connection.Object, Connection.FentenoProductCode)
        End With
    End Function

    ''' <summary>
    ''' write an update to a specific table
    ''' </summary>
    Public Function UpdateRecordWrite(ByVal Style As SytarelSystemTableLastUpdateStyle) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
        Dim NameColumnName As String = ConvertSytarelSystemTableLastUpdateStyleToString(Style)

        ' Works as an upsert. An existing row has its timestamp changed, and a missing row is
        ' inserted, so each name keeps at most one row through this path.
        If Exists(NameColumnName) Then
            Return UpdateRecordUpdate(NameColumnName)
        Else
            Return UpdateRecordInsertDate(NameColumnName)
        End If
    End Function

    ''' <summary>
    ''' read the update from a specific table
    ''' </summary>
    Public Function UpdateRecordRead(ByVal Style As SytarelSystemTableLastUpdateStyle, ByRef LastUpdated As Date) As Boolean
        Return UpdateRecordReadHelper(LastUpdated, ConvertSytarelSystemTableLastUpdateStyleToString(Style))
    End Function

    ''' <summary>
    ''' These strings are the stored row names, so renaming one cuts it off from existing rows. Some
    ''' names do not match their enum member, for example BudgetSetupFile maps to
    ''' "LastUpdateSetupFile". Any unlisted style maps to an empty name.
    ''' </summary>
    Public Function ConvertSytarelSystemTableLastUpdateStyleToString(ByVal Style As SytarelSystemTableLastUpdateStyle) As String
        Select Case Style
            Case SytarelSystemTableLastUpdateStyle.Budget
                Return "LastUpdateBudget"
            Case SytarelSystemTableLastUpdateStyle.BudgetFile
                Return "LastUpdateBudgetFile"
            Case SytarelSystemTableLastUpdateStyle.BudgetGroup
                Return "LastUpdateBudgetGroup"
            Case SytarelSystemTableLastUpdateStyle.BudgetSetupFile
                Return "LastUpdateSetupFile"
            Case SytarelSystemTableLastUpdateStyle.BudgetTable
                Return "LastUpdateBudgetTable"
            Case SytarelSystemTableLastUpdateStyle.BudgetUser
                Return "LastUpdateBudgetUser"
            Case SytarelSystemTableLastUpdateStyle.BudgetWorkbook
                Return "LastUpdateWorkbook"
            Case SytarelSystemTableLastUpdateStyle.BudgetWorksheet
                Return "LastUpdateWorksheet"
            Case SytarelSystemTableLastUpdateStyle.Contact
                Return "LastUpdateContact"
            Case SytarelSystemTableLastUpdateStyle.Profile
                Return "LastUpdateProfile"
            Case SytarelSystemTableLastUpdateStyle.ProfileExtend
                Return "LastUpdateProfileExtend"
            Case SytarelSystemTableLastUpdateStyle.Status
                Return "LastUpdateStatus"
            Case SytarelSystemTableLastUpdateStyle.System
                Return _SystemTableLastUpdateName
            Case SytarelSystemTableLastUpdateStyle.User
                Return "LastUpdateUser"
            Case SytarelSystemTableLastUpdateStyle.Notes
                Return "LastUpdateNotes"
            Case SytarelSystemTableLastUpdateStyle.UserDefinedField
                Return "LastUpdateUserDefinedField"
            Case SytarelSystemTableLastUpdateStyle.StoredFile
                Return "LastUpdateStoredFile"
            Case SytarelSystemTableLastUpdateStyle.Template
                Return "LastUpdateTemplate"
            Case Else
                Return ""
        End Select
    End Function

    Private Function UpdateRecordReadHelper(ByRef LastUpdated As Date, ByVal NameColumnName As String) As Boolean
        ' The current database time serves as the check marker for this read.
        Dim DateToReturn As Date = SytarelMain.oAgora.Fenteno.GetDateTime(SytarelMain.ConnectionObject(ConnectionIndex))

        ' A missing key converts to the default Date, which matches "Is = Nothing". The name is
        ' then recorded and the query runs. If the cached marker equals the current database time,
        ' the method returns False at once without querying, so LastUpdated stays unchanged.
        Select Case CDate(_UpdateRecordLastUpdateHash.Item(NameColumnName))
            Case Is = Nothing
                _UpdateRecordLastUpdateHash.Add(NameColumnName, DateToReturn)
            Case DateToReturn
                Return False
        End Select

        With New SqlHandlerSelect(TableName)
            .AddSelectColumnName("Data")
            ' Selects only the Data column, so GetValue(0) below reads the stored timestamp
            ' string.
            .AddWhereValue("Name", NameColumnName, False)
            If .Execute(Connection.Object, Connection.FentenoProductCode) Then

                While Not .EOF
                    Try
                        ' The padding characters are trimmed before the exact parse. Only the
                        ' first row is used. On success the marker is stored and True returned,
                        ' and a parse failure returns False with the marker left as before.
                        LastUpdated = DateTime.ParseExact(CType(.GetValue(0), String).TrimEnd(CChar(vACHAR_TRIMCHARS)), _DateFormat, _CultureAustralian)
                        .Finish()
                        _UpdateRecordLastUpdateHash.Item(NameColumnName) = DateToReturn
                        Return True
                    Catch ex As Exception
                        .Finish()
                        Return False
                    End Try
                End While
            End If
        End With

        ' Also reached when the select fails or returns no rows. In that case a first-time name
        ' stays cached with this call's time.
        Return False
    End Function

#End Region
#Region "backup"
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        ' Rows come out ordered by Name, so backups of the same data list rows in the same order.
        Dim List As List(Of VbmSystemItem) = GetResultList("SELECT * FROM " & TableName & " ORDER BY Name")

        Writer.WriteStartElement(TableNameBase)
        ' The count is the element's first attribute, and Restore reads it by position as
        ' GetAttribute(0).
        Writer.WriteAttributeString("Count", List.Count.ToString)

        For X As Integer = 0 To List.Count - 1
            Writer.WriteStartElement("Item")
            ' Each row writes its own content inside its Item element.
            List.Item(X).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement() 'Item
        Next

        Writer.WriteEndElement()

        Return Nothing
    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim lCount As Integer
        Dim lRecords As Integer
        Dim StatusBarItem As GenericStatusBarDataItem = Nothing
        Dim sBarText As String = ""

        Dim Item As VbmSystemItem = Nothing

        ' Expects the reader to sit on the table element that Persist wrote, with Count as its
        ' first attribute.
        lCount = CInt(Reader.GetAttribute(0))

        ' An empty backup returns before the reader is moved, so the reader stays on the table
        ' element.
        If lCount = 0 Then Return True

        ' The two reads move past the table element to the first Item before the loop starts.
        Reader.Read()
        Reader.Read()

        For X As Integer = 0 To lCount - 1
            If StatusBarItem Is Nothing Then
                ' The status text is taken once, on the first record, and kept as the base for
                ' every progress update.
                StatusBarItem = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
                sBarText = StatusBarItem.Text
            End If

            lRecords = lRecords + 1

            ' Progress shows every 15 records, padded to the width of the total. For example, with
            ' 120 records the text at record 15 reads " ( 15/120)".
            If lRecords Mod 15 = 0 Then
                StatusBarItem.Text = sBarText & " (" & lRecords.ToString.PadLeft(lCount.ToString.Length) & "/" & lCount.ToString & ")"
                Connection.GEM.Active.frmStatus.Show()
            End If

            Reader.ReadStartElement("Item")
            Item = New VbmSystemItem
            Item.Restore(Reader, BackupVersion, WorkingFolder)
            ' Restored rows are always inserted and never updated, so any row already in the table
            ' is added to, not overwritten.
            Insert(Item)
            Reader.ReadEndElement() 'Item
        Next

        Return True
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property
#End Region
#Region "delete"
    ''' <summary>
    ''' Values are positional, in column order Name then Data.
    ''' </summary>
    Private Function Insert(ByVal Item As VbmSystemItem) As Boolean
        Dim iH As SqlHandlerInsert = New SqlHandlerInsert(Me.TableName)
        iH.AddValue(Item.Name, False)
        iH.AddValue(Item.Value, False)
        Return iH.Execute(Connection.Object, Connection.FentenoProductCode)
    End Function

    Private Function Update(ByVal Item As VbmSystemItem) As Boolean
        With New SqlHandlerUpdate(Me.TableName)
            .AddUpdateValue("Data", Item.Value)
            .AddWhereValue("Name", Item.Name)
            Return .Execute(Connection.Object, Connection.FentenoProductCode)
        End With
    End Function

    ''' <summary>
    ''' Deletes by name only; the item's value is not checked.
    ''' </summary>
    Public Function Delete(ByVal Item As VbmSystemItem) As Boolean

        Dim iH As New SqlHandlerDelete(Me.TableName)
        iH.AddWhereValue("Name", Item.Name, "=")
        Delete = iH.Execute(Connection.Object, Connection.FentenoProductCode)
    End Function

    ''' <summary>
    ''' The row change and the LastUpdateSystem stamp are committed together. If either one fails or
    ''' throws, both are rolled back, so readers of the System stamp see a new time only when a row
    ''' really changed.
    ''' </summary>
    Public Function WriteSafe(ByVal Item As VbmSystemItem) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            If Exists(Item.Name) Then
                If Not Update(Item) Then GoTo PartFail
            Else
                If Not Insert(Item) Then GoTo PartFail
            End If

            ' Advancing the System stamp is what lets UpdateRecordRead callers for the System
            ' style notice this change.
            If Not UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.System) Then GoTo PartFail

        Catch ex As System.Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo PartFail
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Return True

PartFail:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        WriteSafe = False
    End Function


    Private Function Exists(ByVal NameColumnName As String) As Boolean
        ' Single quotes are doubled so the name stays one SQL literal; "it's" becomes 'it''s'.
        Return GetResultList("SELECT * FROM " & TableName & " WHERE Name='" & Replace(NameColumnName, "'", "''") & "'").Count <> 0
    End Function

    Public Function Find(ByVal NameValue As String) As VbmSystemItem
        ' Returns the first row with this name, or Nothing when none exists or the read fails.
        Return GetResultSingle("SELECT * FROM " & TableName & " WHERE Name='" & Replace(NameValue, "'", "''") & "'")
    End Function
#End Region

End Class

' database handler for the system_message table
Public Class DatabaseHandlerSystemMessage
    Inherits DatabaseHandlerBase

    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmSystemMessage")
    End Sub

#Region "Create"
    ''' <summary>
    ''' The next Id comes from the current values of the Id column.
    ''' </summary>
    Private Function GetNextId() As Integer
        Return Connection.Database.SqlTableIntegerFieldNextGet("Id", TableName)
    End Function

    ''' <summary>
    ''' The Id is assigned to the item before the insert. After a rollback the item still carries
    ''' that Id, though no row holds it.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmSystemMessageItem) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Item.Id = GetNextId()

            With New SqlHandlerInsert(Me.TableName)
                ' Positional values in column order: Id, logged time from the database clock,
                ' style as an integer, the three message values, then the current user's name and
                ' site.
                .AddValue(Item.Id, False)
                .AddValue(Connection.GetDateTime, False)
                .AddValue(CInt(Item.Style), False)
                .AddValue(Item.MessageValue1, False)
                .AddValue(Item.MessageValue2, False)
                .AddValue(Item.MessageValue3, False)
                .AddValue(SytarelMain.User.UserName, False)
                .AddValue(SytarelMain.User.SiteId, False)
                If Not .Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo PartFail
            End With

        Catch ex As System.Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo PartFail
        End Try
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Return True

PartFail:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function
#End Region
#Region "reading"
    Private Function ReadHelper(ByVal rs As Recordset) As VbmSystemMessageItem
        Dim bNew As New VbmSystemMessageItem

        bNew.Id = CType(rs.Fields("Id").Value, Integer)
        bNew.DateLogged = CType(rs.Fields("DateLogged").Value, Date)
        bNew.Style = CType(rs.Fields("Style").Value, VbmSystemMessageStyle)
        bNew.MessageValue1 = CStr(rs.Fields("MessageValue1").Value).TrimEnd()
        bNew.MessageValue2 = CStr(rs.Fields("MessageValue2").Value).TrimEnd()
        bNew.MessageValue3 = CStr(rs.Fields("MessageValue3").Value).TrimEnd()
        bNew.UserName = CStr(rs.Fields("UserName").Value).TrimEnd()
        bNew.UserSiteId = CStr(rs.Fields("UserSiteId").Value).TrimEnd()
        ReadHelper = bNew
    End Function

    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmSystemMessageItem
        Dim rs As Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

            If rs.EOF Then Return Nothing

            Return ReadHelper(rs)
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the system handler, this returns whatever rows were read so far on error, never
    ''' Nothing, so callers read Count without a Nothing check.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmSystemMessageItem)
        Dim List As New List(Of VbmSystemMessageItem)

        Dim rs As Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)

            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

            ' Each row is read through ReadHelper and added in cursor order before the cursor
            ' moves on.
            Do While Not rs.EOF
                List.Add(ReadHelper(rs))
                rs.MoveNext()
            Loop

            Return List
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return List
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

#End Region
#Region "delete"
    Public Function Add(ByVal Item As VbmSystemMessageItem) As Boolean
        Return DatabaseInsert(Item)
    End Function

    Public Function Delete(ByVal Item As VbmSystemMessageItem) As Boolean
        Return DatabaseDelete(Item)
    End Function

    Private Function DatabaseDelete(ByVal Item As VbmSystemMessageItem) As Boolean
        With New SqlHandlerDelete(TableName)
            ' Deletes by Id, so it removes exactly the row that DatabaseInsert numbered.
            .AddWhereValue("Id", Item.Id, "=")

            If Not .Execute(Connection.Object, Connection.FentenoProductCode) Then
                Return False
            End If
        End With
        Return True
    End Function

    Public Function DeleteAll() As Boolean
        ' Removes every message row at once, with no transaction and no check on who logged the
        ' rows.
        Return SytarelMain.oAgora.Fenteno.ConnectionExecute(Connection.Object, "DELETE FROM " & Me.TableName, False)
    End Function
#End Region

    ''' <summary>
    ''' returns the style of a system message entered by another user if the user cancels, otherwise None
    ''' </summary>
    Public Function CheckForSystemMessages() As VbmSystemMessageStyle
        ' Ordering by Id makes item 0 the oldest message. Only that message is considered.
        Dim List As List(Of VbmSystemMessageItem) = GetResultList("SELECT * FROM " & TableName & " ORDER BY Id")
        Dim Item As VbmSystemMessageItem
        Dim SdlgBox As SystemMessage

        If List.Count = 0 Then Return VbmSystemMessageStyle.None

        Item = List.Item(0)

        ' A message logged by this same user at this same site is ignored, so a running operation
        ' does not block itself.
        If (Item.UserName = SytarelMain.User.UserName) And (Item.UserSiteId = SytarelMain.User.SiteId) Then Return VbmSystemMessageStyle.None

        SdlgBox = New SystemMessage(ConnectionIndex)
        ' The dialog is modal, so the caller waits here until the user closes it or cancels.
        SdlgBox.ShowDialog()
        Dim Cancelled As Boolean = SdlgBox.IsCancelled
        SdlgBox.Dispose()
        GC.Collect()

        ' Returning the message's style tells the caller which operation caused the cancel. None
        ' means carry on.
        If Cancelled Then Return Item.Style  'cancel the processing
        Return VbmSystemMessageStyle.None
    End Function

    Public Function GetMessage() As String
        Dim List As List(Of VbmSystemMessageItem) = GetResultList("SELECT * FROM " & TableName & " ORDER BY Id")
        Dim Item As VbmSystemMessageItem
        Dim MessageString As New System.Text.StringBuilder

        ' With no message the result is an empty string, not just the please-wait text.
        If List.Count = 0 Then Return ""

        Item = List.Item(0)

        ' Only the oldest message is described, and a style not listed here gets no headline line.
        Select Case Item.Style
            Case VbmSystemMessageStyle.RestoreInProgress
                MessageString.Append(SytarelMain.oAgora.Translate("@RESTORE_INPRG2") & ControlChars.CrLf)
            Case VbmSystemMessageStyle.BackupInProgress
                MessageString.Append(SytarelMain.oAgora.Translate("@BACKUP_INPRG2") & ControlChars.CrLf)
            Case VbmSystemMessageStyle.ReceiveInProgress
                MessageString.Append(SytarelMain.oAgora.Translate("@RECEIVE_INPRG2") & ControlChars.CrLf)
            Case VbmSystemMessageStyle.SchemaUpdateInProgress
                MessageString.Append(SytarelMain.oAgora.Translate("@UPGRADE_INPRG2") & ControlChars.CrLf)
            Case VbmSystemMessageStyle.BudgetRestructureInProgress
                MessageString.Append(SytarelMain.oAgora.Translate("@BUDGET_INPRG2") & ControlChars.CrLf)
        End Select

        MessageString.Append(ControlChars.CrLf)
        MessageString.Append(SytarelMain.oAgora.Translate("@USER") & " : " & Item.UserName & ControlChars.CrLf)
        ' The "F" pattern gives the full long date and long time in the current culture.
        MessageString.Append(SytarelMain.oAgora.Translate("@TIME_STARTED") & " : " & Item.DateLogged.ToString("F") & ControlChars.CrLf)
        MessageString.Append(ControlChars.CrLf)
        MessageString.Append(SytarelMain.oAgora.Translate("@PLEASE_WAIT"))
        Return MessageString.ToString()
    End Function
End Class

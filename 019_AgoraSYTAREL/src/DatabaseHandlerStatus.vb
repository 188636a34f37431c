' Manages a table of status codes: on construction it seeds three built-in codes when the table is
' empty, then offers reads, inserts, updates and deletes, a lookup dialog, lookups by name, filter
' code or Guid, a data upgrade, and XML backup and restore. Every write runs in a connection
' transaction and, outside batch mode, also updates the system table's status stamp and writes a
' synchronisation record before committing. Failures roll back and return False or Nothing rather
' than throwing. Reads go through GetResultList or GetResultSingle, both of which turn recordset
' rows into items with ReadHelper.
Imports Agora.Needle

Public Class DatabaseHandlerStatus
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region " Declarations "

    ''' <summary>
    ''' Holds the open lookup dialog so that cmdManage_Click, running while Lookup waits in
    ''' ShowDialog, can read its selection and refresh its rows.
    ''' </summary>
    Private _LookupForm As LookupBasic = Nothing

#End Region

    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmStatus")

        ' A failed read returns Nothing rather than an empty list, so seeding happens only when
        ' the table was read successfully and has no rows.
        Dim rsCheck As List(Of VbmStatusCodeItem) = GetResultList("SELECT * FROM " & _
                Me.TableName & _
                " ORDER BY Guid")

        If rsCheck IsNot Nothing AndAlso rsCheck.Count = 0 Then
            ' The three seed rows share this outer transaction, so a failure on any of them rolls
            ' back all three at SetupFailed.
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            Dim Item As VbmStatusCodeItem
            Try
                Item = New VbmStatusCodeItem
                ' Built-in codes get short Guids such as "1"; generated Guids are 12 characters
                ' long, and GetResultOrderedList uses that length to list built-in codes first.
                Item.Guid = 1.ToString
                Item.Name = "@BGT_INCOMP"
                Item.FilterCode = "I"
                Item.IsTransferAllowed = False
                If DatabaseInsert(Item, False) = False Then GoTo SetupFailed

                Item = New VbmStatusCodeItem
                Item.Guid = 2.ToString
                Item.Name = "@BGT_COMP"
                Item.FilterCode = "C"
                Item.IsTransferAllowed = False
                If DatabaseInsert(Item, False) = False Then GoTo SetupFailed

                Item = New VbmStatusCodeItem
                Item.Guid = 3.ToString
                Item.Name = "@BGT_APPROVED"
                Item.FilterCode = "A"
                Item.IsTransferAllowed = True
                If DatabaseInsert(Item, False) = False Then GoTo SetupFailed

                Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Status)

                oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Catch e As Exception
                oAgora.Debug.Warning(e.Message)
                GoTo SetupFailed
            End Try
        End If

        ' Leaving here keeps the success path and the skipped-seeding path away from the rollback
        ' below.
        Exit Sub
SetupFailed:
        oAgora.Debug.Warning("Failed to create system data")
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
    End Sub

#Region " Read "

    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmStatusCodeItem
        Dim Item As New VbmStatusCodeItem

        ' Trailing spaces are trimmed so that stored values compare equal to the strings callers
        ' pass, as in FindIndexByGuid and FindByName.
        Item.Guid = CStr(rs.Fields("Guid").Value).TrimEnd
        Item.Name = CStr(rs.Fields("Name").Value).TrimEnd
        Item.FilterCode = CStr(rs.Fields("FilterCode").Value).TrimEnd
        Item.IsTransferAllowed = CBool(rs.Fields("IsTransferAllowed").Value)

        Return Item
    End Function

    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmStatusCodeItem
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)

            ' Only the first row is used; if the query matches none, or if it fails, the result is
            ' Nothing. The Finally block still wraps up the recordset.
            If rs.EOF Then Return Nothing
            Return ReadHelper(rs)
        Catch e As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, e.Message())
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmStatusCodeItem)
        Dim ListItem As New List(Of VbmStatusCodeItem)
        Dim rs As ADODB.Recordset = Nothing

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand)

            ' An empty result gives an empty list, while a failure gives Nothing, so callers can
            ' tell the two apart.
            While Not rs.EOF
                ListItem.Add(ReadHelper(rs))
                rs.MoveNext()
            End While

            Return ListItem
        Catch e As Exception
            oAgora.Debug.Warning("Failed to read records from table " & TableName, e.Message())
            Return Nothing
        Finally
            oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    Private Function GetResultOrderedList() As List(Of VbmStatusCodeItem)
        Dim listBuiltIn As List(Of VbmStatusCodeItem)
        Dim listUserDefined As List(Of VbmStatusCodeItem)

        ' Both queries sort by Guid as text, so a built-in Guid "10" would come before "2". Rows
        ' whose Guid is longer than 12 characters match neither query and are left out.
        listBuiltIn = Me.GetResultList("SELECT * FROM " & Me.TableName & _
                " WHERE {fn LENGTH(Guid)}<12" & _
                " ORDER BY Guid")
        listUserDefined = Me.GetResultList("SELECT * FROM " & Me.TableName & _
                " WHERE {fn LENGTH(Guid)}=12" & _
                " ORDER BY Guid")

        ' Built-in rows are put before user-defined rows. For example, Guids "2", "1", "3" and two
        ' 12-character Guids come back as 1, 2, 3 followed by the two generated ones in text
        ' order.
        If listBuiltIn Is Nothing OrElse listUserDefined Is Nothing Then Return Nothing
        listUserDefined.InsertRange(0, listBuiltIn)
        Return listUserDefined
    End Function

#End Region

#Region " Create "

    Public Function Add(ByVal Item As VbmStatusCodeItem) As Boolean
        Return DatabaseInsert(Item)
    End Function

    Private Function DatabaseInsert(ByVal Item As VbmStatusCodeItem, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            ' A blank Guid is replaced with one generated from the connection's date and time, and
            ' it is set on the caller's item, so after Add the caller can see the new Guid.
            If Item.Guid = "" Then
                Item.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
            End If

            Dim Handler As New SqlHandlerInsert(TableName)

            ' The values are passed without column names, in the same order in which ReadHelper
            ' reads the fields.
            Handler.AddValue(Item.Guid)
            Handler.AddValue(Item.Name)
            Handler.AddValue(Item.FilterCode)
            Handler.AddValue(Item.IsTransferAllowed)
            If Handler.Execute(Connection.Object, Connection.FentenoProductCode) = False Then GoTo ExitSub

            ' Batch mode skips the status stamp and the synchronisation record for each row, so a
            ' caller that inserts many rows can write them once at the end, as Restore does.
            If IsBatchMode = False Then
                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Status) = False Then GoTo ExitSub
                If Connection.WriteSynchronisationRecord = False Then GoTo ExitSub
            End If

            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch e As Exception
            oAgora.Debug.Warning(e.Message)
            GoTo ExitSub
        End Try

        Exit Function
ExitSub:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

#End Region

#Region " Delete "

    Public Function Delete(ByVal Item As VbmStatusCodeItem) As Boolean
        Return DatabaseDelete(Item)
    End Function

    Private Function DatabaseDelete(ByVal Item As VbmStatusCodeItem) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim Handler As New SqlHandlerDelete(TableName)
            ' Only the Guid identifies the row; the item's other fields are not used.
            Handler.AddWhereValue("Guid", Item.Guid)
            If Handler.Execute(Connection.Object, Connection.FentenoProductCode) = False Then GoTo ExitSub

            If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Status) = False Then GoTo ExitSub
            If Connection.WriteSynchronisationRecord = False Then GoTo ExitSub

            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch e As Exception
            oAgora.Debug.Warning(e.Message)
            GoTo ExitSub
        End Try

        Exit Function
ExitSub:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

#End Region

#Region " Update "

    Public Function Update(ByVal Item As VbmStatusCodeItem) As Boolean
        Return DatabaseUpdate(Item)
    End Function

    Private Function DatabaseUpdate(ByVal Item As VbmStatusCodeItem) As Boolean
        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            Dim Handler As New SqlHandlerUpdate(TableName)

            Handler.AddUpdateValue("Name", Item.Name)
            Handler.AddUpdateValue("FilterCode", Item.FilterCode)
            Handler.AddUpdateValue("IsTransferAllowed", Item.IsTransferAllowed)

            ' The Guid is the key and cannot be changed through Update; only Name, FilterCode and
            ' IsTransferAllowed are written.
            Handler.AddWhereValue("Guid", Item.Guid)
            If Handler.Execute(Connection.Object, Connection.FentenoProductCode) = False Then GoTo ExitSub

            If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Status) = False Then GoTo ExitSub
            If Connection.WriteSynchronisationRecord = False Then GoTo ExitSub

            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch e As Exception
            oAgora.Debug.Warning(e.Message)
            GoTo ExitSub
        End Try

        Exit Function
ExitSub:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

#End Region

#Region " Lookup "

    ''' <summary>
    ''' Returns the Guid of the chosen code, or an empty string if the dialog is cancelled or
    ''' anything fails.
    ''' </summary>
    Public Function Lookup(ByVal SelectedGuid As String, Optional ByVal IsAllowManager As Boolean = False) As String
        Try
            Const ColumnNameName As Integer = 0

            Dim myControlButton As Button
            Dim mySettings As Agora.Needle.Lookup.DetailBasic

            mySettings = New Agora.Needle.Lookup.DetailBasic
            GetLookupData(mySettings, SelectedGuid)
            mySettings.Text = oAgora.Translate("@STATUS")
            mySettings.ColumnHeader(ColumnNameName).Text = oAgora.Translate("@NAME")
            mySettings.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Element View", IconManager.IconStyle.Small)

            myControlButton = Nothing
            If IsAllowManager = True Then
                mySettings.ManagedButtons = New List(Of Button)
                myControlButton = New Button
                myControlButton.Text = oAgora.Translate("@MANAGE &M")
                AddHandler myControlButton.Click, AddressOf cmdManage_Click
                mySettings.ManagedButtons.Add(myControlButton)
                Dim tempenabled As Boolean = False
                Try
                    ' The Manage button is disabled while the status code manager form is already
                    ' open. If checking for it throws, the button is left enabled.
                    tempenabled = (Connection.FormControllers.StatusCodeManager.Form Is Nothing)
                Catch
                    tempenabled = True
                End Try
                myControlButton.Enabled = tempenabled
            End If

            _LookupForm = New LookupBasic(mySettings)
            _LookupForm.ShowDialog()

            Try
                ' When IsAllowManager is False the button is Nothing, so this can throw; the empty
                ' Catch ignores that.
                RemoveHandler myControlButton.Click, AddressOf cmdManage_Click
            Catch
            End Try

            If _LookupForm.IsResultValid = False Then Return ""
            ' The selected list item's Tag is an index into the dialog's data items, and that data
            ' item's Tag holds the Guid.
            Return CStr(_LookupForm.Data.Item(CType(_LookupForm.lvItem.SelectedItems(0).Tag, Integer)).Tag)
        Catch
            Return ""
        Finally
            If _LookupForm IsNot Nothing Then _LookupForm.Dispose()
        End Try
    End Function

    Private Sub cmdManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim StatusCodeGuidOld As String
        Dim mySettings As Agora.Needle.Lookup.DetailBasic

        StatusCodeGuidOld = ""
        Try
            ' With no selection this throws, and the manager then opens with an empty Guid.
            StatusCodeGuidOld = CStr(_LookupForm.Data.Item(CType(_LookupForm.lvItem.SelectedItems(0).Tag, Integer)).Tag)
        Catch
        End Try

        ' After the manager closes, the rows are rebuilt so that codes added, renamed or deleted
        ' there appear in the still-open dialog. The previous selection is passed back, and the
        ' existing buttons and sort setting are carried over.
        Connection.FormControllers.Show(FormControllerShowStyle.StatusCodeManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, StatusCodeGuidOld, Nothing, True)

        mySettings = New Agora.Needle.Lookup.DetailBasic
        GetLookupData(mySettings, StatusCodeGuidOld)
        mySettings.Text = oAgora.Translate("@STATUS")
        mySettings.ColumnHeader(0).Text = oAgora.Translate("@NAME")
        mySettings.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Element View", IconManager.IconStyle.Small)
        mySettings.ManagedButtons = _LookupForm.Data.ManagedButtons
        mySettings.SuppressSorting = _LookupForm.Data.SuppressSorting
        _LookupForm.RefreshData(mySettings)
    End Sub

#End Region

#Region " Legacy: Replace "

    Public Function FindListForManager() As List(Of VbmStatusCodeItem)
        ' Gives an empty list instead of Nothing when either ordered query fails.
        Return If(GetResultOrderedList(), New List(Of VbmStatusCodeItem))
    End Function

    Public Function FindByName(ByVal Name As String) As VbmStatusCodeItem
        Dim ListItem As List(Of VbmStatusCodeItem)

        ListItem = GetResultList("SELECT * FROM " & TableName & _
                " ORDER BY Guid")
        If ListItem Is Nothing Then Return Nothing

        For Index As Integer = 0 To ListItem.Count - 1
            ' A name matches if it equals either the stored translation key or its translated
            ' text. Rows are checked in Guid order and the first match wins.
            If ListItem.Item(Index).Name = Name Or oAgora.Translate(ListItem.Item(Index).Name) = Name Then Return ListItem.Item(Index)
        Next Index

        Return Nothing
    End Function

    Public Function FindByFilterCode(ByVal FilterCode As String) As VbmStatusCodeItem
        Return _
                GetResultSingle("SELECT * FROM " & TableName & _
                " WHERE FilterCode='" & Replace(FilterCode, "'", "''") & "'")
    End Function

    Public Function FindByGuid(ByVal Guid As String) As VbmStatusCodeItem
        Return _
                GetResultSingle("SELECT * FROM " & TableName & _
                " WHERE Guid='" & Replace(Guid, "'", "''") & "'")
    End Function

    Public Function FindIndexByGuid(ByVal Item As List(Of VbmStatusCodeItem), ByVal Guid As String) As Integer
        For Index As Integer = 0 To (Item.Count) - 1
            If Item(Index).Guid = Guid Then Return Index
        Next Index

        ' Returns -1 when no item in the list has exactly this Guid.
        Return -1
    End Function

#End Region

#Region " Legacy: Upgrade "

    Public Function UpgradeSchemaFrom1To2ForData() As Boolean
        ' Used for all updates
        Dim Query As New List(Of String)
        Dim Index As Integer

        ' Sets the three built-in rows to the same names and filter codes that the constructor
        ' seeds. These statements are not wrapped in a transaction, so an earlier statement stays
        ' applied when a later one fails.
        Query.Add("UPDATE lasAG_GvbmStatus SET Name='@BGT_INCOMP', FilterCode='I' where Guid='1'")
        Query.Add("UPDATE lasAG_GvbmStatus SET Name='@BGT_COMP', FilterCode='C' where Guid='2'")
        Query.Add("UPDATE lasAG_GvbmStatus SET Name='@BGT_APPROVED', FilterCode='A' where Guid='3'")

        For Index = 0 To Query.Count - 1
            ' Processing stops at the first statement that fails, and that statement's text is
            ' logged.
            If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, Query.Item(Index), False) Then
                oAgora.Debug.Warning("Error updating schema", Query.Item(Index))
                Return False
            End If
        Next Index

        Return True
    End Function

#End Region

#Region " Backup & Restore "

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Dim arrItem As List(Of VbmStatusCodeItem)
        Dim Position As Integer

        ' Items are written in the same order the manager shows them, built-in codes first.
        arrItem = GetResultOrderedList()
        Writer.WriteStartElement(TableNameBase)
        ' Restore reads this count as attribute 0, so it has to remain the first attribute written
        ' on this element.
        Writer.WriteAttributeString("Count", arrItem.Count.ToString)
        For Position = 0 To arrItem.Count - 1
            Writer.WriteStartElement("Item")
            arrItem.Item(Position).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Return True
    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Const ProgressPulseModulo As Integer = 15
        Dim Item As VbmStatusCodeItem

        Dim Position As Integer
        Dim BackupMessage As String
        Dim Count As Integer
        Dim ProgressStep As Integer
        Dim ProgressBar As GenericStatusBarDataItem

        ProgressBar = Nothing
        BackupMessage = ""
        Item = Nothing
        ' A count of 0 skips all child reads, so an empty backup restores nothing and still
        ' returns True.
        Count = CInt(Reader.GetAttribute(0))
        If Count <> 0 Then
            ' The two reads move from the parent element onto the first Item element.
            Reader.Read() ' Move off the parent element
            Reader.Read() ' Move onto the first child
            For Position = 0 To Count - 1
                ' Update the progress bar
                If ProgressBar Is Nothing Then
                    ' The first status bar item's text is saved once, so each progress update
                    ' appends to the original message rather than to the previous update.
                    ProgressBar = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items.Item(0), GenericStatusBarDataItem)
                    BackupMessage = ProgressBar.Text
                End If
                ProgressStep += 1
                If ProgressStep Mod ProgressPulseModulo = 0 Then
                    ' Updates the progress text on every 15th item. For example, with Count 120
                    ' the 15th item shows " ( 15/120)", with the step padded to the width of the
                    ' count.
                    ProgressBar.Text = BackupMessage & " (" & ProgressStep.ToString.PadLeft((Count.ToString.Length)) & "/" & Count.ToString & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If
                ' This "item" is a virtual wrapper around the item
                Reader.ReadStartElement("Item")
                Item = New VbmStatusCodeItem
                ' The item keeps its saved Guid, so codes keep their identity across a
                ' restore. Batch mode skips the per-row system and synchronisation writes, and
                ' the single system write after the loop covers them. A row whose insert fails
                ' ends the restore with a failure result.
                Item.Restore(Reader, BackupVersion, WorkingFolder)

                ' Save the item
                If Not DatabaseInsert(Item, True) Then Return False

                ' Move off the last child of this "virtual item"
                Reader.ReadEndElement()
            Next Position

            ' Update system record
            If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.Status) = False Then GoTo ExitSub
        End If

        ' Reaching the rollback below is only possible through the GoTo after a failed status
        ' stamp write.
        Return True

ExitSub:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            ' Uses the same name that Persist writes as the backup element name.
            Return TableNameBase
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: one a record, in the manager's order.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal SelectedGuid As String)
        Dim List As List(Of VbmStatusCodeItem) = FindListForManager()
        ' Builds two parallel lists from the same ordered items, translated names and Guids, so
        ' matching positions belong to one code; SelectedGuid tells LookupDataFill which row to
        ' preselect.
        LookupDataFill(Detail, List.ConvertAll(Function(i) oAgora.Translate(i.Name)), List.ConvertAll(Function(i) i.Guid), SelectedGuid)
    End Sub


End Class

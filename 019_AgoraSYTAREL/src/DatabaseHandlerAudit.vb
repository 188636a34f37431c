' Writes and reads the audit trail table for budgets, budget groups, workbook files and users.
' Each Log method inspects one item, or compares a stored item with its edited version, and builds
' one VbmAuditItem for each logged property. The item carries a message tag in MessageValue1 and
' values in MessageValue2 and MessageValue3, and each one goes to DatabaseInsert inside a single
' begin/commit pair that rolls back on the first failed insert or exception. Every Log method
' returns True without writing while the connection reports a restore in progress, so Restore can
' reinsert backed-up rows through the same DatabaseInsert, which then keeps their stored Id, date
' and user. GetResultList and ReadHelper turn rows back into items for Persist, BuildAuditReport
' and UpdateQueue.
Imports ADODB
Imports Agora.Needle

''' <summary>
''' Handler for the audit table. The base class supplies Connection, TableName and TableNameBase.
''' The interface members Persist, Restore and BackupAndRestoreName let backup code write out the
''' whole table and load it back.
''' </summary>
Public Class DatabaseHandlerAudit
    Inherits DatabaseHandlerBase
    Implements Agora.SYTAREL.IBackupAndRestoreable

    Public Sub New(ByVal ConnectionIndex As Integer)
        ' The base receives the connection index and the table's base name; TableName and
        ' TableNameBase used throughout this class are read back from the base.
        MyBase.New(ConnectionIndex, "lasAG_GvbmAuditing")
    End Sub

    ''' <summary>
    ''' Writes one Deleted record for the object identified by Guid, Name and Style. The caller
    ''' decides through IsAudit whether auditing applies, because the deleted object is passed only
    ''' by its identifiers. Returns True when nothing needed writing or the record was committed,
    ''' and False after a rollback.
    ''' </summary>
    Public Function LogDelete(ByVal IsAudit As Boolean, ByVal Guid As String, ByVal Name As String, ByVal Style As Agora.SYTAREL.VbmBudgetObjectStyle) As Boolean
        Dim AuditItem As Agora.SYTAREL.VbmAuditItem

        ' During a restore the table is refilled from backup by Restore, so no fresh entries are
        ' produced for objects that are being restored.
        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        If Not IsAudit Then
            Return True
        End If

        ' Opens the outer transaction. From here every path ends either in ConnectionCommit or, at
        ' _Failed, in ConnectionRollback, so the pair is always closed before returning.
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            AuditItem = New Agora.SYTAREL.VbmAuditItem(Guid, Name, Style)

            AuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Deleted
            AuditItem.MessageValue1 = "@DELETED"

            If Not Me.DatabaseInsert(AuditItem, True) Then
                GoTo _Failed
            End If
        Catch ex As Exception
            ' An exception is only logged as a warning and is then treated like a failed insert,
            ' so the caller sees False rather than the exception.
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

' _Failed is reached only through GoTo; the Return True above keeps the success path from falling
' through into the rollback.
_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    ''' <summary>
    ''' Stores a caller-built item as it is. There is no audit-flag check and no outer transaction;
    ''' DatabaseInsert's own begin/commit pair covers the single row, and a fresh Id always replaces
    ''' Item.Id.
    ''' </summary>
    Public Function LogInsert(ByVal Item As Agora.SYTAREL.VbmAuditItem) As Boolean
        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        Return Me.DatabaseInsert(Item, True)
    End Function

    ''' <summary>
    ''' Records the initial state of a new budget when its IsAudit flag is set. The created,
    ''' auditing-flag and version records are always written; profile, contact, due date and
    ''' dispatch path records are written only when those fields hold a value. Every record uses the
    ''' budget's Guid and Name with object style Budget and no parent details.
    ''' </summary>
    Public Function LogInsert(ByVal ItemNew As Agora.SYTAREL.VbmBudgetItem) As Boolean
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem
        Dim oProfileItem As Agora.SYTAREL.VbmProfileItem
        Dim oContact As Agora.SYTAREL.VbmContact

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        If Not ItemNew.IsAudit Then
            Return True
        End If

        ' ProductFind is given the connection's product code before the transaction opens, as
        ' GetResultSingle and GetResultList also do before opening a recordset.
        SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' INSERT 
            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Created
            oAuditItem.MessageValue1 = "@CREATED"
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
            oAuditItem.MessageValue1 = "@BGT_AUDITING"
            ' Boolean.ToString gives "True" or "False". This overload has already returned when
            ' IsAudit is False, so a new budget always logs "True" here.
            oAuditItem.MessageValue2 = ItemNew.IsAudit.ToString()
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' An empty ProfileGuid means no profile, so no record is written. If the lookup yields
            ' Nothing, reading its Name throws inside the Try, which rolls back the whole batch
            ' and returns False.
            If ItemNew.ProfileGuid <> "" Then
                ' Insert Audit Record.

                oProfileItem = Me.Connection.Database.TableHandlers.Profile.FindByGuid(ItemNew.ProfileGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PROFILE"
                ' The profile's Name is kept for display and its Guid in MessageValue3, so the
                ' entry identifies the profile independently of its name.
                oAuditItem.MessageValue2 = oProfileItem.Name
                oAuditItem.MessageValue3 = oProfileItem.Guid

                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
            oAuditItem.MessageValue1 = "@BGT_VERSION"
            ' Version is stored through its ToString text, since every message value is a string
            ' column.
            oAuditItem.MessageValue2 = ItemNew.Version.ToString()
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' Follows the same rule as the profile: an empty ContactGuid writes nothing, and a
            ' Nothing lookup throws and rolls back the batch.
            If ItemNew.ContactGuid <> "" Then
                ' Insert Audit Record.

                oContact = Me.Connection.Database.TableHandlers.Contact.FindByGuid(ItemNew.ContactGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@CONTACT"
                ' The contact's full display name goes in MessageValue2 and its Guid in
                ' MessageValue3, the same layout as the profile record.
                oAuditItem.MessageValue2 = oContact.DisplayNameFull
                oAuditItem.MessageValue3 = oContact.Guid

                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' SytarelMain.DateTimeDefault marks an unset date, and only dates that differ from it are
            ' logged.
            If Not ItemNew.DateDue.Equals(SytarelMain.DateTimeDefault) Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DUE_DATE"
                ' Dates are stored as 14 digits running from year to second with a 24-hour clock.
                ' This keeps them far inside the 80-character limit and lets them sort as text in
                ' time order; anything below whole seconds is dropped.
                oAuditItem.MessageValue2 = ItemNew.DateDue.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' An empty DispatchPath means no path. A path longer than 80 characters is cut by the
            ' truncation in DatabaseInsert.
            If ItemNew.DispatchPath <> "" Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_PATH"
                oAuditItem.MessageValue2 = ItemNew.DispatchPath
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        ' All records of this budget become permanent together here; a failure anywhere above
        ' skips this commit and rolls them all back.
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    ''' <summary>
    ''' Compares the stored budget with the edited one and writes one Changed record for each
    ''' differing field. If nothing differs, the transaction commits with no rows and the method
    ''' returns True. New values and the record Guid are taken from ItemUpdate.
    ''' </summary>
    Public Function LogUpdate(ByVal ItemCurrent As Agora.SYTAREL.VbmBudgetItem, ByVal ItemUpdate As Agora.SYTAREL.VbmBudgetItem) As Boolean
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem
        Dim oProfileItemUpdate As Agora.SYTAREL.VbmProfileItem
        Dim oContactUpdate As Agora.SYTAREL.VbmContact

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        ' Skips only when neither version audits, so switching auditing on or off is itself logged
        ' by the @BGT_AUDITING record at the end. Example: Current.IsAudit True with
        ' Update.IsAudit False passes this test and logs "False".
        If Not ItemUpdate.IsAudit And Not ItemCurrent.IsAudit Then
            Return True
        End If

        SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' UPDATE 
            ' Insert secondary Audit Record.

            If ItemCurrent.Name <> ItemUpdate.Name Then
                ' The rename record takes the old name as its object name and puts the new name in
                ' MessageValue2, so the entry shows both sides of the rename. The other records of
                ' this method use the new name.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemCurrent.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@NAME"
                oAuditItem.MessageValue2 = ItemUpdate.Name
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemCurrent.ProfileGuid <> ItemUpdate.ProfileGuid Then
                ' Insert secondary Audit Record.

                oProfileItemUpdate = Me.Connection.Database.TableHandlers.Profile.FindByGuid(ItemUpdate.ProfileGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PROFILE"
                ' Here a Nothing lookup is tolerated, for example when the profile was cleared to
                ' an empty Guid. The record is then written with MessageValue2 and MessageValue3
                ' left unassigned by this method.
                If oProfileItemUpdate IsNot Nothing Then
                    oAuditItem.MessageValue2 = oProfileItemUpdate.Name
                    oAuditItem.MessageValue3 = oProfileItemUpdate.Guid
                End If
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Version changes in either direction are logged, and the new value is stored as text.
            If ItemCurrent.Version <> ItemUpdate.Version Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_VERSION"
                oAuditItem.MessageValue2 = ItemUpdate.Version.ToString()
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' The contact change follows the profile pattern: it is detected on the Guid, and a
            ' Nothing lookup still writes the record without name or Guid values.
            If ItemCurrent.ContactGuid <> ItemUpdate.ContactGuid Then
                ' Insert secondary Audit Record.

                oContactUpdate = Me.Connection.Database.TableHandlers.Contact.FindByGuid(ItemUpdate.ContactGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@CONTACT"
                If oContactUpdate IsNot Nothing Then
                    oAuditItem.MessageValue2 = oContactUpdate.DisplayNameFull
                    oAuditItem.MessageValue3 = oContactUpdate.Guid
                End If
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' DateTime.Equals compares ticks, so any difference counts, even below a second. The
            ' stored text, however, keeps only whole seconds, so two entries can show the same
            ' time.
            If Not ItemUpdate.DateDue.Equals(ItemCurrent.DateDue) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DUE_DATE"
                oAuditItem.MessageValue2 = ItemUpdate.DateDue.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' VB string comparison treats Nothing and "" as equal, so a change between those two
            ' does not count as a path change.
            If ItemCurrent.DispatchPath <> ItemUpdate.DispatchPath Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_PATH"
                oAuditItem.MessageValue2 = ItemUpdate.DispatchPath
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' This record is written whenever the flag flips. When auditing is switched off, this
            ' record is the last entry before the budget stops being logged.
            If ItemCurrent.IsAudit <> ItemUpdate.IsAudit Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Budget)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_AUDITING"
                oAuditItem.MessageValue2 = ItemUpdate.IsAudit.ToString()
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    ''' <summary>
    ''' Records a new budget group when its budget has auditing on. The parent Guid, name and style
    ''' are resolved once from ParentType and copied into every record, so each entry shows where
    ''' the group sat when it was created.
    ''' </summary>
    Public Function LogInsert(ByVal ItemNew As Agora.SYTAREL.VbmBudgetGroupItem) As Boolean
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem
        Dim oContact As Agora.SYTAREL.VbmContact
        Dim oProfileItem As Agora.SYTAREL.VbmProfileItem
        Dim ParentGuid As String = ""
        Dim ParentName As String = ""
        Dim ParentStyle As Agora.SYTAREL.VbmBudgetObjectStyle

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        ' The audit decision comes from the owning budget through ItemNew.Budget(Me.Connection),
        ' not from the group itself.
        If Not ItemNew.Budget(Me.Connection).IsAudit Then
            Return True
        End If

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' INSERT 
            Select Case ItemNew.ParentType
                ' Budget parent: the owning budget returned by Budget(Me.Connection) becomes the
                ' parent, and ParentGuid is not consulted in this branch.
                Case Agora.SYTAREL.VbmBudgetGroupParentType.Budget
                    Dim oBudget As Agora.SYTAREL.VbmBudgetItem
                    ParentStyle = Agora.SYTAREL.VbmBudgetObjectStyle.Budget
                    oBudget = ItemNew.Budget(Me.Connection)
                    ParentGuid = oBudget.Guid
                    ParentName = oBudget.Name

                ' Group parent: the parent is looked up by ParentGuid in the BudgetGroup table,
                ' and a failed lookup throws and rolls back. For any other ParentType neither
                ' branch runs, ParentGuid and ParentName stay empty and ParentStyle keeps its
                ' default value.
                Case Agora.SYTAREL.VbmBudgetGroupParentType.Group
                    Dim oBudgetGroup As Agora.SYTAREL.VbmBudgetGroupItem
                    ParentStyle = Agora.SYTAREL.VbmBudgetObjectStyle.Group
                    oBudgetGroup = Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ItemNew.ParentGuid)
                    ParentGuid = oBudgetGroup.Guid
                    ParentName = oBudgetGroup.Name

            End Select

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                      ParentGuid, ParentName, ParentStyle)
            ' The six-argument constructor adds the parent Guid, name and style to the object
            ' fields; DatabaseInsert stores them in the Parent columns.
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Created
            oAuditItem.MessageValue1 = "@CREATED"
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            If ItemNew.ProfileGuid <> "" Then
                ' Insert Audit Record.

                oProfileItem = Me.Connection.Database.TableHandlers.Profile.FindByGuid(ItemNew.ProfileGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          ParentGuid, ParentName, ParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PROFILE"
                oAuditItem.MessageValue2 = oProfileItem.Name
                oAuditItem.MessageValue3 = oProfileItem.Guid

                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                      ParentGuid, ParentName, ParentStyle)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
            ' The parent is logged as a field of its own as well, so a later @PARENT record from
            ' LogUpdate has an initial value to follow.
            oAuditItem.MessageValue1 = "@PARENT"
            oAuditItem.MessageValue2 = ParentName
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                      ParentGuid, ParentName, ParentStyle)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
            oAuditItem.MessageValue1 = "@BGT_GRP_ADJ"
            ' The adjustment flag is always logged as "True" or "False", whichever it is.
            oAuditItem.MessageValue2 = ItemNew.IsAdjustmentGroup.ToString()
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            If ItemNew.ContactGuid <> "" Then
                ' Insert Audit Record.

                oContact = Me.Connection.Database.TableHandlers.Contact.FindByGuid(ItemNew.ContactGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          ParentGuid, ParentName, ParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@CONTACT"
                oAuditItem.MessageValue2 = oContact.DisplayNameFull
                oAuditItem.MessageValue3 = oContact.Guid

                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' The due date is logged only when it differs from SytarelMain.DateTimeDefault, the
            ' same rule the budget overload applies.
            If Not ItemNew.DateDue.Equals(SytarelMain.DateTimeDefault) Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          ParentGuid, ParentName, ParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DUE_DATE"
                oAuditItem.MessageValue2 = ItemNew.DateDue.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemNew.DispatchPath <> "" Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.Guid, ItemNew.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          ParentGuid, ParentName, ParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_PATH"
                oAuditItem.MessageValue2 = ItemNew.DispatchPath
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        ' Commits every record of the new group at once; an exception or failed insert above skips
        ' this commit and rolls them all back.
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    Public Function LogUpdate(ByVal ItemCurrent As Agora.SYTAREL.VbmBudgetGroupItem, ByVal ItemUpdate As Agora.SYTAREL.VbmBudgetGroupItem) As Boolean
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem
        Dim oContactUpdate As Agora.SYTAREL.VbmContact
        Dim oProfileItemUpdate As Agora.SYTAREL.VbmProfileItem
        Dim sParentGuid As String = ""
        Dim sParentName As String = ""
        ' Starts as Invalid and stays so when ItemUpdate.ParentType matches neither case below;
        ' the Guid and name then stay empty.
        Dim oParentStyle As Agora.SYTAREL.VbmBudgetObjectStyle = Agora.SYTAREL.VbmBudgetObjectStyle.Invalid
        Dim sParentNameCurrent As String = ""
        Dim sParentNameUpdate As String = ""

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        ' Only the edited group's budget decides here, unlike the budget overload, which also lets
        ' the stored version's flag keep logging on.
        If Not ItemUpdate.Budget(Me.Connection).IsAudit Then
            Return True
        End If

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' UPDATE
            Select Case ItemUpdate.ParentType
                Case Agora.SYTAREL.VbmBudgetGroupParentType.Budget
                    Dim oBudget As Agora.SYTAREL.VbmBudgetItem
                    oParentStyle = Agora.SYTAREL.VbmBudgetObjectStyle.Budget
                    oBudget = ItemUpdate.Budget(Me.Connection)
                    sParentGuid = oBudget.Guid
                    sParentName = oBudget.Name

                Case Agora.SYTAREL.VbmBudgetGroupParentType.Group
                    Dim oBudgetGroup As Agora.SYTAREL.VbmBudgetGroupItem
                    oParentStyle = Agora.SYTAREL.VbmBudgetObjectStyle.Group
                    oBudgetGroup = Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ItemUpdate.ParentGuid)
                    sParentGuid = oBudgetGroup.Guid
                    sParentName = oBudgetGroup.Name

            End Select

            ' The stored group's parent name is looked up from its own ParentType and ParentGuid,
            ' so a move from a budget to a group reads the correct table. The lookup runs on every
            ' update, even when the parent did not change.
            Select Case ItemCurrent.ParentType
                Case Agora.SYTAREL.VbmBudgetGroupParentType.Budget
                    sParentNameCurrent = Me.Connection.Database.TableHandlers.Budget.FindByGuid(ItemCurrent.ParentGuid).Name
                Case Agora.SYTAREL.VbmBudgetGroupParentType.Group
                    sParentNameCurrent = Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ItemCurrent.ParentGuid).Name
            End Select


            ' UPDATE 
            ' Insert secondary Audit Record.

            If ItemCurrent.ParentGuid <> ItemUpdate.ParentGuid Then
                ' A move is detected on ParentGuid alone. The record's parent fields hold the new
                ' parent while MessageValue2 holds the old parent's name, so one entry shows both
                ' ends of the move.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemCurrent.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          sParentGuid, sParentName, oParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PARENT"
                oAuditItem.MessageValue2 = sParentNameCurrent
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemCurrent.Name <> ItemUpdate.Name Then
                ' The rename record is built with the three-argument constructor, so it carries no
                ' parent fields, unlike the other records of this method.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemCurrent.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@NAME"
                oAuditItem.MessageValue2 = ItemUpdate.Name
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemCurrent.ProfileGuid <> ItemUpdate.ProfileGuid Then
                ' Insert secondary Audit Record.

                oProfileItemUpdate = Me.Connection.Database.TableHandlers.Profile.FindByGuid(ItemUpdate.ProfileGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          sParentGuid, sParentName, oParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PROFILE"
                If oProfileItemUpdate IsNot Nothing Then
                    oAuditItem.MessageValue2 = oProfileItemUpdate.Name
                    oAuditItem.MessageValue3 = oProfileItemUpdate.Guid
                End If
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' The adjustment flag is logged only when it flips, and the new state is stored as
            ' "True" or "False".
            If ItemCurrent.IsAdjustmentGroup <> ItemUpdate.IsAdjustmentGroup Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          sParentGuid, sParentName, oParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_GRP_ADJ"
                oAuditItem.MessageValue2 = ItemUpdate.IsAdjustmentGroup.ToString()
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemCurrent.ContactGuid <> ItemUpdate.ContactGuid Then
                ' Insert secondary Audit Record.

                oContactUpdate = Me.Connection.Database.TableHandlers.Contact.FindByGuid(ItemUpdate.ContactGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          sParentGuid, sParentName, oParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@CONTACT"
                If oContactUpdate IsNot Nothing Then
                    oAuditItem.MessageValue2 = oContactUpdate.DisplayNameFull
                    oAuditItem.MessageValue3 = oContactUpdate.Guid
                End If
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Any tick-level difference in the due date writes a record holding the new date,
            ' including a change back to SytarelMain.DateTimeDefault.
            If Not ItemUpdate.DateDue.Equals(ItemCurrent.DateDue) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          sParentGuid, sParentName, oParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DUE_DATE"
                oAuditItem.MessageValue2 = ItemUpdate.DateDue.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' A changed dispatch path is stored as the full new path, subject to the 80-character
            ' truncation in DatabaseInsert.
            If ItemCurrent.DispatchPath <> ItemUpdate.DispatchPath Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.Guid, ItemUpdate.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Group, _
                                                          sParentGuid, sParentName, oParentStyle)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_PATH"
                oAuditItem.MessageValue2 = ItemUpdate.DispatchPath
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        ' One commit covers every Changed record written for this group edit.
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    Public Function LogInsert(ByVal ItemNew As Agora.SYTAREL.VbmBudgetFileItemHelperWorkbook, _
                              Optional ByVal NotesSheet As Agora.SYTAREL.VbmBudgetWorksheet = Nothing _
                              ) As Boolean
        Dim oBudgetGroupParent As Agora.SYTAREL.VbmBudgetGroupItem
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem
        Dim sGuidParent As String
        Dim sNameParent As String
        Dim oObjectStyleParent As Agora.SYTAREL.VbmBudgetObjectStyle
        Dim oFileStatus As Agora.SYTAREL.VbmStatusCodeItem
        Dim oWorksheet As Agora.SYTAREL.VbmBudgetWorksheet
        Dim oProfileItem As Agora.SYTAREL.VbmProfileItem
        Dim i As Integer
        Dim oContact As Agora.SYTAREL.VbmContact

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        If Not ItemNew.Budget(Me.Connection).IsAudit Then
            Return True
        End If

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' INSERT 

            oObjectStyleParent = Agora.SYTAREL.VbmBudgetObjectStyle.Group

            ' If the lookup yields Nothing, reading Guid throws and the method goes to _Failed
            ' before any record is written.
            oBudgetGroupParent = Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ItemNew.File.BudgetGroupGuid)
            sGuidParent = oBudgetGroupParent.Guid
            sNameParent = oBudgetGroupParent.Name

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                      sGuidParent, sNameParent, oObjectStyleParent)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Created
            oAuditItem.MessageValue1 = "@CREATED"
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' Follows the profile rule of the other insert overloads: an empty Guid writes
            ' nothing, and a Nothing lookup throws and rolls back.
            If ItemNew.File.ProfileGuid <> "" Then
                ' Insert Audit Record.

                oProfileItem = Me.Connection.Database.TableHandlers.Profile.FindByGuid(ItemNew.File.ProfileGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PROFILE"
                oAuditItem.MessageValue2 = oProfileItem.Name
                oAuditItem.MessageValue3 = oProfileItem.Guid

                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Insert Audit Record.

            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                      sGuidParent, sNameParent, oObjectStyleParent)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
            ' The parent group's name is stored as its own field record, while its Guid only
            ' travels in the parent columns.
            oAuditItem.MessageValue1 = "@PARENT"
            oAuditItem.MessageValue2 = sNameParent
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' Insert Audit Record.

            oFileStatus = Me.Connection.Database.TableHandlers.FileStatus.FindByGuid(ItemNew.File.FileStatusGuid)
            ' The file status is always logged, with its Name for display and its Guid in
            ' MessageValue3; a Nothing lookup throws here and rolls back the batch.
            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                      sGuidParent, sNameParent, oObjectStyleParent)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
            oAuditItem.MessageValue1 = "@BGT_STATUS"
            oAuditItem.MessageValue2 = oFileStatus.Name
            oAuditItem.MessageValue3 = oFileStatus.Guid
            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If

            ' Insert Audit Record to illustrate the current Worksheet codenames.

            For i = 0 To ItemNew.Workbook.Worksheets.Count - 1
                ' Sheets are logged in workbook order with index i starting at 0. The index is
                ' packed into MessageValue3 together with CodeName and TransferFileName, separated
                ' by "#". Example: code name wsSales at index 2 with transfer file sales.csv gives
                ' "wsSales#2#sales.csv". An empty workbook writes no sheet records.
                oWorksheet = ItemNew.Workbook.Worksheets(i)

                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@WORKSHEET"
                oAuditItem.MessageValue2 = oWorksheet.SheetName
                ' The joined value is truncated to 80 characters in DatabaseInsert, so a long code
                ' name or transfer file name can lose the end of this text.
                oAuditItem.MessageValue3 = oWorksheet.CodeName & "#" & i.ToString & "#" & oWorksheet.TransferFileName
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            Next

            ' The notes sheet is optional: it is logged only when a sheet object is passed and its
            ' SheetName is not empty, with its code name in MessageValue3.
            If NotesSheet IsNot Nothing Then
                If NotesSheet.SheetName <> "" Then
                    ' Insert Audit Record.

                    oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                            sGuidParent, sNameParent, oObjectStyleParent)
                    oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                    oAuditItem.MessageValue1 = "@BGT_NOTESHEET"
                    oAuditItem.MessageValue2 = NotesSheet.SheetName
                    oAuditItem.MessageValue3 = NotesSheet.CodeName
                    If Not Me.DatabaseInsert(oAuditItem, True) Then
                        GoTo _Failed
                    End If
                End If
            End If

            ' The contact is logged only when set, with the same name and Guid layout as in the
            ' budget and group overloads.
            If ItemNew.File.ContactGuid <> "" Then
                ' Insert Audit Record.

                oContact = Me.Connection.Database.TableHandlers.Contact.FindByGuid(ItemNew.File.ContactGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@CONTACT"
                oAuditItem.MessageValue2 = oContact.DisplayNameFull
                oAuditItem.MessageValue3 = oContact.Guid

                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Each workbook date below is logged only when it differs from
            ' SytarelMain.DateTimeDefault, and it uses the same 14-digit text format.
            If Not ItemNew.File.DateDue.Equals(SytarelMain.DateTimeDefault) Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DUE_DATE"
                oAuditItem.MessageValue2 = ItemNew.File.DateDue.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemNew.File.DispatchPath <> "" Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_PATH"
                oAuditItem.MessageValue2 = ItemNew.File.DispatchPath
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Comments can span several lines. They are flattened with
            ' ConvertMultilineToSingleLine before storage and then also fall under the
            ' 80-character truncation; ReadHelper turns any {cr}{lf} marker back into a line
            ' break.
            If ItemNew.File.Comments <> "" Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@COMMENTS"
                oAuditItem.MessageValue2 = SytarelMain.oNeedle.String.ConvertMultilineToSingleLine(ItemNew.File.Comments)
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If Not ItemNew.File.DateDispatched.Equals(SytarelMain.DateTimeDefault) Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DISPATCH_DATE"
                oAuditItem.MessageValue2 = ItemNew.File.DateDispatched.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Date Received.

            If Not ItemNew.File.DateReceived.Equals(SytarelMain.DateTimeDefault) Then
                ' The received date gets its own tag, @BGT_DATERECD, on the same default-date rule
                ' as the other dates.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_DATERECD"
                oAuditItem.MessageValue2 = ItemNew.File.DateReceived.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If Not ItemNew.File.DateValidated.Equals(SytarelMain.DateTimeDefault) Then
                ' Insert Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@VALIDATED"
                oAuditItem.MessageValue2 = ItemNew.File.DateValidated.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Date Transferred.

            If Not ItemNew.File.DateTransferred.Equals(SytarelMain.DateTimeDefault) Then
                ' The initial transfer date is tagged @BGT_LASTTFER here, while LogUpdate tags a
                ' changed transfer date @BGT_TRANSFER, so the table can hold both tags for this
                ' field.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.File.Guid, ItemNew.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_LASTTFER"
                oAuditItem.MessageValue2 = ItemNew.File.DateTransferred.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        ' Commits every record written for the new workbook file together.
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    ''' <summary>
    ''' Compares the stored and the edited workbook file and writes a Changed record for each
    ''' differing field. Worksheets are handled as a set: any change to the count or to the code
    ''' names re-logs every sheet of the edited workbook. The notes sheet is checked only when
    ''' NotesSheet is passed.
    ''' </summary>
    Public Function LogUpdate(ByVal ItemCurrent As Agora.SYTAREL.VbmBudgetFileItemHelperWorkbook, _
                      ByVal ItemUpdate As Agora.SYTAREL.VbmBudgetFileItemHelperWorkbook, _
                      Optional ByVal NotesSheet As Agora.SYTAREL.VbmBudgetWorksheet = Nothing _
                      ) As Boolean
        Dim bWorksheetsMatchingCodename As Boolean
        Dim bWorksheetsChanged As Boolean
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem
        Dim oBudgetGroupParent As Agora.SYTAREL.VbmBudgetGroupItem
        Dim oContactUpdate As Agora.SYTAREL.VbmContact
        Dim oProfileItemUpdate As Agora.SYTAREL.VbmProfileItem
        Dim sGuidParent As String
        Dim sNameParent As String
        Dim oObjectStyleParent As Agora.SYTAREL.VbmBudgetObjectStyle
        Dim oStatusCodeItemCurrent As Agora.SYTAREL.VbmStatusCodeItem
        Dim oStatusCodeItemUpdate As Agora.SYTAREL.VbmStatusCodeItem
        Dim oWorksheetCurrent As Agora.SYTAREL.VbmBudgetWorksheet
        Dim oWorksheetUpdate As Agora.SYTAREL.VbmBudgetWorksheet
        Dim i As Integer

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        If Not ItemUpdate.Budget(Me.Connection).IsAudit Then
            Return True
        End If

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' UPDATE 
            oObjectStyleParent = Agora.SYTAREL.VbmBudgetObjectStyle.Group

            ' Parent fields on every record describe the group taken from ItemUpdate. This lookup
            ' runs even when the group did not change.
            oBudgetGroupParent = Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ItemUpdate.File.BudgetGroupGuid)
            sGuidParent = oBudgetGroupParent.Guid
            sNameParent = oBudgetGroupParent.Name

            ' The same variable is then reused for the stored file's group, so from here on
            ' oBudgetGroupParent is the old parent, and its Name feeds only the @PARENT record.
            ' sGuidParent and sNameParent were copied before the reuse, which is why this order
            ' matters.
            oBudgetGroupParent = Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ItemCurrent.File.BudgetGroupGuid)
            ' Insert secondary Audit Record.

            If ItemCurrent.File.BudgetGroupGuid <> ItemUpdate.File.BudgetGroupGuid Then
                ' The object name comes from ItemCurrent here, so if the file was also renamed in
                ' the same edit, this record still shows the old name.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemCurrent.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PARENT"
                oAuditItem.MessageValue2 = oBudgetGroupParent.Name
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Insert secondary Audit Record.

            If ItemCurrent.File.Name <> ItemUpdate.File.Name Then
                ' The rename record keeps the old name as its object name and the new name in
                ' MessageValue2, the same layout as for budgets and groups.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemCurrent.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@NAME"
                oAuditItem.MessageValue2 = ItemUpdate.File.Name
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemCurrent.File.ProfileGuid <> ItemUpdate.File.ProfileGuid Then
                ' Insert secondary Audit Record.

                oProfileItemUpdate = Me.Connection.Database.TableHandlers.Profile.FindByGuid(ItemUpdate.File.ProfileGuid)

                ' A cleared profile is still logged; when the lookup returns Nothing, the name and
                ' Guid values stay empty.
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@PROFILE"
                If oProfileItemUpdate IsNot Nothing Then
                    oAuditItem.MessageValue2 = oProfileItemUpdate.Name
                    oAuditItem.MessageValue3 = oProfileItemUpdate.Guid
                End If
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Insert secondary Audit Record.

            If ItemCurrent.File.FileStatusGuid <> ItemUpdate.File.FileStatusGuid Then
                ' The new status is looked up only when its Guid changed. A Nothing result makes
                ' reading its Name throw, which rolls back the batch.
                oStatusCodeItemUpdate = Me.Connection.Database.TableHandlers.FileStatus.FindByGuid(ItemUpdate.File.FileStatusGuid)
                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_STATUS"
                oAuditItem.MessageValue2 = oStatusCodeItemUpdate.Name
                oAuditItem.MessageValue3 = oStatusCodeItemUpdate.Guid
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Has the number of sheets changed?

            bWorksheetsChanged = (ItemCurrent.Workbook.Worksheets.Count <> ItemUpdate.Workbook.Worksheets.Count)

            ' The per-index code name comparison runs only when the counts match, so both
            ' collections have an element at each index i; the first mismatch ends the scan.
            ' Example: code names A,B,C against A,C,B differ at index 1, so bWorksheetsChanged
            ' becomes True.
            If bWorksheetsChanged = False Then
                ' Has any codename changed

                For i = 0 To ItemUpdate.Workbook.Worksheets.Count - 1
                    oWorksheetUpdate = ItemUpdate.Workbook.Worksheets(i)

                    ' Only CodeName is compared. A renamed SheetName or a changed TransferFileName
                    ' with unchanged code names writes no @WORKSHEET records.
                    bWorksheetsMatchingCodename = (ItemCurrent.Workbook.Worksheets(i).CodeName = oWorksheetUpdate.CodeName)

                    If bWorksheetsMatchingCodename = False Then
                        bWorksheetsChanged = True
                        Exit For
                    End If
                Next
            End If

            ' Either the number of sheets changed, or 
            ' any of the codenames changed, or both.

            If bWorksheetsChanged Then
                ' Insert Audit Record to illustrate the new Worksheet codenames.

                For i = 0 To ItemUpdate.Workbook.Worksheets.Count - 1
                    ' When anything changed, every sheet of the edited workbook is re-logged, not
                    ' just the differing ones, using the same CodeName#index#TransferFileName
                    ' layout as at insert. A workbook reduced to zero sheets writes no sheet
                    ' records.
                    oWorksheetUpdate = ItemUpdate.Workbook.Worksheets(i)

                    ' Insert Audit Record.

                    oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                              sGuidParent, sNameParent, oObjectStyleParent)
                    oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                    oAuditItem.MessageValue1 = "@WORKSHEET"
                    oAuditItem.MessageValue2 = oWorksheetUpdate.SheetName
                    oAuditItem.MessageValue3 = oWorksheetUpdate.CodeName & "#" & i.ToString & "#" & oWorksheetUpdate.TransferFileName
                    If Not Me.DatabaseInsert(oAuditItem, True) Then
                        GoTo _Failed
                    End If
                Next
            End If

            ' The notes-sheet change is judged on the two workbooks' NotesWorksheet values, but it
            ' is checked only when the caller passes NotesSheet, whose SheetName and CodeName
            ' supply the new values.
            If NotesSheet IsNot Nothing Then
                If ItemCurrent.Workbook.NotesWorksheet <> ItemUpdate.Workbook.NotesWorksheet Then
                    ' Insert Audit Record.

                    oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                            sGuidParent, sNameParent, oObjectStyleParent)
                    oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                    oAuditItem.MessageValue1 = "@BGT_NOTESHEET"
                    oAuditItem.MessageValue2 = ItemUpdate.Workbook.NotesWorksheet
                    ' An empty NotesWorksheet means the notes sheet was cleared, so both values
                    ' are stored empty; otherwise they come from the NotesSheet argument rather
                    ' than from ItemUpdate.
                    If ItemUpdate.Workbook.NotesWorksheet = "" Then
                        ' Reset by user.

                        oAuditItem.MessageValue2 = ""
                        oAuditItem.MessageValue3 = ""
                    Else
                        ' Updated by user.

                        oAuditItem.MessageValue2 = NotesSheet.SheetName
                        oAuditItem.MessageValue3 = NotesSheet.CodeName
                    End If
                    If Not Me.DatabaseInsert(oAuditItem, True) Then
                        GoTo _Failed
                    End If
                End If
            End If

            ' The contact change is detected on the Guid and logged even when the new contact
            ' cannot be found, in which case it has no name or Guid values.
            If ItemCurrent.File.ContactGuid <> ItemUpdate.File.ContactGuid Then
                ' Insert secondary Audit Record.

                oContactUpdate = Me.Connection.Database.TableHandlers.Contact.FindByGuid(ItemUpdate.File.ContactGuid)

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@CONTACT"
                If oContactUpdate IsNot Nothing Then
                    oAuditItem.MessageValue2 = oContactUpdate.DisplayNameFull
                    oAuditItem.MessageValue3 = oContactUpdate.Guid
                End If
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' Each date comparison below uses DateTime.Equals on ticks and stores the new value as
            ' 14-digit text.
            If Not ItemUpdate.File.DateDue.Equals(ItemCurrent.File.DateDue) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DUE_DATE"
                oAuditItem.MessageValue2 = ItemUpdate.File.DateDue.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If ItemCurrent.File.DispatchPath <> ItemUpdate.File.DispatchPath Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_PATH"
                oAuditItem.MessageValue2 = ItemUpdate.File.DispatchPath
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' The raw comment texts are compared, so a change only in line breaks counts. The
            ' stored value is the flattened new text.
            If ItemCurrent.File.Comments <> ItemUpdate.File.Comments Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@COMMENTS"
                oAuditItem.MessageValue2 = SytarelMain.oNeedle.String.ConvertMultilineToSingleLine(ItemUpdate.File.Comments)
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If Not ItemUpdate.File.DateDispatched.Equals(ItemCurrent.File.DateDispatched) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@DISPATCH_DATE"
                oAuditItem.MessageValue2 = ItemUpdate.File.DateDispatched.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If Not ItemUpdate.File.DateReceived.Equals(ItemCurrent.File.DateReceived) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_DATERECD"
                oAuditItem.MessageValue2 = ItemUpdate.File.DateReceived.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            If Not ItemUpdate.File.DateValidated.Equals(ItemCurrent.File.DateValidated) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@VALIDATED"
                oAuditItem.MessageValue2 = ItemUpdate.File.DateValidated.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If

            ' This overload tags a changed transfer date as @BGT_TRANSFER, while the insert
            ' overload uses @BGT_LASTTFER for the initial value.
            If Not ItemUpdate.File.DateTransferred.Equals(ItemCurrent.File.DateTransferred) Then
                ' Insert secondary Audit Record.

                oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemUpdate.File.Guid, ItemUpdate.File.Name, Agora.SYTAREL.VbmBudgetObjectStyle.Workbook, _
                                                          sGuidParent, sNameParent, oObjectStyleParent)
                oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Changed
                oAuditItem.MessageValue1 = "@BGT_TRANSFER"
                oAuditItem.MessageValue2 = ItemUpdate.File.DateTransferred.ToString("yyyyMMddHHmmss")
                If Not Me.DatabaseInsert(oAuditItem, True) Then
                    GoTo _Failed
                End If
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        ' One commit covers all records of this workbook edit.
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    ''' <summary>
    ''' Logs the creation of a user account. The numeric UserId, as text, serves as the object Guid,
    ''' and the user's SiteId goes in MessageValue2. No audit flag is checked; only a restore in
    ''' progress suppresses the entry.
    ''' </summary>
    Public Function LogInsert(ByVal ItemNew As Agora.SYTAREL.VbmUser) As Boolean
        Dim oAuditItem As Agora.SYTAREL.VbmAuditItem

        If Me.Connection.IsRestoreInProgress Then
            Return True
        End If

        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            ' Insert User.
            oAuditItem = New Agora.SYTAREL.VbmAuditItem(ItemNew.UserId.ToString(), ItemNew.UserName, Agora.SYTAREL.VbmBudgetObjectStyle.User)
            oAuditItem.MessageType = Agora.SYTAREL.VbmAuditMessageStyle.Created
            oAuditItem.MessageValue1 = "@CREATED"

            ' Insert Site.
            oAuditItem.MessageValue2 = ItemNew.SiteId

            If Not Me.DatabaseInsert(oAuditItem, True) Then
                GoTo _Failed
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

#Region "Database Layer Handlers"

#Region "Database Reader Helpers"

    ''' <summary>
    ''' Asks the database helper for the next value of the table's Id column; DatabaseInsert calls
    ''' it for every live entry.
    ''' </summary>
    Private Function GetNextId() As Integer
        Return Me.Connection.Database.SqlTableIntegerFieldNextGet("Id", Me.TableName)
    End Function

    ''' <summary>
    ''' Writes one audit row; every Log method and Restore add rows through here. With
    ''' IsGetNextIdRequired True, a fresh Id from GetNextId overwrites Item.Id, while Restore passes
    ''' False to keep the backed-up Id. Returns False after a rollback if Execute reports failure or
    ''' anything throws.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As Agora.SYTAREL.VbmAuditItem, _
                        Optional ByVal IsGetNextIdRequired As Boolean = True _
                        ) As Boolean
        Dim oSqlHandlerInsert As Agora.Needle.SqlHandlerInsert

        ' Opens and closes its own transaction pair on every call, so it also works without an
        ' outer pair, as in Restore and in the item overload of LogInsert.
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

        Try
            If IsGetNextIdRequired Then
                Item.Id = Me.GetNextId
            End If

            oSqlHandlerInsert = New Agora.Needle.SqlHandlerInsert(Me.TableName)
            ' The values carry no column names, so the order of the AddValue calls must follow the
            ' table's column order; ReadHelper reads the same columns back by name.
            oSqlHandlerInsert.AddValue(Item.Id, False)

            ' Outside a restore the logged time is the connection's current date and time, and
            ' Item.DateLogged is ignored. During a restore the backed-up time is kept, so
            ' historical dates come back unchanged.
            If Me.Connection.IsRestoreInProgress Then
                oSqlHandlerInsert.AddValue(Item.DateLogged, False)
            Else
                oSqlHandlerInsert.AddValue(Me.Connection.GetDateTime, False)
            End If

            oSqlHandlerInsert.AddValue(Item.ObjectGuid, False)
            oSqlHandlerInsert.AddValue(Item.ObjectName, False)
            ' Enums are stored as their integer values, and ReadHelper casts them back with CType.
            ' Renumbering VbmBudgetObjectStyle or VbmAuditMessageStyle would therefore change the
            ' meaning of rows already stored.
            oSqlHandlerInsert.AddValue(CInt(Item.ObjectType), False)

            oSqlHandlerInsert.AddValue(Item.ParentGuid, False)
            oSqlHandlerInsert.AddValue(Item.ParentName, False)
            oSqlHandlerInsert.AddValue(CInt(Item.ParentType), False)

            oSqlHandlerInsert.AddValue(CInt(Item.MessageType), False)

            ' Ensure that we truncate any messagevalues to 80 chars.

            oSqlHandlerInsert.AddValue(SytarelMain.oNeedle.String.Truncate(Item.MessageValue1, 80, 3), False)
            oSqlHandlerInsert.AddValue(SytarelMain.oNeedle.String.Truncate(Item.MessageValue2, 80, 3), False)
            oSqlHandlerInsert.AddValue(SytarelMain.oNeedle.String.Truncate(Item.MessageValue3, 80, 3), False)

            ' Likewise, the user name and site come from the backed-up item during a restore, and
            ' from SytarelMain.User otherwise, so Item.UserName is ignored for live entries.
            If Me.Connection.IsRestoreInProgress Then
                oSqlHandlerInsert.AddValue(Item.UserName, False)
                oSqlHandlerInsert.AddValue(Item.UserSiteId, False)
            Else
                oSqlHandlerInsert.AddValue(SytarelMain.User.UserName, False)
                oSqlHandlerInsert.AddValue(SytarelMain.User.SiteId, False)
            End If

            ' Execute receives the connection object and the product code; a False result takes
            ' the same rollback path as an exception.
            If Not oSqlHandlerInsert.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode) Then
                GoTo _Failed
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo _Failed
        End Try

        SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

        Return True

_Failed:

        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

        Return False
    End Function

    ''' <summary>
    ''' Maps the current row of rs into a new item by reading columns by name. It does not move the
    ''' cursor, so callers must advance it. TrimEnd drops trailing spaces from text columns, and the
    ''' three message values also turn any {cr}{lf} marker back into a line break.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As Recordset) As Agora.SYTAREL.VbmAuditItem
        Dim oItem As New Agora.SYTAREL.VbmAuditItem

        ' A DBNull in any of these columns makes its CInt, CDate or CStr conversion throw; the Try
        ' blocks in GetResultSingle and GetResultList catch it.
        oItem.Id = CInt(rs.Fields("Id").Value)
        oItem.DateLogged = CDate(rs.Fields("DateLogged").Value)

        oItem.ObjectGuid = CStr(rs.Fields("ObjectGuid").Value).TrimEnd
        oItem.ObjectName = CStr(rs.Fields("ObjectName").Value).TrimEnd
        oItem.ObjectType = CType(rs.Fields("ObjectType").Value, Agora.SYTAREL.VbmBudgetObjectStyle)

        oItem.ParentGuid = CStr(rs.Fields("ParentGuid").Value).TrimEnd
        oItem.ParentName = CStr(rs.Fields("ParentName").Value).TrimEnd
        oItem.ParentType = CType(rs.Fields("ParentType").Value, Agora.SYTAREL.VbmBudgetObjectStyle)

        oItem.MessageType = CType(rs.Fields("MessageType").Value, Agora.SYTAREL.VbmAuditMessageStyle)
        oItem.MessageValue1 = CStr(rs.Fields("MessageValue1").Value).TrimEnd.Replace("{cr}{lf}", vbCrLf)
        oItem.MessageValue2 = CStr(rs.Fields("MessageValue2").Value).TrimEnd.Replace("{cr}{lf}", vbCrLf)
        oItem.MessageValue3 = CStr(rs.Fields("MessageValue3").Value).TrimEnd.Replace("{cr}{lf}", vbCrLf)

        oItem.UserName = CStr(rs.Fields("UserName").Value).TrimEnd
        oItem.UserSiteId = CStr(rs.Fields("UserSiteId").Value).TrimEnd

        Return oItem
    End Function

    ''' <summary>
    ''' Returns the first row of SqlCommand's result, or Nothing when the result is empty or reading
    ''' fails. The Finally block wraps up the recordset on every path, including the early Returns.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As Agora.SYTAREL.VbmAuditItem
        Dim rs As Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)

            ' Opens a client-side keyset recordset with optimistic locking through the Fenteno
            ' wrapper; rs is passed in as Nothing and filled by the call.
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, _
                                                  SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, _
                                                  LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

            If rs.EOF Then
                Return Nothing
            End If

            Return Me.ReadHelper(rs)
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function

    ''' <summary>
    ''' Collects every row in recordset order, which is whatever ORDER BY the caller supplies.
    ''' Returns an empty list when there are no rows, but Nothing when an exception occurs, after
    ''' logging a warning that names the table.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As System.Collections.Generic.List(Of Agora.SYTAREL.VbmAuditItem)
        Dim rs As Recordset = Nothing
        Dim oResult As New System.Collections.Generic.List(Of Agora.SYTAREL.VbmAuditItem)

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)

            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, _
                                                  SqlCommand, False, CursorTypeEnum.adOpenKeyset, 0, _
                                                  LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

            ' Each pass reads the current row before MoveNext, so the loop ends cleanly at EOF,
            ' and an empty result adds nothing.
            While Not rs.EOF
                oResult.Add(Me.ReadHelper(rs))
                rs.MoveNext()
            End While

            Return oResult
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing
        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)
        End Try
    End Function
#End Region

#End Region

#Region "Database Persistence Layer"

    ''' <summary>
    ''' Writes the whole table, ordered by Id, as one element named TableNameBase with a Count
    ''' attribute and one Item child per row, each filled by the item's own Persist. Restore depends
    ''' on this layout: Count as the first attribute, followed by the Item elements.
    ''' </summary>
    Public Function Persist( _
    ByVal Writer As System.Xml.XmlTextWriter, _
    ByVal WorkingFolder As String _
    ) As Boolean Implements IBackupAndRestoreable.Persist
        Dim oList As System.Collections.Generic.List(Of Agora.SYTAREL.VbmAuditItem)
        Dim i As Integer

        oList = Me.GetResultList("SELECT * FROM " & Me.TableName & " ORDER BY Id")

        Writer.WriteStartElement(Me.TableNameBase)
        ' Count is written first, as the only attribute, because Restore reads it by position with
        ' GetAttribute(0).
        Writer.WriteAttributeString("Count", oList.Count.ToString)

        For i = 0 To oList.Count - 1
            Writer.WriteStartElement("Item")
            oList.Item(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next

        Writer.WriteEndElement()

        Return True
    End Function

    ''' <summary>
    ''' Reads the element written by Persist and reinserts each item through DatabaseInsert with
    ''' IsGetNextIdRequired False, so Ids, dates and users come from the backup while the connection
    ''' is in restore mode. Stops and returns False at the first failed insert; rows inserted before
    ''' it are not removed here.
    ''' </summary>
    Public Function Restore( _
    ByVal Reader As System.Xml.XmlTextReader, _
    ByVal BackupVersion As Integer, _
    ByVal WorkingFolder As String _
    ) As Boolean Implements IBackupAndRestoreable.Restore
        Dim oItem As Agora.SYTAREL.VbmAuditItem
        Dim iCount As Integer
        Dim iCounter As Integer
        Dim oStatusBar As Agora.Needle.GenericStatusBarDataItem = Nothing
        Dim sCaption As String = ""
        Dim i As Integer

        ' The reader is positioned on the table element, whose first attribute is the Count
        ' written by Persist. A count of zero skips the loop and returns True.
        iCount = CInt(Reader.GetAttribute(0))

        ' These two reads move the reader past the table element's start so that
        ' ReadStartElement("Item") finds the first item.
        Reader.Read()

        Reader.Read()

        For i = 0 To iCount - 1
            ' The status bar item and its caption are fetched once, on the first item, and the
            ' original caption is reused for every progress update.
            If oStatusBar Is Nothing Then
                oStatusBar = CType(Me.Connection.GEM.Active.frmStatus.StatusBarData.Items(0), Agora.Needle.GenericStatusBarDataItem)
                sCaption = oStatusBar.Text
            End If

            iCounter += 1

            ' Progress is refreshed on every 15th item, with the counter padded to the width of
            ' the total. Example: with 1200 items, item 15 shows the caption followed by " (
            ' 15/1200)".
            If (iCounter Mod 15) = 0 Then
                oStatusBar.Text = sCaption & " (" & iCounter.ToString.PadLeft(iCount.ToString.Length) & "/" & iCount.ToString & ")"
                Me.Connection.GEM.Active.frmStatus.Show()
            End If

            Reader.ReadStartElement("Item")

            oItem = New Agora.SYTAREL.VbmAuditItem

            ' The item reads its own fields from the Item element. ReadEndElement then closes it
            ' and leaves the reader at the next Item.
            oItem.Restore(Reader, BackupVersion, WorkingFolder)

            ' DatabaseInsert uses the restored date and user only because IsRestoreInProgress is
            ' set during a restore; without that flag, the current time and user would replace
            ' them.
            If Not Me.DatabaseInsert(oItem, False) Then Return False

            Reader.ReadEndElement()
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the same TableNameBase that Persist uses as the element name, so backup code can
    ''' match the element to this handler.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return Me.TableNameBase
        End Get
    End Property
#End Region

#Region "UI Customizations"

    ''' <summary>
    ''' Fills lv with the history of one object, newest entry first. The list is cleared before
    ''' filling, so an object without entries leaves it empty.
    ''' </summary>
    Public Sub BuildAuditReport(ByVal ObjectGuid As String, ByVal lv As ListView)
        Dim oList As System.Collections.Generic.List(Of Agora.SYTAREL.VbmAuditItem)
        Dim li As ListViewItem
        Dim i As Integer

        ' ORDER BY -Id sorts by descending Id, so the newest entry comes first. Single quotes in
        ' ObjectGuid are doubled so the value stays inside the SQL string literal.
        oList = Me.GetResultList("SELECT * FROM " & Me.TableName & " WHERE ObjectGuid='" & Replace(ObjectGuid, "'", "''") & "' ORDER BY -Id")

        lv.Items.Clear()

        li = Nothing

        For i = 0 To oList.Count - 1
            ' Each row shows the logged date, the item's text with line breaks replaced by spaces,
            ' and the user name followed by the site in parentheses.
            li = lv.Items.Add(oList.Item(i).DateLogged.ToString)
            li.SubItems.Add(oList.Item(i).ToString.Replace(vbCrLf, " "))
            li.SubItems.Add(oList.Item(i).UserName & "(" & oList.Item(i).UserSiteId & ")")
        Next
    End Sub

    ''' <summary>
    ''' Appends the object's history to a report print queue in ascending Id order, so the oldest
    ''' entry is printed first.
    ''' </summary>
    Public Sub UpdateQueue(ByRef LineQueue As System.Collections.Generic.Queue(Of Agora.SYTAREL.BudgetReportPrintCommand), ByVal ObjectGuid As String)
        Dim oList As System.Collections.Generic.List(Of Agora.SYTAREL.VbmAuditItem)
        Dim i As Integer

        oList = Me.GetResultList("SELECT * FROM " & Me.TableName & " WHERE ObjectGuid='" & Replace(ObjectGuid, "'", "''") & "' ORDER BY Id")

        ' The blank line and the bold, underlined @BGT_HISTORY heading are queued only when at
        ' least one entry exists, so objects without history add nothing to the report.
        If oList.Count <> 0 Then
            LineQueue.Enqueue(New Agora.SYTAREL.BudgetReportPrintCommand(Agora.SYTAREL.BudgetReportDocumentLineStyle.TextEmptyLine))
            LineQueue.Enqueue(New Agora.SYTAREL.BudgetReportPrintCommand(SytarelMain.oAgora.Translate("@BGT_HISTORY"), New System.Drawing.Font("Arial", 10.0!, (System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline))))

            For i = 0 To oList.Count - 1
                ' Each entry becomes one print command holding the logged date text and the item's
                ' text.
                LineQueue.Enqueue(New Agora.SYTAREL.BudgetReportPrintCommand(oList.Item(i).DateLogged.ToString, oList.Item(i).ToString, False))
            Next

        End If

    End Sub

#End Region

End Class

' Reads and writes user rows in the table given to the base constructor, and backs them up to and
' restores them from XML. Each row holds an id, a site id, a user name and a permission value.
' Reads go through GetResultSingle or GetResultList, which open a client-side recordset and map
' rows with ReadHelper. Each insert, update or delete runs in its own connection transaction. It
' changes the core table, records the last-update marker for users in the system table and writes
' a synchronisation record, and commits only if every step succeeds, otherwise rolling back.
' Restore reuses the insert in batch mode, so the marker and synchronisation record are written
' once after all items.
Imports System.Xml
Imports Agora.Needle

Public Class DatabaseHandlerUser
  Inherits DatabaseHandlerBase
  Implements IBackupAndRestoreable

#Region "Constructors & Destructors"
  ''' <summary>
  ''' Passes the connection index and the table name to the base class, which supplies the
  ''' Connection and TableName used by every query below.
  ''' </summary>
  Public Sub New(ByVal ConnectionIndex As Integer)
    MyBase.New(ConnectionIndex, "lasAG_GvbmUser")
  End Sub
#End Region

#Region "Helpers"
  ''' <summary>
  ''' Maps only the current row and never moves the cursor; callers do any MoveNext. Text columns
  ''' are trimmed at the end, so a padded value such as "ABC   " comes back as "ABC".
  ''' </summary>
  Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmUser
    Dim oItem As New VbmUser
    With oItem
      .UserId = CInt(rs.Fields("UserId").Value)
      .SiteId = CStr(rs.Fields("SiteId").Value).TrimEnd
      .UserName = CStr(rs.Fields("UserName").Value).TrimEnd
      .Permissions = CInt(rs.Fields("Permissions").Value)
    End With
    Return oItem
  End Function
  ''' <summary>
  ''' Returns the first matching row, or Nothing when no row matches or the read throws; the failure
  ''' is only logged, so callers see both cases the same way. The Finally block wraps up the
  ''' recordset on every path, including the early returns.
  ''' </summary>
  Private Function GetResultSingle(ByVal SqlCommand As String) As VbmUser
    Dim rs As ADODB.Recordset = Nothing
    Try
      'Open the recordset
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, _
                                             False, ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, ADODB.LockTypeEnum.adLockOptimistic, _
                                             ADODB.CursorLocationEnum.adUseClient, True)
      'Check for data
      If rs.EOF Then
        Return Nothing
      End If
      'Read the data
      Return ReadHelper(rs)
    Catch Ex As Exception
      oAgora.Debug.Warning("Failed to read records from table " & TableName, Ex.Message)
      Return Nothing
    Finally
      oAgora.Fenteno.RecordSetWrapup(rs)
    End Try
  End Function
  ''' <summary>
  ''' Collects every row in cursor order: no rows gives an empty list, while an exception gives
  ''' Nothing rather than a partial list.
  ''' </summary>
  Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmUser)
    Dim oList As New List(Of VbmUser)
    Dim rs As ADODB.Recordset = Nothing
    Try
      'Open the recordset
      oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
      oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, rs, SqlCommand, _
                                             False, ADODB.CursorTypeEnum.adOpenKeyset, _
                                             0, ADODB.LockTypeEnum.adLockOptimistic, _
                                             ADODB.CursorLocationEnum.adUseClient, True)
      'Read the data
      Do Until rs.EOF
        oList.Add(ReadHelper(rs))
        rs.MoveNext()
      Loop
      Return oList
    Catch Ex As Exception
      oAgora.Debug.Warning("Failed to read records from table " & TableName, Ex.Message)
      Return Nothing
    Finally
      oAgora.Fenteno.RecordSetWrapup(rs)
    End Try
  End Function
#End Region

#Region "Insert"
  ''' <summary>
  ''' DatabaseInsert sets UserId and SiteId on the item when they are empty, so the caller sees the
  ''' generated key after a successful Add.
  ''' </summary>
  Public Function Add(ByRef Item As VbmUser) As Boolean
    Return DatabaseInsert(Item, False)
  End Function
  ''' <summary>
  ''' All steps run between BeginTransaction and exactly one Commit or Rollback, and every failure
  ''' jumps to Exit_Try so nothing is committed partially. With IsBatchMode the system-table and
  ''' synchronisation writes are skipped and left to the caller.
  ''' </summary>
  Private Function DatabaseInsert(ByRef Item As VbmUser, Optional ByVal IsBatchMode As Boolean = False) As Boolean
    oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
    Try
      'Set the primary key
      If Item.UserId = 0 Then
        ' A zero id means no key has been assigned yet, so the next UserId value is taken from the
        ' table.
        Item.UserId = Connection.Database.SqlTableIntegerFieldNextGet("UserId", TableName)
      End If
      'Set the default site id
      If Item.SiteId = "" Then
        ' An empty site id defaults to the licensee number from the serialisation details;
        ' EnsureUserExists relies on this for the users it creates.
        Item.SiteId = oAgora.Direct.System.SerialisationDetailsGet.LicenseeNo
      End If
      'Insert core table
      Dim oHandlerInsert As New SqlHandlerInsert(TableName)
      ' No column names are given here, so the values follow the order UserId, SiteId, UserName,
      ' Permissions.
      oHandlerInsert.AddValue(Item.UserId, False)
      oHandlerInsert.AddValue(Item.SiteId, False)
      oHandlerInsert.AddValue(Item.UserName, False)
      oHandlerInsert.AddValue(Item.Permissions, False)
      If Not oHandlerInsert.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo Exit_Try
      'Insert audit record
      If Not Connection.Database.TableHandlers.Auditing.LogInsert(Item) Then GoTo Exit_Try
      'Update system table
      If Not IsBatchMode Then
        ' Outside batch mode, the update marker and synchronisation record are written inside the
        ' same transaction as the new row.
        If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.User) Then GoTo Exit_Try
        If Not Connection.WriteSynchronisationRecord Then GoTo Exit_Try
      End If
    Catch Ex As Exception
      oAgora.Debug.Warning(Ex.Message)
      GoTo Exit_Try
    End Try
    'Commit and exit
    oAgora.Fenteno.ConnectionCommit(Connection.Object)
    Return True
    'Handle errors
Exit_Try:
    ' Reached only by GoTo from a failed step or a caught exception; this undoes everything since
    ' BeginTransaction, including the audit record.
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function
#End Region

#Region "Delete"
  Public Function Delete(ByVal Item As VbmUser) As Boolean
    Return DatabaseDelete(Item)
  End Function
  ''' <summary>
  ''' The row is matched by UserId alone. SiteId and UserName go only into the audit entry, so Item
  ''' must carry them as well as the key.
  ''' </summary>
  Private Function DatabaseDelete(ByVal Item As VbmUser) As Boolean
    oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
    Try
      'Delete from core table
      Dim oHandlerDelete As New SqlHandlerDelete(TableName)
      oHandlerDelete.AddWhereValue("UserId", Item.UserId, "=")
      If Not oHandlerDelete.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo Exit_Try
      'Insert audit record
      If Not Connection.Database.TableHandlers.Auditing.LogDelete(True, Item.SiteId, Item.UserName, VbmBudgetObjectStyle.User) Then GoTo Exit_Try
      'Update system table
      If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.User) Then GoTo Exit_Try
      If Not Connection.WriteSynchronisationRecord Then GoTo Exit_Try
    Catch Ex As Exception
      oAgora.Debug.Warning(Ex.Message)
      GoTo Exit_Try
    End Try
    'Commit and exit
    oAgora.Fenteno.ConnectionCommit(Connection.Object)
    Return True
    'Handle errors
Exit_Try:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function
#End Region

#Region "Update"
  Public Function Update(ByVal Item As VbmUser) As Boolean
    Return DatabaseUpdate(Item)
  End Function
  ''' <summary>
  ''' Here the commit sits inside the Try, so an exception thrown by the commit itself also leads to
  ''' the rollback. UserId is used only as the WHERE key and is never changed, and no audit record
  ''' is written for an update.
  ''' </summary>
  Private Function DatabaseUpdate(ByVal Item As VbmUser) As Boolean
    oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
    Try
      'Update core table
      Dim oHandlerUpdate As New SqlHandlerUpdate(TableName)
      oHandlerUpdate.AddUpdateValue("SiteId", Item.SiteId)
      oHandlerUpdate.AddUpdateValue("UserName", Item.UserName)
      oHandlerUpdate.AddUpdateValue("Permissions", Item.Permissions)
      oHandlerUpdate.AddWhereValue("UserId", Item.UserId)
      If Not oHandlerUpdate.Execute(Connection.Object, Connection.FentenoProductCode) Then GoTo Exit_Try
      'Update the system table
      If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.User) Then GoTo Exit_Try
      If Not Connection.WriteSynchronisationRecord Then GoTo Exit_Try
      oAgora.Fenteno.ConnectionCommit(Connection.Object)
      Return True
    Catch Ex As Exception
      oAgora.Debug.Warning(Ex.Message)
      GoTo Exit_Try
    End Try
    'Handle errors
Exit_Try:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function
#End Region

#Region "Find Non-Primary Key"
  Public Function FindByUserId(ByVal UserId As Integer) As VbmUser
    Return GetResultSingle("SELECT * FROM " & TableName & " WHERE UserId=" & UserId)
  End Function
  Public Function FindByNameAndSiteId(ByVal UserName As String, ByVal SiteId As String) As VbmUser
    ' Single quotes in both values are doubled so a name containing an apostrophe stays inside its
    ' string literal; if several rows match, only the first is returned.
    Return GetResultSingle("SELECT * FROM " & TableName & " WHERE UserName='" & Replace(UserName, "'", "''") & "' AND SiteId='" & Replace(SiteId, "'", "''") & "'")
  End Function
#End Region

  ''' <summary>
  ''' Writes one element named after the table base name with a Count attribute, then one Item
  ''' element per user in UserId order, each filled by the user's own Persist. Restore reads this
  ''' layout back, taking Count from the first attribute and then expecting that many Item elements.
  ''' </summary>
  Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
    Dim oList As List(Of VbmUser) = GetResultList("SELECT * FROM " & TableName & " ORDER BY UserId")
    Writer.WriteStartElement(TableNameBase)
    Writer.WriteAttributeString("Count", oList.Count.ToString)
    For liLoop As Integer = 0 To oList.Count - 1
      Writer.WriteStartElement("Item")
      oList(liLoop).Persist(Writer, WorkingFolder)
      Writer.WriteEndElement()
    Next
    Writer.WriteEndElement()
    Return True
  End Function
  ''' <summary>
  ''' Expects the reader on the element written by Persist, whose first attribute is Count; a count
  ''' of 0 returns True without reading further.
  ''' </summary>
  Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
    Dim oStatusBar As GenericStatusBarDataItem = Nothing
    Dim lsStatusBarText As String = ""
    Dim liCount As Integer = CInt(Reader.GetAttribute(0))
    Dim liInsertCount As Integer
    Dim oItem As VbmUser = Nothing
    If liCount = 0 Then Return True
    ' The two reads step past the start element so the reader reaches the first Item element.
    Reader.Read()
    Reader.Read()
    For liLoop As Integer = 0 To liCount - 1
      ' The status bar item is fetched on the first pass only, and its original text is kept so
      ' the progress suffix can be rebuilt each time.
      If oStatusBar Is Nothing Then
        oStatusBar = CType(Connection.GEM.Active.frmStatus.StatusBarData.Items(0), GenericStatusBarDataItem)
        lsStatusBarText = oStatusBar.Text
      End If
      liInsertCount += 1
      ' Progress shows every 15 items, padded to the width of the total. With 120 items, item 15
      ' shows "( 15/120)", because "15" is padded to three characters.
      If liInsertCount Mod 15 = 0 Then
        oStatusBar.Text = lsStatusBarText & " (" & liInsertCount.ToString.PadLeft(liCount.ToString.Length) & "/" & liCount.ToString & ")"
        Connection.GEM.Active.frmStatus.Show()
      End If
      Reader.ReadStartElement("Item")
      oItem = New VbmUser
      oItem.Restore(Reader, BackupVersion, WorkingFolder)
      ' Each item is inserted in batch mode, so each insert commits its own transaction without
      ' the system and synchronisation writes. A failed insert ends the restore with False, and
      ' items inserted before it stay committed.
      If Not DatabaseInsert(oItem, True) Then Return False
      Reader.ReadEndElement()
    Next
    'Update system table
    If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.User) Then GoTo Exit_Try
    If Not Connection.WriteSynchronisationRecord Then GoTo Exit_Try
    Return True
' Reached when the final system-table or synchronisation write fails; the rows inserted in the
' loop were committed by their own transactions.
Exit_Try:
    oAgora.Fenteno.ConnectionRollback(Connection.Object)
    Return False
  End Function
  ''' <summary>
  ''' The name used for this backup section is the same table base name that Persist writes as its
  ''' element.
  ''' </summary>
  Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
    Get
      Return TableNameBase
    End Get
  End Property
  ''' <summary>
  ''' Looks the user up by name and site. A new user gets PermissionsApply of the two masks over 0,
  ''' and an existing one gets them over its stored permissions. On success VbmUser is replaced by
  ''' the stored record and its permissions are returned; on an exception 0 is returned and VbmUser
  ''' is left as passed.
  ''' </summary>
  Public Function SafeUpdate(ByRef VbmUser As VbmUser, ByVal MaskNormal As Integer, ByVal MaskGrey As Integer) As Integer
    Dim oUser As VbmUser = Me.FindByNameAndSiteId(VbmUser.UserName, VbmUser.SiteId)
    Try
      'Create user if required
      If oUser Is Nothing Then
        oUser = New VbmUser
        oUser.UserName = VbmUser.UserName
        oUser.SiteId = VbmUser.SiteId
        oUser.Permissions = SecuritySettings.PermissionsApply(MaskNormal, MaskGrey, 0)
        DatabaseInsert(oUser)
        'Update the user
      Else
        oUser.Permissions = SecuritySettings.PermissionsApply(MaskNormal, MaskGrey, oUser.Permissions)
        DatabaseUpdate(oUser)
      End If
    Catch ex As Exception
      oAgora.Debug.Warning(oNeedle.String.DebugMessageBuild("Error updating user", ex.Message, VbmUser.UserName, MaskNormal.ToString, MaskGrey.ToString))
      Return 0
    End Try
    'Return the updated record
    VbmUser = oUser
    Return oUser.Permissions
  End Function
  ''' <summary>
  ''' Builds a plain-text report of all users sorted by site and then name. It has a translated
  ''' title, a header with 15-wide site and user columns, a 104-dash rule and one line per user. A
  ''' legend follows, underlined with as many dashes as its translated title has characters, so the
  ''' underline fits every language.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim lsText As New System.Text.StringBuilder
    Dim oList As List(Of VbmUser) = GetResultList("SELECT * FROM " & TableName & " ORDER BY SiteId, UserName")
    'Header
    lsText.Append(oAgora.Translate("@REPORT_USER").ToUpper)
    lsText.Append(vbNewLine)
    lsText.Append(vbNewLine)
    lsText.Append(oAgora.Translate("@SITE_CODE").PadRight(15) & " " & _
               oAgora.Translate("@USER_NAME").PadRight(15) & "  " & _
               SecuritySettings.ConvertPermissionToReportHeader)
    lsText.Append(vbNewLine)
    lsText.Append(New String("-"c, 104))
    lsText.Append(vbNewLine)
    'Detail
    For liLoop As Integer = 0 To oList.Count - 1
      Dim oItem As VbmUser = oList(liLoop)
      lsText.Append(oItem.SiteId.PadRight(15))
      lsText.Append(" ")
      lsText.Append(oItem.UserName.PadRight(15))
      lsText.Append(" ")
      lsText.Append(SecuritySettings.ConvertPermissionToReportValue(oItem.Permissions))
      lsText.Append(vbNewLine)
    Next
    'Legend
    lsText.Append(vbNewLine)
    lsText.Append(oAgora.Translate("@CHART_LEGEND").ToUpper)
    lsText.Append(vbNewLine)
    lsText.Append(New String("-"c, oAgora.Translate("@CHART_LEGEND").Length))
    lsText.Append(vbNewLine)
    lsText.Append(SecuritySettings.ConvertPermissionToReportLegend)
    'Return result
    Return lsText.ToString
  End Function
  ''' <summary>
  ''' Returns Nothing rather than an empty list if the read fails.
  ''' </summary>
  Public Function FindList() As List(Of VbmUser)
    Return GetResultList("SELECT * FROM " & TableName & " ORDER BY UserId")
  End Function
  ''' <summary>
  ''' Returns the stored user for this name and site, or adds one with only the name set and returns
  ''' Nothing if that insert fails. SiteId is used only for the lookup, because DatabaseInsert gives
  ''' the new row the licensee number and a generated id.
  ''' </summary>
  Public Function EnsureUserExists(ByVal UserName As String, ByVal SiteId As String) As VbmUser
    Dim oUser As VbmUser = FindByNameAndSiteId(UserName, SiteId)
    If oUser Is Nothing Then
      oUser = New VbmUser
      oUser.UserName = UserName
      If Not Add(oUser) Then
        oAgora.Debug.Warning("Unable to add user", oUser.UserName)
        Return Nothing
      End If
    End If
    Return oUser
  End Function
End Class

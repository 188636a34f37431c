' Prepares the database behind one connection for the application's tables. It loads a table
' script from config and splits it into statements, creates the tables when the system table is
' missing, tests with trial statements whether the connection can create, write, read and remove
' data, and upgrades older schema versions. EnsureTablesExist drives the structural path inside
' one transaction: it fills TableNames and the cached statements, checks permissions, then either
' creates the tables or reads the stored version and runs the structure upgrade chain.
' EnsureSchemaVersionCurrentForData is a separate data pass, run through the table handlers in its
' own transaction. The cached script, TableNames, the budget statement index and the status-window
' fields are shared state, so WipeTables and the temporary-table script rely on an earlier
' EnsureTablesExist call having loaded the script.
Imports System.Text
Imports Agora.Needle
Imports Agora.Engine
Imports ADODB

''' <summary>
''' Creates, checks and upgrades the SYTAREL tables for one connection, using a table script taken
''' from config.
''' </summary>
Public Class DatabaseHandlerEnvironment

  Inherits DatabaseHandlerBase

  ''' <summary>
  ''' The Agora user the tree of this database is shown for; the engine identifies users by
  ''' name, so this is the logged-on user's name ("" before logon).
  ''' </summary>
  Public ReadOnly Property AgoraUserGuid() As String
    Get
      If SytarelMain.User Is Nothing Then Return ""
      Return SytarelMain.User.UserName
    End Get
  End Property

  ''' <summary>
  ''' Statements of the config script after splitting on GO and trimming. It is loaded once and then
  ''' reused. On SQL Server, EnsureTableNamesExist rewrites its CREATE TABLE entries in place, so
  ''' later readers see the rewritten text.
  ''' </summary>
  Dim ConfigTableScript() As String
  ''' <summary>
  ''' Filled from the script's DROP TABLE statements, in script order. Entry 0 is treated as the
  ''' system table by the permission check, IsSystemTableExists and GetSchemaName, so the order of
  ''' the DROP statements in config decides which table that is.
  ''' </summary>
  Dim TableNames As New List(Of String)
  ''' <summary>
  ''' Exposed through DatabaseModelSuperFieldCount; nothing in this class changes it from 3.
  ''' </summary>
  Dim _DatabaseModelSuperFieldCount As Integer = 3
  ''' <summary>
  ''' Position in ConfigTableScript of the budget table's CREATE TABLE statement. The
  ''' temporary-table property reads 0 as not yet set.
  ''' </summary>
  Dim _BudgetTableIndex As Integer
  ''' <summary>
  ''' Folder prefix of the connection's database, up to and including the last backslash. It is
  ''' computed once, the first time a CREATE TABLE statement is seen on SQL Server.
  ''' </summary>
  Dim _SystemDatabase As String
  ''' <summary>
  ''' Target version of both upgrade chains. A stored version above it is refused by
  ''' EnsureSchemaVersionCurrentForData.
  ''' </summary>
  Public Const SchemaVersionCurrentlySupported As Integer = 3
  ''' <summary>
  ''' Progress-window state shared by the upgrade methods and StatusFormUpdate. Each upgrade method
  ''' builds new instances before its first StatusFormUpdate call and clears StatusBarData when it
  ''' finishes.
  ''' </summary>
  Dim StatusBarData As GenericStatusBarData = Nothing
  Dim frmStatus As GenericStatusBar = Nothing
  Dim myLabelTask As GenericStatusBarDataItem = Nothing
  Dim myLabel As GenericStatusBarDataItem = Nothing
  Dim myBar As GenericStatusBarDataItem = Nothing

  Public Sub New(ByVal ConnectionIndex As Integer)

    MyBase.New(ConnectionIndex, "")

  End Sub

  Public ReadOnly Property DatabaseModelSuperFieldCount() As Integer
    Get
      Return _DatabaseModelSuperFieldCount
    End Get
  End Property

  Public ReadOnly Property SystemDatabase() As String
    Get
      Return _SystemDatabase
    End Get
  End Property


#Region " Table Handlers "

  Public ReadOnly Property TableHandlers() As DatabaseHandlerEnvironmentTableHandler
    Get
      ' Looked up from SytarelMain by this connection's index on every access rather than held in
      ' a field.
      Return SytarelMain.TableHandlers(ConnectionIndex)
    End Get
  End Property

#End Region

#Region " Database creation and schema upgrade "

  ''' <summary>
  ''' Returns Failed when the script is missing, table creation or an upgrade step fails, or the
  ''' user declines the upgrade. Returns CriticalError when a permission check fails or the stored
  ''' version cannot be read. ErrorMessage is set only for permission failures. Each path after the
  ''' transaction opens ends in a commit or a rollback.
  ''' </summary>
  Public Function EnsureTablesExist( _
    ByRef ErrorMessage As String) _
  As SytarelReturnStatus
    ' Create the tables, if they don't exist
    ' If the schema version is too old, attempt to update it
    Dim SchemaVersionCurrent As Integer

    ' Table names must be known before anything else, because the existing-table permission test
    ' and both schema lookups use TableNames(0).
    If Not EnsureTableNamesExist() Then
      Return SytarelReturnStatus.Failed
    End If

    ' A failure here returns before the transaction is opened, so there is nothing to roll back.
    If Connection.ExpandCount = 0 Then
      If Not CheckConnectionDatabasePermissions() = True Then
        ErrorMessage = SytarelMain.oAgora.Translate("@USER_PERMISS")
        Return SytarelReturnStatus.CriticalError
      End If
    End If

    Try

      ' The transaction covers table creation and every structural upgrade step, so a failure part
      ' way leaves the database as it was.
      oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

      ' Besides answering, IsSystemTableExists stores the schema name on the connection, which
      ' FixTableName and SchemaVersionGet then use.
      If Not Me.IsSystemTableExists Then
        ' Create the tables
        If Not Me.CreateTables() Then
          GoTo ErrHandler
        End If
        ' On SQL Server the schema name was empty while the tables were created, so FixTableName
        ' left their names unqualified. It is read again here so that later statements can qualify
        ' names.
        Me.Connection.DatabaseSchemaName = GetSchemaName()
      Else
        If Not Connection.IsRestoreInProgress Then
          ' If one is being restored, then don't do consistency checks
          ' Otherwise check the database permissions with the current schema name
          If Connection.ExpandCount = 0 Then
            If Not CheckConnectionDatabasePermissionsExisting() = True Then
              ErrorMessage = SytarelMain.oAgora.Translate("@USER_PERMISS")
              GoTo CriticalError
            End If
          End If

          ' SchemaVersionGet gives -1 when there is no SchemaVersion row, the query fails or the
          ' value is not a number.
          SchemaVersionCurrent = SchemaVersionGet()

          If SchemaVersionCurrent = -1 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@UPGRADE_TERM", SytarelMain.ProjectDisplayName), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            GoTo CriticalError
          End If

          ' Only older versions are handled. A stored version above the supported one falls
          ' through to the commit unchanged here.
          If SchemaVersionCurrent < SchemaVersionCurrentlySupported Then
            ' Try to upgrade to the current schema

            If SytarelMain.SafeMessage( _
            SytarelMain.oAgora.Translate("@UPGRADE_CONT?"), _
              "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) _
            <> DialogResult.Yes Then
              ' Declining the prompt rolls back and returns Failed, not CriticalError.
              GoTo ErrHandlerRollBack
            End If

            ' The steps chain: a database at version 1 runs the 1-to-2 step, the counter becomes
            ' 2, and the 2-to-3 block below runs too. A database at 2 runs only the second block.
            If SchemaVersionCurrent = 1 Then
              If UpgradeSchemaFrom1To2ForStructure() = False Then GoTo ErrHandlerRollBack
              SchemaVersionCurrent = 2
            End If

            If SchemaVersionCurrent = 2 Then
              ' The 2-to-3 structure step issues no statements and returns True, so at this stage
              ' only the local counter moves.
              If UpgradeSchemaFrom2To3ForStructure() = False Then GoTo ErrHandlerRollBack
              SchemaVersionCurrent = 3
            End If

          End If

        End If

      End If

      oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

      Return SytarelReturnStatus.Succeeded

    Catch ex As Exception
      ' An exception falls out of the Try to the ErrHandler label. It logs, then runs straight on
      ' into the rollback below.
      oAgora.Debug.Warning(ex.Message)
    End Try

' No Return separates ErrHandler from ErrHandlerRollBack, so both labels end in the same rollback
' and the Failed status.
ErrHandler:

    oAgora.Debug.Warning("Can't create tables")

ErrHandlerRollBack:

    oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

    Return SytarelReturnStatus.Failed

    ' Special return, for trying to open a connection which has the incorrect schema version
    ' Meaning it's of no use, a project specific error message has been generated
CriticalError:

    ' Same rollback as above, but reported as CriticalError so the caller can tell that this
    ' connection is unusable.
    oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

    Return SytarelReturnStatus.CriticalError

  End Function

  ''' <summary>
  ''' Tests the rights needed to build tables by creating a scratch table, inserting a row, counting
  ''' rows and dropping the table. Each step runs in its own Try and sets its own flag, so a failed
  ''' step does not stop the later ones. The result is True only when all four flags are set.
  ''' Otherwise a table of the four flags is logged as an error.
  ''' </summary>
  Private Function CheckConnectionDatabasePermissions() As Boolean
    Const tn As String = "lasAG_PermTest"
    ' The serialised current time makes the scratch name differ from one probe to the next.
    Dim TableName As String = tn & oNeedle.GetSerialisedString(Now)
    Dim Create As Boolean = False
    Dim Drop As Boolean = False
    Dim Query As Boolean = False
    Dim Write As Boolean = False

    Dim sb As StringBuilder

    Try
        ' Only the column type differs per engine: nvarchar on SQL Server, VARCHAR2 on Oracle.
        Select Case oAgora.Direct.Fenteno.Product.ConnectionEngine
            Case csEngineConstants.LS_CONNECTION.IS_MSSQL
                oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, "CREATE TABLE " & TableName & " (Name nvarchar(4))", False)
            Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, "CREATE TABLE " & TableName & " (Name VARCHAR2(4))", False)
        End Select
        Create = True
      Catch ex As Exception
        oAgora.Debug.Log("Can't create table", ex.Message)
    End Try

    Try
      ' This runs even if the create failed; it then simply fails and leaves Write False.
      oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, "INSERT INTO " & TableName & " VALUES ('Test')", False)
      Write = True
    Catch ex As Exception
      oAgora.Debug.Log("Can't write table", ex.Message)
    End Try

    Try
      oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, "SELECT COUNT(*) FROM " & TableName, False)
      Query = True
    Catch ex As Exception
      oAgora.Debug.Log("Can't read table", ex.Message)
    Finally
      ' The drop sits in Finally, so it is attempted whether or not the count succeeded.
      Try
        oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, "DROP TABLE " & TableName, False)
        Drop = True
      Catch ex As Exception
        oAgora.Debug.Log("Can't drop table", ex.Message)
      End Try
    End Try

    ' Example: create and drop succeed but the insert and count fail. The log then shows Write
    ' False and Read False, and the method returns False.
    If Not (Create And Drop And Query And Write) Then
      sb = New StringBuilder
      sb.AppendLine("Permissions:")
      sb.AppendLine("Create".PadRight(20) & Create.ToString)
      sb.AppendLine("Drop".PadRight(20) & Drop.ToString)
      sb.AppendLine("Write".PadRight(20) & Write.ToString)
      sb.AppendLine("Read".PadRight(20) & Query.ToString)
      oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_ERROR, sb.ToString)
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Tests the rights on tables that already exist. It adds one row to the schema-qualified first
  ''' table, reads the table, and deletes that row again by its Name value. The INSERT gives two
  ''' values, so it fits only a first table with a leading Name column and one more column. It
  ''' returns True only when the write, the read and the delete all succeed.
  ''' </summary>
  Private Function CheckConnectionDatabasePermissionsExisting() As Boolean
    Dim sb As StringBuilder
    Dim TestData As String
    Dim Write As Boolean = False
    Dim Query As Boolean = False
    Dim Drop As Boolean = False

    ' Queries the first table, not a perfect check, but lasAG_GvbmStatus won't be written to so nicely

    If TableNames.Count = 0 Then Return False

    ' Without a schema name the table cannot be qualified. False here makes EnsureTablesExist
    ' report a permission CriticalError.
    If Connection.DatabaseSchemaName = "" Then
      oAgora.Debug.Warning("Schema details not set")
      Return False
    End If

    ' Assume TableNames(0) is the main System table, that we have Write permissions to it
    Dim Table As String = Connection.DatabaseSchemaName & "." & TableNames(0)
    ' The user name and timestamp make the Name value specific to this probe, so the later DELETE
    ' removes only the probe row.
    TestData = "PermTest" & User.UserName & oNeedle.GetSerialisedString(Now)
    ' Single quotes are doubled so that a user name containing an apostrophe does not end the SQL
    ' literal early.
    TestData = TestData.Replace("'", "''")

    Try

      oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, _
        "INSERT INTO " & Table & " VALUES ('" & TestData & "', 'Test')", False)

      Write = True

    Catch ex As Exception
      oAgora.Debug.Log("Can't write table", ex.Message)
    End Try

    Try

      oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, "SELECT Name FROM " & Table, False)

      Query = True

    Catch ex As Exception

      oAgora.Debug.Log("Can't read table", ex.Message)

    Finally

      ' The delete sits in Finally, so the probe row is removed even if the read threw.
      Try

        oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, _
          "DELETE FROM " & Table & " WHERE Name='" & TestData & "'", False)

        Drop = True

      Catch ex As Exception
        oAgora.Debug.Log("Can't drop table", ex.Message)
      End Try

    End Try

    ' Delete is reported in the Drop flag. All three must be True for the check to pass.
    If Not (Query And Write And Drop) Then
      sb = New StringBuilder
      sb.AppendLine("Permissions:")
      sb.AppendLine("Write".PadRight(20) & Write.ToString)
      sb.AppendLine("Read".PadRight(20) & Query.ToString)
      sb.AppendLine("Delete".PadRight(20) & Drop.ToString)

      oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_ERROR, sb.ToString)
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Returns True at once when the connection already has a schema name. On SQL Server, existence
  ''' means GetSchemaName found the first table in INFORMATION_SCHEMA, so an empty name means no
  ''' tables. On Oracle the schema name is the login's user name and is set whether or not tables
  ''' exist, so USER_TABLES is queried separately. For any other engine the answer is False.
  ''' </summary>
  Private Function IsSystemTableExists() As Boolean
    Dim rs As New Recordset

    If Connection.DatabaseSchemaName <> "" Then
      ' Schema already ensured to be OK, since tables exist
      Return True
    End If

    Try

      Select Case oAgora.Direct.Fenteno.Product.ConnectionEngine
        Case csEngineConstants.LS_CONNECTION.IS_MSSQL

          Me.Connection.DatabaseSchemaName = GetSchemaName()

          If Me.Connection.DatabaseSchemaName = "" Then
            Return False
          End If

          Return True

        Case csEngineConstants.LS_CONNECTION.IS_ORACLE

          Me.Connection.DatabaseSchemaName = GetSchemaName()

          ' The name is upper-cased because Oracle's dictionary holds unquoted identifiers in
          ' upper case.
          oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, "SELECT TABLE_NAME FROM USER_TABLES WHERE TABLE_NAME = '" & TableNames(0).ToUpper & "'", _
            False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)
          If Not rs Is Nothing AndAlso Not rs.EOF Then
            If Not IsDBNull(rs.Fields(0).Value) Then
              Return True
            End If
          End If

          Return False

        Case Else
          Return False

      End Select

    Catch ex As Exception
      oAgora.Debug.Warning("Can't check system table", ex.Message)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' On SQL Server the result is the schema owning the first table, or "" when that table does not
  ''' exist yet. On Oracle it is the current user from USER_USERS, whatever tables exist. For other
  ''' engines it is "". The recordset is wrapped up in Finally on every return path.
  ''' </summary>
  Private Function GetSchemaName() As String

    Dim rs As New Recordset

    Try
      Select Case oAgora.Direct.Fenteno.Product.ConnectionEngine
        Case csEngineConstants.LS_CONNECTION.IS_MSSQL

          ' Audit means it might be on another database
          oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, _
           "SELECT TABLE_SCHEMA FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME='" & TableNames(0) & "'", _
           False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

          If Not rs Is Nothing AndAlso Not rs.EOF Then
            If Not IsDBNull(rs.Fields(0).Value) Then
              Return rs.Fields(0).Value
            End If
          End If

          Return ""

        Case csEngineConstants.LS_CONNECTION.IS_ORACLE

          oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, _
           "SELECT USERNAME FROM USER_USERS", _
           False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

          If Not rs Is Nothing AndAlso Not rs.EOF Then
            If Not IsDBNull(rs.Fields(0).Value) Then
              Return rs.Fields(0).Value
            End If
          End If

          Return ""

        Case Else
          Return ""

      End Select

    Finally

      oAgora.Fenteno.RecordSetWrapup(rs)

    End Try

  End Function

  ''' <summary>
  ''' Once the array is loaded, later calls return at once without reading config again. The text is
  ''' split by replacing GO with @ and splitting on @. For example, "DROP TABLE A GO CREATE TABLE A
  ''' (x int) GO" yields "DROP TABLE A", "CREATE TABLE A (x int)" and an empty piece, which
  ''' ArrayEmptyRemove is relied on to drop.
  ''' </summary>
  Private Function LoadConfigTableScript() As Boolean

    If Me.ConfigTableScript IsNot Nothing Then
      Return True
    End If

    Dim script As String = oAgora.Direct.Store.Config.ValueGet( _
    "CREATETABLES", Connection.ConfigTableCategory, _
    "lasAG_GVBM", "", True)

    Dim arr() As String

    ' An empty config value leaves the array Nothing, so the next call reads config again.
    If script = "" Then Return False

    ' The replacement is case-sensitive, so only the upper-case separator splits statements.
    arr = script.Replace("GO", "@").Split("@".ToCharArray)

    For i As Integer = 0 To arr.Length - 1
      arr(i) = arr(i).Trim
    Next

    oNeedle.String.ArrayEmptyRemove(arr)

    ConfigTableScript = arr

    Return True
  End Function

  ''' <summary>
  ''' Runs its loop only while TableNames is empty. It records table names, rewrites CREATE TABLE
  ''' statements on SQL Server, and finds the budget table's statement for the temporary-table
  ''' property.
  ''' </summary>
  Private Function EnsureTableNamesExist() As Boolean

    If TableNames.Count <> 0 Then Return True

    If Not LoadConfigTableScript() Then Return False

    Const BudgetTable As String = "lasAG_GvbmBudget"

    For i As Integer = 0 To ConfigTableScript.Length - 1
      Dim line As String = ConfigTableScript(i)
      ' Substring(11) skips "DROP TABLE " (11 characters), so "DROP TABLE lasAG_GvbmSystem" yields
      ' "lasAG_GvbmSystem".
      If line.ToUpper.StartsWith("DROP TABLE") Then
        TableNames.Add(line.Substring(11).Trim)
      ElseIf line.ToUpper.StartsWith("CREATE TABLE") Then

        If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = csEngineConstants.LS_CONNECTION.IS_MSSQL Then
          ' Needs to set the connection database to make sure all versions of Gvbm are using the same db
          If _SystemDatabase = "" Then
            ' Retrieve the .MDF path
            _SystemDatabase = oAgora.Direct.LocalClient.Engine.Connection.GetDatabase(Connection.AlchemyConnectionIndex)
            ' The result keeps everything up to and including the last backslash. For example,
            ' "C:\Data\x.mdf" gives "C:\Data\". With no backslash, LastIndexOf returns -1 and the
            ' result is "".
            _SystemDatabase = _SystemDatabase.Substring(0, _SystemDatabase.LastIndexOf("\") + 1)
          End If

          ' Offset 13 is just past "CREATE TABLE ". With prefix "C:\Data\", "CREATE TABLE T (x
          ' int)" becomes "CREATE TABLE 'C:\Data\T (x int)". The next line puts a quote before the
          ' character ahead of "(", giving "CREATE TABLE 'C:\Data\T' (x int)".
          ConfigTableScript(i) = ConfigTableScript(i).Insert(13, "'" & _SystemDatabase)
          ConfigTableScript(i) = ConfigTableScript(i).Insert(ConfigTableScript(i).IndexOf("("c) - 1, "'")
        End If

        ' The compare uses the unmodified copy in line, so offset 13 still points at the table
        ' name after the Alchemy rewrite above. The name must be followed by "(", so only the
        ' budget table itself matches, not a longer name that starts with it.
        If line.Substring(13, BudgetTable.Length).ToUpper = BudgetTable.ToUpper AndAlso _
          line.Substring(13 + BudgetTable.Length).Trim.StartsWith("(") Then
          _BudgetTableIndex = i
        End If

      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Runs every statement, schema-qualified by FixTableName, in script order. A failing statement
  ''' other than CREATE TABLE is ignored; a DROP TABLE against a fresh database is one case. A
  ''' failing CREATE TABLE stops the run, and EnsureTablesExist then rolls back.
  ''' </summary>
  Private Function CreateTables() As Boolean
    If Not LoadConfigTableScript() Then Return False

    For i As Integer = 0 To ConfigTableScript.Length - 1
      If Not oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, FixTableName(ConfigTableScript(i)), False) Then
        If ConfigTableScript(i).ToUpper.StartsWith("CREATE TABLE") Then
          oAgora.Debug.Warning("Error running createtables script", ConfigTableScript(i))
          Return False
        End If
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Inserts the schema name just after the first " TABLE " (7 characters). With schema APP, "DROP
  ''' TABLE X" has " TABLE " at index 4, so the text goes in at 11: "DROP TABLE APP.X". Statements
  ''' without " TABLE ", or with no schema name set, come back unchanged.
  ''' </summary>
  Private Function FixTableName(ByVal ConfigTableScript As String) As String
    If Connection.DatabaseSchemaName = "" Then Return ConfigTableScript
    Dim Index As Integer = ConfigTableScript.ToUpper.IndexOf(" TABLE ")
    If Index = -1 Then Return ConfigTableScript

    Return ConfigTableScript.Insert(Index + Len(" TABLE "), Connection.DatabaseSchemaName & ".")

  End Function

  ''' <summary>
  ''' Runs the first CREATE TABLE statement that contains the name followed by "(" or by a quote.
  ''' The quote case fits the SQL Server form rewritten by EnsureTableNamesExist. The statement is
  ''' not passed through FixTableName. It returns True both on success and when no statement
  ''' matches.
  ''' </summary>
  Private Function CreateTable(ByVal TableName As String) As Boolean
    Dim Err As Exception = Nothing

    If Not LoadConfigTableScript() Then Return False

    For i As Integer = 0 To ConfigTableScript.Length - 1
      If ConfigTableScript(i).ToUpper.StartsWith("CREATE TABLE") Then
        Dim Index As Integer = ConfigTableScript(i).ToUpper.IndexOf(TableName.ToUpper)
        If Index <> -1 Then
          If ConfigTableScript(i).Substring(Index + TableName.Length).Trim.StartsWith("(") Or _
            ConfigTableScript(i).Substring(Index + TableName.Length).Trim.StartsWith("'") Then
            ' Get out of first one
            If Not oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, ConfigTableScript(i), _
             Err, False) Then
              oAgora.Debug.Warning("Can't create table", _
                TableName, ConfigTableScript(i), Err.Message)
              Return False
            End If
            Return True
          End If
        End If
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Returns MAX of the field plus one; a largest value of 41 gives 42. On an empty table MAX
  ''' yields NULL, which cannot be assigned to an Integer. The empty Catch keeps Value at 0, so the
  ''' result is 1. If the query cannot be opened the method returns 0, not 1.
  ''' </summary>
  Public Function SqlTableIntegerFieldNextGet(ByVal FieldName As String, ByVal TableName As String) As Integer
    Dim sql As String = "SELECT MAX(" & FieldName & ") FROM " & TableName
    Dim RS As Recordset = Nothing
    Dim Value As Integer = 0

    Try
      If Not oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, RS, sql, _
        False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True) Then
        oAgora.Debug.Warning("Can't find max value", FieldName, TableName, sql)
        oAgora.Fenteno.RecordSetWrapup(RS)
        SqlTableIntegerFieldNextGet = Value
        Exit Function
      End If

      If RS.RecordCount > 0 Then
        Value = RS.Fields(0).Value
      End If


    Catch
    End Try

    oAgora.Fenteno.RecordSetWrapup(RS)
    Return Value + 1
  End Function

  Public Function WipeTables() As Boolean
    Return WipeTables(False)
  End Function
  ''' <summary>
  ''' Reruns the cached script, so each table is dropped and created again empty, in the script's
  ''' order. Statements are not passed through FixTableName and no transaction is opened here.
  ''' Unlike CreateTables, any failing statement stops the run with False.
  ''' </summary>
  Public Function WipeTables(leaveSystemMessages As Boolean) As Boolean

    ' Wipe tables, but keep the schema
    oAgora.Fenteno.ConnectionFix(Me.Connection.Object)

    Dim execute As Boolean = False

    For i As Integer = 0 To ConfigTableScript.Length - 1
      execute = True
      ' The DROP must equal the text exactly. The CREATE is matched with a trailing space, so a
      ' longer table name starting with the same text is still rebuilt.
      If leaveSystemMessages Then
        ' Bit odd: item1 = drop table item2 = create table
        ' Because order is important on create tables
        If ConfigTableScript(i) = "DROP TABLE lasAG_GvbmSystemMessage" Then
          execute = False
        End If
        If ConfigTableScript(i).StartsWith("CREATE TABLE lasAG_GvbmSystemMessage ") Then
          execute = False
        End If
      End If
      If execute Then
        If Not oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, ConfigTableScript(i), False) Then
          oAgora.Debug.Warning("Error wiping tables", ConfigTableScript(i))
          Return False
        End If
      End If
    Next

    Return True
  End Function


#End Region

#Region " Temp tables "

  ''' <summary>
  ''' Default property returning the budget table's CREATE TABLE statement with the budget handler's
  ''' base name swapped for the given name. For example, "CREATE TABLE lasAG_GvbmBudget (...)" with
  ''' "TmpBudget" becomes "CREATE TABLE TmpBudget (...)". It returns "" until EnsureTableNamesExist
  ''' has found the budget statement.
  ''' </summary>
  Default Public ReadOnly Property GetCreateTableScriptForTemporaryTable( _
    ByVal TemporaryTableName As String) _
  As String
    Get

      ' Currently only used for Budget Items table
      ' Because it uses constraints, not just data in scripts, 
      ' so backupdata / restoredata does not work

      If _BudgetTableIndex = 0 Then
        oAgora.Debug.Warning("Create Table Script index for Budget Table has not been populated")
        Return ""
      End If

      Dim TableNameSource As String = Connection.Database.TableHandlers.Budget.TableNameBase
      ' IndexOf is case-sensitive and finds the first occurrence, which is the table name after
      ' CREATE TABLE. Later occurrences in the statement keep the base name.
      Dim index As Integer = ConfigTableScript(_BudgetTableIndex).IndexOf(TableNameSource)

      Dim Command As String = ConfigTableScript(_BudgetTableIndex).Remove(index, TableNameSource.Length)
      Command = Command.Insert(index, TemporaryTableName)

      Return Command

    End Get
  End Property

#End Region

#Region " Upgrade Schema "

  ''' <summary>
  ''' Reads SchemaVersion through the System table handler. An empty value gives
  ''' FailedWithContinueAttempt, an equal version gives Succeeded, and a newer one gives
  ''' FailedAndUnableToContinue. An older version runs the data upgrades, writes the new version and
  ''' clears the system messages, all in one transaction; any failure rolls it back.
  ''' </summary>
  Public Function EnsureSchemaVersionCurrentForData() As VbmSchemaVersionCheckResult
    Dim SchemaVersionInDatabase As Integer
    Dim SystemItem As VbmSystemItem
    Dim CanConvert As Boolean

    SystemItem = Connection.Database.TableHandlers.System.Find("SchemaVersion")

    If SystemItem.Value = "" Then
      oAgora.Debug.Warning("Failed to read schema version from database")
      Return VbmSchemaVersionCheckResult.FailedWithContinueAttempt
    End If

    SchemaVersionInDatabase = SystemItem.Value

    If SchemaVersionInDatabase = SchemaVersionCurrentlySupported Then
      Return VbmSchemaVersionCheckResult.Succeeded
    End If

    Try
      ' Only a version at or below the supported one can be converted.
      If SchemaVersionInDatabase > SchemaVersionCurrentlySupported Then
        ' Not capable of converting a newer version
        CanConvert = False
        GoTo checkConvert
      End If
      CanConvert = True
    Catch
      CanConvert = False
    End Try

checkConvert:

    If CanConvert = False Then
      Return VbmSchemaVersionCheckResult.FailedAndUnableToContinue
    End If

    ' Go through all the conversions

    Try

      oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

      ' The in-progress message is written inside the transaction. It is removed by DeleteAll
      ' before the commit, or by the rollback on failure.
      Dim SystemMessage As New VbmSystemMessageItem(VbmSystemMessageStyle.SchemaUpdateInProgress)
      Connection.Database.TableHandlers.SystemMessage.Add(SystemMessage)

      ' Steps chain as in EnsureTablesExist: version 1 runs both data upgrades, version 2 only the
      ' second.
      If SchemaVersionInDatabase = 1 Then
        If UpgradeSchemaFrom1To2ForData() = False Then GoTo ErrHandlerRollBack
        SchemaVersionInDatabase = 2
      End If

      If SchemaVersionInDatabase = 2 Then
        If UpgradeSchemaFrom2To3ForData() = False Then GoTo ErrHandlerRollBack
        SchemaVersionInDatabase = 3
      End If

      ' The stored value is set to the supported version once the chain has run. A failed write
      ' rolls back all the data upgrades.
      SystemItem.Value = SchemaVersionCurrentlySupported.ToString
      If Connection.Database.TableHandlers.System.WriteSafe(SystemItem) = False Then GoTo ErrHandlerRollBack

      ' DeleteAll removes every system message, not only the one added above.
      Connection.Database.TableHandlers.SystemMessage.DeleteAll()

      oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

      Return VbmSchemaVersionCheckResult.Succeeded


    Catch ex As Exception
      ' An exception is logged, then control reaches the rollback label below.
      oAgora.Debug.Warning(ex.Message)
    End Try

ErrHandlerRollBack:

    oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

    Return VbmSchemaVersionCheckResult.FailedWithContinueAttempt

  End Function

      ''' <summary>
      ''' Opens a progress window with a task label, a step label and a bar. It then calls the data
      ''' upgrade of five table handlers in order: budget, budget group, budget file, file status,
      ''' workbook. The first failure closes the window and returns False, leaving the rollback to
      ''' the caller.
      ''' </summary>
      Private Function UpgradeSchemaFrom1To2ForData() As Boolean

          StatusBarData = New GenericStatusBarData(oAgora.Translate("@UPGRADE_VERS", {"1", "2"}))

          myLabelTask = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.LabelDescriptive))
          myLabel = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.LabelDescriptive))
          myBar = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))

          frmStatus = New GenericStatusBar
          frmStatus.AddStatusBarData(StatusBarData)

          myLabelTask.Text = oAgora.Translate("@DISPLAY_ORDUPD")
          ' Five StatusFormUpdate calls follow, one per step, so the bar is full at the last step.
          myBar.Maximum = 5


          StatusFormUpdate(oAgora.Translate("@BGT_BUDGET"))
          If Connection.Database.TableHandlers.Budget.UpgradeSchemaFrom1To2ForData() = False Then GoTo ErrHandler
          StatusFormUpdate(oAgora.Translate("@BGT_CCENTRE"))
          If Connection.Database.TableHandlers.BudgetGroup.UpgradeSchemaFrom1To2ForData() = False Then GoTo ErrHandler
          StatusFormUpdate(oAgora.Translate("@FILE"))
          If Connection.Database.TableHandlers.BudgetFile.UpgradeSchemaFrom1To2ForData() = False Then GoTo ErrHandler
          StatusFormUpdate(oAgora.Translate("@STATUS"))
          If Connection.Database.TableHandlers.FileStatus.UpgradeSchemaFrom1To2ForData() = False Then GoTo ErrHandler
          StatusFormUpdate(oAgora.Translate("@WORKBOOK"))
          If Connection.Database.TableHandlers.BudgetWorkbook.UpgradeSchemaFrom1To2ForData() = False Then GoTo ErrHandler

          frmStatus.Close()
          StatusBarData = Nothing
          Return True

ErrHandler:
          frmStatus.Close()
          StatusBarData = Nothing
          Return False

      End Function

      ''' <summary>
      ''' An empty list counts as failure. So a command builder whose Try caught an exception before
      ''' adding anything stops the upgrade. Commands run in order and the first failure returns
      ''' False. Earlier commands stay applied until the caller's rollback.
      ''' </summary>
      Private Function UpgradeSchemaHelper(ByVal StatusBarText As String, ByVal Commands As List(Of String)) As Boolean
          If Commands.Count = 0 Then Return False
          StatusFormUpdate(StatusBarText)
          For i As Integer = 0 To Commands.Count - 1
              If oAgora.Fenteno.ConnectionExecute(Me.Connection.Object, Commands(i), False) = False Then
                  oAgora.Debug.Warning("Error updating schema", StatusBarText, Commands(i))
                  Return False
              End If
          Next
          Return True
      End Function

      ''' <summary>
      ''' Needs myLabel, myBar and frmStatus set by the calling upgrade method. Each call advances
      ''' the bar by one and shows the window again.
      ''' </summary>
      Private Sub StatusFormUpdate(ByVal Text As String)
          myLabel.Text = Text
          myBar.Value += 1
          frmStatus.Show()
      End Sub

  ''' <summary>
  ''' Case-insensitive prefix match on "CREATE TABLE " plus the name. It returns the first matching
  ''' statement, or "" when none matches.
  ''' </summary>
  Private Function FindCreateTableScriptByTableName(ByVal Name As String) As String
    For i As Integer = 0 To ConfigTableScript.Length - 1
      If ConfigTableScript(i).ToUpper.StartsWith("CREATE TABLE " & Name.ToUpper()) Then
        Return ConfigTableScript(i)
      End If
    Next
    Return ""
  End Function

  ''' <summary>
  ''' The Data value is trimmed before conversion, so " 2 " reads as 2. A missing row, a failing
  ''' query or a non-numeric value leaves -1. The Return inside Try still runs the Finally that
  ''' wraps up the recordset.
  ''' </summary>
  Private Function SchemaVersionGet() As Integer
    ' Returns -1 if unable to determine the schema version
    Dim Value As Integer = -1
    Dim RS As Recordset = Nothing
    Dim SQL As String = ""

    Try
      If Me.Connection.DatabaseSchemaName = "" Then
        SQL = "SELECT Data FROM lasAG_GvbmSystem WHERE Name='SchemaVersion'"
      Else
        ' Audit: This is on another database, so Provider-ConnectionString will be wrong
        SQL = "SELECT Data FROM " & Me.Connection.DatabaseSchemaName & ".lasAG_GvbmSystem WHERE Name='SchemaVersion'"
      End If

      oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, RS, SQL, _
        False, CursorTypeEnum.adOpenKeyset, 0, LockTypeEnum.adLockOptimistic, CursorLocationEnum.adUseClient, True)

      If Not RS.EOF Then
        Value = CType(CType(RS.Fields(0).Value, String).Trim, Integer)
      End If

      Return Value

    Catch ex As Exception
      oAgora.Debug.Warning("Unable to check schema version", ex.Message, SQL)
    Finally
      oAgora.Fenteno.RecordSetWrapup(RS)
    End Try

    Return Value

  End Function

#End Region

#Region " Upgrade Schema for Structure "

  ''' <summary>
  ''' Runs eight command lists through UpgradeSchemaHelper in a fixed order, inside
  ''' EnsureTablesExist's transaction. Several lists use SchemaUpdate as a scratch copy and drop it
  ''' at the end, so the lists must run one after another. A failure part way leaves SchemaUpdate in
  ''' place until the rollback.
  ''' </summary>
  Private Function UpgradeSchemaFrom1To2ForStructure() As Boolean

    StatusBarData = New GenericStatusBarData(oAgora.Translate("@UPGRADE_VERS", {"1", "2"}))

    myLabelTask = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.LabelDescriptive))
    myLabel = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.LabelDescriptive))
    myBar = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))

    frmStatus = New GenericStatusBar
    frmStatus.AddStatusBarData(StatusBarData)

    myLabelTask.Text = oAgora.Translate("@BGT_NEWVER")
    myBar.Maximum = 6

    If UpgradeSchemaHelper(oAgora.Translate("@PROFILE"), UpgradeSchemaFrom1To2ForStructureProfile) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@STATUS_CODE"), UpgradeSchemaFrom1To2ForStructureStatus) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@BGT_NOTES"), UpgradeSchemaFrom1To2ForStructureNotes) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@WORKBOOK"), UpgradeSchemaFrom1To2ForStructureWorkbook) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@WB_TMPLTS"), UpgradeSchemaFrom1To2ForStructureWorkbookTemplates) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@BGT_UDF"), UpgradeSchemaFrom1To2ForStructureUserDefinedFields) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@FILE_STORE"), UpgradeSchemaFrom1To2ForStructureStoredFiles) = False Then GoTo ErrHandler
    If UpgradeSchemaHelper(oAgora.Translate("@CONTACTS"), UpgradeSchemaFrom1To2ForStructureContacts) = False Then GoTo ErrHandler

    frmStatus.Close()
    StatusBarData = Nothing
    Return True

ErrHandler:
    frmStatus.Close()
    StatusBarData = Nothing
    Return False

  End Function

  ''' <summary>
  ''' Copies the table to SchemaUpdate with SELECT INTO, drops it, and recreates it with
  ''' TemplateGuid and TransferName added. It then copies the rows back, adding two empty strings.
  ''' SELECT * plus two values fits only if the old table has the five leading columns in this
  ''' order.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureProfile() As List(Of String)
    Dim Commands As New List(Of String)

    Try
      Commands.Add("SELECT * INTO SchemaUpdate from lasAG_GvbmProfile")
      Commands.Add("DROP TABLE lasAG_GvbmProfile")

      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmProfile ( " & vbNewLine)
      sb.Append("	   Guid                 nvarchar(12)," & vbNewLine)
      sb.Append("	   Name                 nvarchar(40)," & vbNewLine)
      sb.Append("	   SuperfieldValue1     nvarchar(40)," & vbNewLine)
      sb.Append("    SuperfieldValue2     nvarchar(40)," & vbNewLine)
      sb.Append("	   SuperfieldValue3     nvarchar(40)," & vbNewLine)
      sb.Append("	   TemplateGuid         nvarchar(12)," & vbNewLine)
      sb.Append("	   TransferName         nvarchar(80)" & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmProfile PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("INSERT INTO lasAG_GvbmProfile" & vbNewLine)
      sb.Append("	   SELECT *, '', ''" & vbNewLine)
      sb.Append("	   FROM SchemaUpdate" & vbNewLine)
      Commands.Add(sb.ToString)

      Commands.Add("DROP TABLE SchemaUpdate")

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' Rebuilds the status table with FilterCode added between Name and IsTransferAllowed. The
  ''' explicit column list in the copy-back lets the new column sit in the middle. Rows get ''
  ''' first; then the rows with Guid '1', '2' and '3' get fixed codes, and any other row keeps ''.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureStatus() As List(Of String)
    Dim Commands As New List(Of String)
    Try
      Commands.Add("SELECT * INTO SchemaUpdate from lasAG_GvbmStatus")
      Commands.Add("DROP TABLE lasAG_GvbmStatus")

      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmStatus ( " & vbNewLine)
      sb.Append("	   Guid                 nvarchar(12)," & vbNewLine)
      sb.Append("	   Name                 nvarchar(40)," & vbNewLine)
      sb.Append("	   FilterCode			nvarchar(40)," & vbNewLine)
      sb.Append("    IsTransferAllowed	bit" & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmStatus PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("INSERT INTO lasAG_GvbmStatus" & vbNewLine)
      sb.Append("	   SELECT Guid, Name, '' FilterCode, IsTransferAllowed" & vbNewLine)
      sb.Append("	   FROM SchemaUpdate " & vbNewLine)
      Commands.Add(sb.ToString)

      Commands.Add("DROP TABLE SchemaUpdate")

      Commands.Add("UPDATE lasAG_GvbmStatus SET FilterCode='I' where Guid='1'")
      Commands.Add("UPDATE lasAG_GvbmStatus SET FilterCode='C' where Guid='2'")
      Commands.Add("UPDATE lasAG_GvbmStatus SET FilterCode='A' where Guid='3'")

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' New table only; nothing is copied, so no scratch table is used.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureNotes() As List(Of String)
    Dim Commands As New List(Of String)
    Try
      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmNotes (      " & vbNewLine)
      sb.Append("    Guid				nvarchar(12),  " & vbNewLine)
      sb.Append("    FileGuid			nvarchar(12),  " & vbNewLine)
      sb.Append("    NoteDate			datetime,      " & vbNewLine)
      sb.Append("    NoteText			image          " & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmNotes PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' New table only, keyed on Guid.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureWorkbookTemplates() As List(Of String)
    Dim Commands As New List(Of String)
    Try
      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmWorkbookTemplates (" & vbNewLine)
      sb.Append("    Guid				nvarchar(12),        " & vbNewLine)
      sb.Append("    TemplateName		nvarchar(12),        " & vbNewLine)
      sb.Append("    FileImage        image                " & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmWorkbookTemplates PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' Same copy, drop, recreate and copy-back pattern. The three new trailing int columns get 0,
  ''' which fits only if the old table has the four leading columns in this order.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureWorkbook() As List(Of String)
    Dim Commands As New List(Of String)

    Try
      Commands.Add("SELECT * INTO SchemaUpdate from lasAG_GvbmWorkbook")
      Commands.Add("DROP TABLE lasAG_GvbmWorkbook")

      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmWorkbook ( " & vbNewLine)
      sb.Append("	   Guid			    nvarchar(12)," & vbNewLine)
      sb.Append("	   Name			    nvarchar(40)," & vbNewLine)
      sb.Append("	   NotesWorksheet	nvarchar(40)," & vbNewLine)
      sb.Append("    FileImage		image,       " & vbNewLine)
      sb.Append("    IsRoughBook		bit,         " & vbNewLine)
      sb.Append("    TransferAsStyle	int,         " & vbNewLine)
      sb.Append("    DeleteAction     int          " & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmWorkbook PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("INSERT INTO lasAG_GvbmWorkbook" & vbNewLine)
      sb.Append("	   SELECT *, 0,0,0" & vbNewLine)
      sb.Append("	   FROM SchemaUpdate " & vbNewLine)
      Commands.Add(sb.ToString)

      Commands.Add("DROP TABLE SchemaUpdate")

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' Creates five new tables. Three of them use composite primary keys, so repeated pairs or
  ''' triples of those key columns are rejected.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureUserDefinedFields() As List(Of String)
    Dim Commands As New List(Of String)

    Try
      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmUdf (     " & vbNewLine)
      sb.Append("    Guid			nvarchar(12),   " & vbNewLine)
      sb.Append("    UdfName		nvarchar(20),   " & vbNewLine)
      sb.Append("    UdfType      int             " & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmUdf PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmUdfValue (    " & vbNewLine)
      sb.Append("    UdfGuid		nvarchar(12),       " & vbNewLine)
      sb.Append("    ItemId       int,                " & vbNewLine)
      sb.Append("    ItemValue    nvarchar(254)       " & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmUdfValue PRIMARY KEY (UdfGuid, ItemId)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmUdfBudgetItemMap (    " & vbNewLine)
      sb.Append("    BudgetGuid			nvarchar(12),       " & vbNewLine)
      sb.Append("    UdfGuid				nvarchar(12),       " & vbNewLine)
      sb.Append("    ObjectType			int,                " & vbNewLine)
      sb.Append("    DisplayIndex         int                 " & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmUdfBudgetItemMap PRIMARY KEY (BudgetGuid, UdfGuid, ObjectType)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmUdfBudgetItemValue (  " & vbNewLine)
      sb.Append("     ObjectGuid		nvarchar(12),           " & vbNewLine)
      sb.Append("     ObjectType		int,                    " & vbNewLine)
      sb.Append("     UdfGuid			nvarchar(12),           " & vbNewLine)
      sb.Append("     UdfValue        nvarchar(254)           " & vbNewLine)
      sb.Append("     CONSTRAINT PK_lasAG_GvbmUdfBudgetItemValue PRIMARY KEY (ObjectGuid, ObjectType, UdfGuid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmUdfFentenoItemMap (   " & vbNewLine)
      sb.Append("     ProfileGuid			nvarchar(12),       " & vbNewLine)
      sb.Append("     UdfGuid				nvarchar(12),       " & vbNewLine)
      sb.Append("     FentenoData1		nvarchar(80),       " & vbNewLine)
      sb.Append("     FentenoData2		nvarchar(80),       " & vbNewLine)
      sb.Append("     FentenoData3        nvarchar(80)        " & vbNewLine)
      sb.Append("     CONSTRAINT PK_lasAG_GvbmUdfFentenoItemMap PRIMARY KEY (ProfileGuid, UdfGuid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' New table only, keyed on Guid.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureStoredFiles() As List(Of String)
    Dim Commands As New List(Of String)
    Try
      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmStoredFile (  " & vbNewLine)
      sb.Append("     Guid			nvarchar(12),   " & vbNewLine)
      sb.Append("     FileName		nvarchar(40),   " & vbNewLine)
      sb.Append("     FileType		int,            " & vbNewLine)
      sb.Append("     FileImage		image,          " & vbNewLine)
      sb.Append("     CONSTRAINT PK_lasAG_GvbmStoredFile PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function

  ''' <summary>
  ''' The copy-back maps old columns by name: NameFirst into Name, NameMiddle into Description, and
  ''' Email into Email. The new Telephone and Facsimile columns get empty strings.
  ''' </summary>
  Public Function UpgradeSchemaFrom1To2ForStructureContacts() As List(Of String)
    Dim Commands As New List(Of String)

    Try
      Commands.Add("SELECT * INTO SchemaUpdate from lasAG_GvbmContact")
      Commands.Add("DROP TABLE lasAG_GvbmContact")

      Dim sb As New StringBuilder
      sb.Append("CREATE TABLE lasAG_GvbmContact ( " & vbNewLine)
      sb.Append("	   Guid			    nvarchar(12)," & vbNewLine)
      sb.Append("	   Name			    nvarchar(50)," & vbNewLine)
      sb.Append("	   Description  	nvarchar(80)," & vbNewLine)
      sb.Append("	   Email		    nvarchar(50)," & vbNewLine)
      sb.Append("	   Telephone	    nvarchar(50)," & vbNewLine)
      sb.Append("	   Facsimile	    nvarchar(50)" & vbNewLine)
      sb.Append("    CONSTRAINT PK_lasAG_GvbmContact PRIMARY KEY (Guid)" & vbNewLine)
      sb.Append(")")
      Commands.Add(sb.ToString)

      sb = New StringBuilder
      sb.Append("INSERT INTO lasAG_GvbmContact" & vbNewLine)
      sb.Append("	   SELECT Guid, NameFirst, NameMiddle, Email, '', ''" & vbNewLine)
      sb.Append("	   FROM SchemaUpdate " & vbNewLine)
      Commands.Add(sb.ToString)

      Commands.Add("DROP TABLE SchemaUpdate")

    Catch ex As Exception
      oAgora.Debug.Warning(ex.Message)
    End Try
    Return Commands
  End Function
#End Region

#Region " Upgrade Schema version 2 to 3 "

  ''' <summary>
  ''' Version 3 needs no structural change, so this step always succeeds without running any
  ''' statement.
  ''' </summary>
  Private Function UpgradeSchemaFrom2To3ForStructure() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Same progress-window pattern as the 1-to-2 data step, with four handler steps in order: budget
  ''' file, notes, budgets, budget groups. The bar maximum of 4 matches them. The first failure
  ''' closes the window and returns False, leaving the rollback to
  ''' EnsureSchemaVersionCurrentForData.
  ''' </summary>
  Private Function UpgradeSchemaFrom2To3ForData() As Boolean

    StatusBarData = New GenericStatusBarData(oAgora.Translate("@UPGRADE_VERS", {"2", "3"}))

    myLabelTask = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.LabelDescriptive))
    myLabel = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.LabelDescriptive))
    myBar = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))

    frmStatus = New GenericStatusBar
    frmStatus.AddStatusBarData(StatusBarData)

    myLabelTask.Text = oAgora.Translate("@BGT_NEWVER")
    myBar.Maximum = 4


    StatusFormUpdate(oAgora.Translate("@FILE"))
    If Connection.Database.TableHandlers.BudgetFile.UpgradeSchemaFrom2To3ForData() = False Then GoTo ErrHandler
    StatusFormUpdate(oAgora.Translate("@NOTES"))
    If Connection.Database.TableHandlers.Notes.UpgradeSchemaFrom2To3ForData() = False Then GoTo ErrHandler
    StatusFormUpdate(oAgora.Translate("@BGT_BUDGETS"))
    If Connection.Database.TableHandlers.Budget.UpgradeSchemaFrom2To3ForData() = False Then GoTo ErrHandler
    StatusFormUpdate(oAgora.Translate("@BGT_CCENTRES"))
    If Connection.Database.TableHandlers.BudgetGroup.UpgradeSchemaFrom2To3ForData() = False Then GoTo ErrHandler

    frmStatus.Close()
    StatusBarData = Nothing
    Return True

ErrHandler:
    frmStatus.Close()
    StatusBarData = Nothing
    Return False

  End Function

#End Region


End Class

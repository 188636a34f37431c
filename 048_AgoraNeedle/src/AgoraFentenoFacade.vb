Imports ADODB
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Imports Microsoft.Win32


Imports Agora.Engine.csEngineConstants
Imports Agora.Engine
Imports Agora.Gateway

Public Partial Class AgoraFentenoFacade
	'AgoraFentenoFacade
	'***************************************************************************************************************************************************************************************************
	' This class is a facade to the Fenteno library, understand the design philosophy of Fenteno library before using this class
	'***************************************************************************************************************************************************************************************************
	'Rules For Methods In Fenteno

	'Things You Can Do
	'================
	' Initialize constants or default variables and properties of objects
	' Start the system
	' Perform basic function such as string handling, int handling, including file and folder functions where allowed
	' Perform get and set functions
	' Perform super functions that does not check user rights
	' Log as performing a transaction becomes irretreviable
	' Use debug logic this is in the the needle but scope is allowed to cover all methods
	' Call another object for added functionality such as the irretreivable one
	' Do security checks
	' Do a minimum amount of error checking to ensure correctly reported database and file errors get relayed back to the user and not to a message box
	' A log is required on failure of a database operations on SQL Server even if the SQL Server is full.
	' All transactions log themselves

	'Things You Cant Do
	'=================
	'No messages should be displayed to the screen
	'No screen interaction should be attempted whatsoever, in other words, you must run in a service if you are wanting to implement a method in this object
	'You cannot create instances of object in the form instead you must use a form of delegate and a public variable, see 
	'frmModuleAllocation.vb and modAllocation.vb for an example
	'Same goes for using VBObjects.Classes, an instance cannot be created within this class itself instead a pointer to this class is passed to the calling class.
	'To correctly implement it is `Dim WithEvents myClassAgoraOrderProcessing as clsAgoraOrderProcessing
	'Debug oriented code cannot throw a message to the screen but must instead be handled from a strack trace

	' Interally used variables
	Dim _Agora As Gateway.csAgora ' Agora stuff

	Dim _BeginTransactionCount As Integer ' Begin transaction ID
	Public _DebugStop As Boolean
	Private _LastDateTime As DateTime
	Private _GetDateCount As Integer


#Region "1) Constructors And Destructors"
	'---------------------------------------------------
	Public Sub New(ByVal Agora As Gateway.csAgora)
		_Agora = Agora
	End Sub
#End Region

#Region "2) Agora Facade Methods"


#Region "- 2) System Methods"
	Public Function SystemStart() As Boolean
		Dim strMessage As String

		' Start fenteno
		strMessage = "" : If Not _Agora.Fenteno.System.Start(strMessage) Then NeedleMain.oAgora.Debug.Warning(strMessage) : Return False
		Return True

	End Function
#End Region

#Region "- 4) Connection"
	Public Sub ConnectionPrimarySet()
		' Sets the primary connection use for all connections in the needle here we use the client connection
		Try

			NeedleMain.oAgora.Debug.Log("ConnectionPrimarySet", NeedleMain.CallStack.GetDebugMessageLocation(1))

			' Pool index 0 is the client connection, which becomes primary for the whole needle.
			NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionPoolIndexSet(0, True)


		Catch ex As Exception
			NeedleMain.Debug.Diagnostic(ex.Message)
		End Try
	End Sub
	Public Function ConnectionStringDsnlessBuild(ByVal FentenoCode As String, ByVal ApplicationName As String) As String
		' Description: Creates a connection string based on the existing connection string but modifying the database name
		With NeedleMain.oAgora.Direct.LocalClient.Engine.Connection
			Dim intConnectionTimeOut As Int32 ' User a value of 0 if not specified (no timeout)
			Dim strDSN As String
			Dim strServer As String
			Dim regKey As RegistryKey
			Dim sb As StringBuilder
			Dim strConnectionString As String

			' A True result from ListFind is treated as an unknown code, and an empty string is
			' returned.
			If .ListFind(FentenoCode) Then
				NeedleMain.oAgora.Debug.Warning("Invalid Fenteno Code", FentenoCode)
				Return ""
			End If

			' Get detail from current connection
			intConnectionTimeOut = NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListQueryTimeOut
			strDSN = NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListDSN

			' A DSN starting with "*" means the stored connection string is used directly, with
			' the extra settings added only where missing; so does a DSN that is itself a DSN-less
			' connection string ("Driver=...;"), which the engine opens as it stands.
			If strDSN.Substring(0, 1) = "*" OrElse strDSN.Contains("=") Then
				strConnectionString = ""
				If ApplicationName = "" Then
					strConnectionString = NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListConnectionString
				Else
					' This check is case-sensitive, so an existing application name written in
					' another case is not detected and a second one is prepended.
					If NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListConnectionString.IndexOf("Application Name") = -1 Then
						strConnectionString = "Application Name=" + ApplicationName + ";" + NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListConnectionString
					Else
						strConnectionString = NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListConnectionString
					End If
				End If
				' Any key containing "TIMEOUT" in any case counts as already set. A timeout of 0
				' adds nothing, which leaves the provider default.
				If strConnectionString.ToUpper.IndexOf("TIMEOUT") = -1 AndAlso intConnectionTimeOut <> 0 Then
					If Not strConnectionString.EndsWith(";") Then
						strConnectionString = strConnectionString + ";"
					End If
					strConnectionString = strConnectionString + "Connection Timeout=" + intConnectionTimeOut.ToString + ";"
				End If
				' A provider is appended only when none is present. For an unhandled engine a
				' warning is logged and the string is still returned without one.
				If strConnectionString.ToUpper.IndexOf("PROVIDER=") = -1 Then
					Select Case NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListEngine
						Case LS_CONNECTION.IS_MSSQL
							strConnectionString = strConnectionString + ";Provider=SQLOLEDB"
						Case LS_CONNECTION.IS_ORACLE
							strConnectionString = strConnectionString + ";Provider=MSDAORA"
						Case Else
							NeedleMain.oAgora.Debug.Warning("Unhandled database type", NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListEngine.ToString)
					End Select
				End If
				Return strConnectionString
			End If

			' Not a DSNless connection get the server
			regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\" + strDSN, False)
			If regKey Is Nothing Then regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\" + strDSN, False)
			If regKey Is Nothing Then
				' Refer below
			Else
				strServer = regKey.GetValue("Server", "").ToString.Trim
				' A DSN with no Server value uses the DSN name itself as the data source.
				If strServer = "" Then
					strServer = strDSN
				End If

				sb = New StringBuilder ' Return all hardtyped details

				If ApplicationName <> "" Then
					sb.Append("Application Name=" + ApplicationName + ";")
				End If

				Select Case NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListEngine


					Case LS_CONNECTION.IS_MSSQL
						sb.Append("Provider=SQLOLEDB;")
						sb.Append("Data Source=" + strServer + ";")
						sb.Append("Initial Catalog=" + NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListDatabase + ";")
						' An empty user ID switches to integrated authentication, and no password
						' is written.
						If NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListUserID = "" Then
							sb.Append("Trusted_Connection=yes;")
						Else
							sb.Append("User ID=" + NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListUserID + ";")
							sb.Append("Password=" + NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListPassword + ";")
						End If
						If intConnectionTimeOut <> 0 Then
							sb.Append("Connection Timeout=" + intConnectionTimeOut.ToString + ";")
						End If

					Case LS_CONNECTION.IS_ORACLE

						sb.Append("Provider=MSDAORA;")
						sb.Append("Data Source=" + strServer + ";")
						If NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListUserID = "" Then
							sb.Append("Trusted_Connection=yes;")
						Else
							sb.Append("User ID=" + NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListUserID + ";")
							sb.Append("Password=" + NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListPassword + ";")
						End If
						If intConnectionTimeOut <> 0 Then
							sb.Append("Connection Timeout=" + intConnectionTimeOut.ToString + ";")
						End If

					Case Else
						NeedleMain.oAgora.Debug.Warning("Unhandled database type", NeedleMain.oAgora.Direct.LocalClient.Engine.Connection.ListEngine.ToString)
						Return ""

				End Select

				Return sb.ToString
			End If

			' Drop down and attempt to build a new string
			NeedleMain.oAgora.Debug.Warning("Cannot Find DSN In Registry.  Try using DSN-Less Connection")

			Return ""
		End With


	End Function
	Public Function ConnectionStringDsnlessBuild(ByVal FentenoCode As String) As String
		Return ConnectionStringDsnlessBuild(FentenoCode, "")
	End Function
	''' <summary>
	''' Replaces or appends a Name=Value pair. The match is case-insensitive and checks only the
	''' start of each ;-separated section, so whitespace before a key prevents a match and a shorter
	''' name can match a longer key. For example, ("A=1;Data Source=x", "Data Source", "y") gives
	''' "A=1;Data Source=y", and ("A=1", "B", "2") gives "A=1;B=2". An empty input returns "" and
	''' nothing is appended.
	''' </summary>
	Public Function ConnectionStringModify(ByVal ConnectionString As String, ByVal Name As String, ByVal Value As String) As String
		' Set default value if specified none
		If ConnectionString = "" Then Return ""

		' Build array of string
		Dim Sections() As String = ConnectionString.Split(";"c)
		Dim strName As String
		Dim blnFound As Boolean
		Dim strResult As String
		strName = Name.ToUpper
		blnFound = False
		For intCtr As Integer = 0 To Sections.Length - 1
			If Sections(intCtr).ToUpper.StartsWith(strName) Then
				' The key is written as passed, so its case can change from the original.
				Sections(intCtr) = Name + "=" + Value
				blnFound = True
				Exit For
			ElseIf Sections(intCtr).ToUpper.StartsWith("EXTENDED PROPERTIES") Then
				' Provider
				Dim strEx() As String = Sections(intCtr).Split(Chr(34))
				For intCtrEx As Integer = 0 To strEx.Length - 1
					If strEx(intCtrEx).ToUpper.StartsWith(strName) Then
						strEx(intCtrEx) = Name + "=" + Value
						blnFound = True
						Exit For
					End If
				Next
				If blnFound Then
					Sections(intCtr) = String.Join(Chr(34), strEx)
					Exit For
				End If
			End If
		Next
		strResult = String.Join(";", Sections)
		If Not blnFound Then
			If Not strResult.EndsWith(";") Then strResult = strResult + ";"
			strResult = strResult + Name + "=" + Value
		End If
		Return strResult

	End Function
	''' <summary>
	''' Close errors, such as on a recordset already closed, are ignored. The caller's reference is
	''' always cleared through ByRef.
	''' </summary>
	Public Sub RecordSetWrapup(ByRef rs As Recordset) ' Can be casted as Object as well
		Try
			rs.Close()
		Catch ' Cant do anything

		Finally
			rs = Nothing
		End Try
	End Sub

	' Database Catalog Functions
	Public Function IsTableExists(ByVal Connection As ADODB.Connection, ByVal TableName As String) As Boolean ' Simple Table Exist Check
		' Description: This function determines if a table exists dependent on the driver

		Try
			Dim strSQL As String
			Dim intItemCount As Integer

			' On SQL Server, object_id returns NULL for a missing table. Assigning that NULL to
			' the Integer below throws, and the Catch turns it into False. On other engines the
			' COUNT query itself fails. Any failure to open or read the result counts as absent.
			strSQL = "SELECT COUNT(*) FROM " + TableName
			If NeedleMain.oAgora.Direct.Fenteno.Product.ConnectionEngine = LS_CONNECTION.IS_MSSQL Then
				strSQL = "SELECT object_id('" + TableName.Replace("'", "''") + "')"
			End If
			Dim rs As New ADODB.Recordset
			NeedleMain.oAgora.Fenteno.ConnectionOpenRecordSet(Connection, rs, strSQL)
			intItemCount = rs.Fields.Item(0).Value
			Return True
		Catch
			Return False
		End Try


	End Function

	' Database Dml
	Public Sub ConnectionClose(ByVal Connection As ADODB.Connection)
		Try
			NeedleMain.ConnectionTransactionHandler.Close(Connection)
		Catch ex As Exception
			NeedleMain.Debug.Diagnostic(ex.Message)
		End Try
	End Sub
	Public Function ConnectionExecute(ByVal Connection As ADODB.Connection, ByVal SqlCommand As String, Optional ByVal IsCommitRequired As Boolean = False) As Boolean
		' Same function as below except this one is for those who do not wish to get the error code back

		Try
			If _DebugStop Then Stop

			Dim ex As Exception = Nothing
			ConnectionExecute(Connection, SqlCommand, ex, IsCommitRequired)

			' True only when the inner call captured no exception.
			Return ex Is Nothing

		Catch
			Return False

		End Try
	End Function
	Public Function ConnectionExecute(ByVal Connection As ADODB.Connection, ByVal SqlCommand As String, ByRef ex As Exception, Optional ByVal IsCommitRequired As Boolean = False) As Boolean
		Try
			If _DebugStop Then Stop

			Connection.Execute(SqlCommand, , ExecuteOptionEnum.adExecuteNoRecords)
			' A commit happens only after the command succeeds. If it throws, no commit is
			' attempted.
			If IsCommitRequired Then ConnectionCommit(Connection)

			Return True
		Catch raisedError As Exception
			ex = raisedError
			Return False
		End Try
	End Function
	Public Function ConnectionOpenRecordSet(ByVal Connection As ADODB.Connection, ByRef rs As ADODB.Recordset, ByVal sqlCommand As String, Optional ByRef IsCommitRequired As Boolean = False, Optional ByRef CursorType As ADODB.CursorTypeEnum = CursorTypeEnum.adOpenKeyset, Optional ByRef MaxRecords As Integer = 0, Optional ByRef LockType As ADODB.LockTypeEnum = LockTypeEnum.adLockOptimistic, Optional ByRef CursorLocation As ADODB.CursorLocationEnum = CursorLocationEnum.adUseClient, Optional ByVal ForceDisconnectedRecordSet As Boolean = True) As Boolean
		'In COM -t 40 is a common error code you get when there are too many page locks.  The above code would be better placed in the
		' function open rec set, sql transaction has its own locking mechanism you need to cope with.  In addition tweak your code to use sockets.
		Try
			If _DebugStop Then Stop

			Dim ex As Exception = Nothing
			Return ConnectionOpenRecordSet(Connection, rs, sqlCommand, ex, IsCommitRequired, CursorType, MaxRecords, LockType, CursorLocation, ForceDisconnectedRecordSet)

		Catch
			Return False

		End Try

	End Function
	Public Function ConnectionOpenRecordSet(ByVal Connection As ADODB.Connection, ByRef rs As ADODB.Recordset, ByVal sqlCommand As String, ByRef ex As Exception, Optional ByRef IsCommitRequired As Boolean = False, Optional ByRef CursorType As ADODB.CursorTypeEnum = CursorTypeEnum.adOpenKeyset, Optional ByRef MaxRecords As Integer = 0, Optional ByRef LockType As ADODB.LockTypeEnum = LockTypeEnum.adLockOptimistic, Optional ByRef CursorLocation As ADODB.CursorLocationEnum = CursorLocationEnum.adUseClient, Optional ByVal ForceDisconnectedRecordSet As Boolean = True) As Boolean
		'In COM -t 40 is a common error code you get when there are too many page locks.  The above code would be better placed in the
		' function open rec set, sql transaction has its own locking mechanism you need to cope with.  In addition tweak your code to use sockets.
		Try
			If _DebugStop Then Stop

			Dim lngCount As Long = 0
			Dim lngCount1 As Long
			' Lock errors surface as COMException and are retried up to 100 times. Each retry
			' pumps the message loop and sleeps 100 ms, so a lock that persists is waited on for
			' at least 10 seconds before False is returned. SqlException and any other exception
			' end the loop at once and return False.
			While lngCount <> 100
				Try
					rs = New ADODB.Recordset
					rs.CursorLocation = CursorLocation
					rs.MaxRecords = MaxRecords

					' Disconnected client-side cursors are the default because
					' ForceDisconnectedRecordSet defaults to True.
					If CursorLocation = CursorLocationEnum.adUseClient And ForceDisconnectedRecordSet Then rs.ActiveConnection = Nothing

					rs.Open(sqlCommand, Connection, CursorType, LockType)

					If rs.EOF Then

					End If
					' When requested, commit runs after a successful open and also in every catch,
					' including before each lock retry.
					If IsCommitRequired Then ConnectionCommit(Connection)
					lngCount = 100

				Catch sqlEx As SqlException
					If IsCommitRequired Then ConnectionCommit(Connection)
					lngCount = 100
					Return False

				Catch COMex As COMException
					If IsCommitRequired Then ConnectionCommit(Connection)
					For lngCount1 = 0 To 10000
						Application.DoEvents()
					Next
					System.Threading.Thread.Sleep(100)
					lngCount += 1
					If lngCount = 100 Then
						Return False
					End If

				Catch otherEx As Exception
					If IsCommitRequired Then ConnectionCommit(Connection)
					lngCount = 100
					Return False

				Finally

				End Try
			End While
		Catch raisedError As Exception
			' Only exceptions that escape the retry loop reach here. Failures handled inside the
			' loop return False without assigning ex.
			ex = raisedError
			Return False
		End Try
		Return True
	End Function

	' Database Transaction
	' Begin Transaction (IMPORTANT DONT UNDER ANY CIRCUMSTANCES SUPPORT NESTED BEGIN TRANSACTION)
	Default Public ReadOnly Property BeginTransactionCount(ByVal Connection As ADODB.Connection) As Integer 'Should be removed off this object
		Get
			Return NeedleMain.ConnectionTransactionHandler.BeginTransactionCount(Connection)
		End Get
	End Property

	Public Function ConnectionBeginTransaction(ByVal Connection As ADODB.Connection) As Boolean
		Try

			' The date cache resets only when the handler reports a begin. This still returns True
			' when the handler returns False.
			If NeedleMain.ConnectionTransactionHandler.BeginTransaction(Connection) Then
				_GetDateCount = 0
			End If
			Return True
		Catch exp As Exception
			NeedleMain.Debug.Diagnostic(exp.Message)
			Return False
		End Try

	End Function

	' Commit Transaction
	Public Function ConnectionCommit(ByVal Connection As ADODB.Connection) As Boolean
		If _DebugStop Then Stop
		Try
			NeedleMain.ConnectionTransactionHandler.Commit(Connection)

			Return True
		Catch exp As Exception
			NeedleMain.Debug.Diagnostic(exp.Message)
			Return False
		End Try

	End Function

	' Partially irretreivable operations, soem systems allow partial rollback but most dont therefore this becomes an all or nothing operation
	Public Function ConnectionRollback(ByVal Connection As ADODB.Connection) As Boolean
		Try

			NeedleMain.ConnectionTransactionHandler.Rollback(Connection)

			Return True
		Catch exp As Exception
			NeedleMain.Debug.Diagnostic(exp.Message)
			Return False
		End Try
	End Function

	' Database Miscellaneous
	Public Sub ConnectionFix(ByVal Connection As ADODB.Connection)
		Try
			NeedleMain.ConnectionTransactionHandler.Fix(Connection)
		Catch exp As Exception
			NeedleMain.Debug.Diagnostic(exp.Message)
		End Try
	End Sub
	''' <summary>
	''' Falls back to the last value read when the query fails or the engine has no query. Before
	''' any successful read that value is DateTime.MinValue. MySQL returns MinValue straight away.
	''' </summary>
	Public Function GetDateTime(ByVal Connection As ADODB.Connection) As DateTime
		' Take the date of the server not the date of the client machine

		If BeginTransactionCount(Connection) > 0 AndAlso _GetDateCount > 0 Then
			Return _LastDateTime
		End If

		Dim strSQL As String = ""
		Select Case NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine
			Case Agora.Engine.csEngineConstants.LS_CONNECTION.IS_MSSQL
				strSQL = "SELECT GETDATE()"
			Case Agora.Engine.csEngineConstants.LS_CONNECTION.IS_ORACLE
				strSQL = "SELECT SYSDATE FROM DUAL"
			Case Agora.Engine.csEngineConstants.LS_CONNECTION.IS_MYSQL
				NeedleMain.oAgora.Debug.Warning("Unhandled database type", NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine.ToString)
				Return Date.MinValue
		End Select
		Dim rs As New ADODB.Recordset
		Try
			ConnectionOpenRecordSet(Connection, rs, strSQL)
			Dim gldDate As DateTime = CDate(rs.Fields.Item(0).Value)
			_LastDateTime = gldDate
			If BeginTransactionCount(Connection) > 0 Then
				_GetDateCount += 1
			End If
			RecordSetWrapup(rs)
			Return gldDate
		Catch excep As Exception
			NeedleMain.oAgora.Debug.Log(NeedleMain.CallStack.GetDebugMessageLocation(1), "GetDateTime Failed")
			RecordSetWrapup(rs)
			Return _LastDateTime
		End Try
	End Function

	' Database
	' Query
	Public Function QueryExecuteAlchemySql(ByVal Sql As String, ByRef Result As Engine.csDtoRecordSet) As Boolean
		Dim msgError As csDtoQueryFeedBackList
		Try
			msgError = NeedleMain.oAgora.Direct.Fenteno.Query.ExecuteSQL(Sql, Result)
			If Not msgError.Item Is Nothing Then
				NeedleMain.oAgora.Debug.Warning(BuildFeedbackMessage(msgError).ToString() + vbCrLf + Sql)
				Return False
			Else
				Return True 'Query Succeeded
			End If
		Catch exp As Exception
			NeedleMain.oAgora.Debug.Warning(exp.Message)
			Return False
		End Try
	End Function
	''' <summary>
	''' Messages are joined with a 40-dash line between items. Callers pass only a list whose Item
	''' is not Nothing.
	''' </summary>
	Private Function BuildFeedbackMessage(ByVal Feedback As csDtoQueryFeedBackList) As String
		Dim sb As New StringBuilder

		For intCtr As Integer = 0 To Feedback.Item.Length - 1
			If intCtr <> 0 Then
				sb.Append(vbCrLf + New String("-"c, 40) + vbCrLf)
			End If
			sb.Append(Feedback.Item(intCtr).UserMessage)
		Next

		Return sb.ToString
	End Function

	' Product
	Public Function ProductFind(ByVal ProductCode As String) As Boolean
		' The result is the negation of Find, so a False from Find means the product exists.
		Return Not NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.Find(ProductCode)
	End Function
	''' <summary>
	''' Returns the first product whose code matches exactly, with case significant. Returns Nothing
	''' when there is no match or the list cannot be read.
	''' </summary>
	Public Function ProductGet(ByVal ProductCode As String, Optional ByVal GetIcons As Boolean = True, Optional ByVal BeforeLogonMode As Boolean = False, Optional ByVal ActiveConnectionsOnly As Boolean = True, Optional ByVal RemoveSubConnection As Boolean = False) As csDtoProductItem
		Dim oProductList As csDtoProductList
		Try
			oProductList = NeedleMain.oAgora.Direct.Fenteno.Product.ListGet(GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnection)
			For intCtr As Integer = 0 To oProductList.Item.Length - 1
				If oProductList.Item(intCtr).Code = ProductCode Then Return oProductList.Item(intCtr)
			Next
		Catch exp As Exception
			NeedleMain.oAgora.Debug.Warning(exp.Message)
		End Try
		Return Nothing
	End Function

	'Super Field
	Public Function SuperFieldGet(ByVal ProductCode As String) As csDtoFieldList
		Dim qryItem As New csDtoQueryItem
		Dim fldList As New csDtoFieldList
		Dim qryFB As New csDtoQueryFeedBackList

		qryItem.QueryMode = Engine.csDtoQuery.LS_QUERY_MODE.IS_NONE
		qryItem.ProductCode = ProductCode

		qryFB = NeedleMain.oAgora.Direct.Fenteno.Query.MandatoryFiltersGet(qryItem, True, fldList)

		' Any feedback item means failure. Each item is logged and Nothing is returned instead of
		' a partial list.
		If Not qryFB.Item Is Nothing Then
			For intCtr As Integer = 0 To qryFB.Item.Length - 1
				NeedleMain.oAgora.Debug.Warning(qryFB.Item(intCtr).UserMessage, qryFB.Item(intCtr).DeveloperMessage)
			Next
			Return Nothing
		End If

		Return fldList

	End Function
	Public Function SuperFieldLookup(ByVal ProductCode As String, ByVal CodePath As String, ByVal SelectedText As String, ByVal OtherData As Needle.Lookup.DetailBasic) As String
		Dim qryItem As New csDtoQueryItem
		Dim qryFB As New csDtoQueryFeedBackList
		Dim lkpData As New csDtoLookup

		Try
			qryItem.QueryMode = Engine.csDtoQuery.LS_QUERY_MODE.IS_NONE
			qryItem.ProductCode = ProductCode

			qryFB = NeedleMain.oAgora.Direct.Fenteno.Query.FieldLookupGet(qryItem, CodePath, lkpData)
			If Not qryFB.Item Is Nothing Then
				For intCtr As Integer = 0 To UBound(qryFB.Item)
					NeedleMain.SafeMessage(qryFB.Item(intCtr).UserMessage + vbLf + qryFB.Item(intCtr).DeveloperMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
				Next
				Return ""
			End If

			Return Me.BasicLookup(lkpData, SelectedText, OtherData)

		Catch exp As Exception
			NeedleMain.oAgora.Debug.Warning(exp.Message)
			Return ""
		End Try

	End Function
	''' <summary>
	''' Returns the text of the first selected row when the dialog result is valid, otherwise "".
	''' </summary>
	Private Function BasicLookup(ByVal Data As csDtoLookup, ByVal SelectedText As String, ByVal OtherData As Needle.Lookup.DetailBasic) As String
		Dim lkp As New LookupBasic(ConvertDtoLookupToLookupDetailBasic(Data, SelectedText, OtherData))
		lkp.ShowDialog()
		If lkp.IsResultValid Then
			Return lkp.lvItem.SelectedItems(0).Text
		Else
			Return ""
		End If
	End Function

	' ADO Values
	Public Function ValueForRecordSet(ByVal Value As Object) As Object
		If Value Is Nothing Then Return Nothing

		Dim strItem As String

		Select Case TypeName(Value)
			Case "String"
				strItem = CType(Value, String)
				' Under the JET engine an empty string is replaced by a single space. Other types
				' pass through unchanged.
				If NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = Agora.Engine.csEngineConstants.LS_CONNECTION.IS_ORACLE AndAlso strItem = "" Then
					strItem = " "
				End If
				Return strItem
			Case Else
				Return Value
		End Select

	End Function
	Public Function ValueFormatForSql(ByVal Value As Object, Optional ByVal IgnoreUnicodeEnforcement As Boolean = False) As String
		'Value Formats For Various Supported DBMS
		' AD_ODBC_SQL
		'NULLS = ''
		'STRINGS = 'TEXT'
		'INT = 1
		'FLOAT = 1.2
		'DATES = {ts 'YYYY-MM-DD HH:MM:SS'}
		'BOOLEAN = 1 (TRUE) OR 0 (FALSE)
		' AD_MYSQL
		'NULLS = ''
		'STRINGS = 'TEXT'
		'INT = 1
		'FLOAT = 1.2
		'DATES = 'YYYY-MM-DD HH:MM:SS'
		'BOOLEAN = 1 (TRUE) OR 0 (FALSE)

		If Value Is Nothing Then
			' Nothing becomes a quoted empty literal, or a quoted space under JET, never SQL NULL.
			If NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = Agora.Engine.csEngineConstants.LS_CONNECTION.IS_ORACLE Then
				Return "' '"
			Else
				Return "''"
			End If
		End If

		Dim strItem As String
		Select Case TypeName(Value)
			Case "String"
				' Quotes are doubled before wrapping. For example, O'Neil becomes 'O''Neil', or
				' N'O''Neil' on SQL Server when Unicode is enforced.
				strItem = Value.ToString.Replace("'", "''")
				If NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = Agora.Engine.csEngineConstants.LS_CONNECTION.IS_ORACLE AndAlso strItem = "" Then
					strItem = " "
				End If
				strItem = "'" + strItem + "'"
				If Not IgnoreUnicodeEnforcement Then

					Select Case NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine
						Case Agora.Engine.csEngineConstants.LS_CONNECTION.IS_MSSQL
							strItem = "N" + strItem
							' Unicode is not enforced under oracle or when JET engine is used for now
					End Select
				End If
				Return strItem
			Case "Date"
				If NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = Agora.Engine.csEngineConstants.LS_CONNECTION.IS_MYSQL Then
					' This branch uses Date.ToString, which follows the current culture.
					strItem = "{" + Value.ToString + "}"
				Else
					Dim dte As Date = CDate(Value)
					' ODBC timestamp escape in the form {ts 'yyyy-MM-dd HH:mm:ss'}. Milliseconds
					' are dropped.
					strItem = "{ts '" + dte.Year.ToString("0000") + "-" + dte.Month.ToString("00") + "-" + dte.Day.ToString("00") + " " + dte.Hour.ToString("00") + ":" + dte.Minute.ToString("00") + ":" + dte.Second.ToString("00") + "'}"
				End If
				Return strItem
			Case "Boolean"
				If CBool(Value) Then
					strItem = "1"
				Else
					strItem = "0"
				End If
				Return strItem
			Case Else
				' Numbers and other types use ToString, which follows the current culture.
				Return Value.ToString
		End Select
	End Function
	''' <summary>
	''' Encodes a value as {type#text} for AdoValueFromString to read back. DBNull becomes {DBNULL},
	''' and unhandled types return Nothing after a warning.
	''' </summary>
	Public Function AdoValueToString(ByVal Value As Object, ByVal Type As DataTypeEnum) As String
		Try
			If IsDBNull(Value) Then Return "{DBNULL}"
			' Main One
			Select Case Type 'Comment out a social or cultural choice until we actually spcifty a locale by deleting this current line
				Case DataTypeEnum.adDBTimeStamp
					Dim d As Date = Value
					' Only the date is kept, as yyyyMMdd, so the time of day is lost on the round
					' trip.
					Return "{adDBTimeStamp#" + d.Year.ToString("0000") + d.Month.ToString("00") + d.Day.ToString("00") + "}"

				Case DataTypeEnum.adInteger
					Dim d1 As Int32 = Value
					Return "{adInteger#" + d1.ToString + "}"

				Case DataTypeEnum.adChar
					Dim d2 As String = Value
					' Char and varchar values are trimmed, so surrounding spaces are not restored
					' on decoding.
					Return "{adChar#" + d2.Trim + "}"

				Case DataTypeEnum.adVarChar
					Dim d3 As String = Value
					Return "{adVarChar#" + d3.Trim + "}"

				Case DataTypeEnum.adSmallInt
					Dim sh As Short = Value
					Return "{adSmallInt#" + sh.ToString + "}"

				Case DataTypeEnum.adNumeric
					Dim d4 As Decimal = Value ' Should be adNumeric but haven't been using it hence no type was saved in fenteno must be remedied
					Dim lgWhole As Long
					Dim strDecimal As String
					NeedleMain.String.DecimalSplit(d4, lgWhole, strDecimal)
					' A zero fraction is written as the whole number alone.
					If CInt(strDecimal) = 0 Then
						Return "{adNumeric#" + lgWhole.ToString + "}"
					End If
					' A whole part of zero carries no sign, so the minus is written explicitly for
					' values between -1 and 0.
					If lgWhole = 0 And d4 < 0 Then
						Return "{adNumeric#-0." + strDecimal + "}"
					End If
					Return "{adNumeric#" + lgWhole.ToString + "." + strDecimal + "}"

				Case Else
					NeedleMain.oAgora.Debug.Warning("Unhandled data type", Type.ToString)
					Return Nothing

			End Select
		Catch ex As Exception
			NeedleMain.oAgora.Debug.Warning("Unhandled exception", ex.Message)
			Return Nothing
		End Try

	End Function
	''' <summary>
	''' Decodes the {type#text} form and returns the type through ByRef. Text without a leading
	''' brace is returned as adChar. {DBNULL} returns "" with adEmpty rather than DBNull. An unknown
	''' tag returns "" and leaves Type unchanged.
	''' </summary>
	Public Function AdoValueFromString(ByVal Text As String, ByRef Type As DataTypeEnum) As Object
		Try
			If Text.StartsWith("{") Then
				If Text = "{DBNULL}" Then
					Type = DataTypeEnum.adEmpty
					Return ""
				End If
				' Strips the outer braces on the assumption that the last character is "}". For
				' example, "{adInteger#5}" becomes "adInteger#5".
				Text = Text.Substring(1, Text.Length - 2)

				' Only the part after the first "#" is used, so text after a second "#" is
				' dropped.
				Dim data() As String = Text.Split("#"c)
				Select Case data(0)
					Case "adDBTimeStamp"
						Type = DataTypeEnum.adDBTimeStamp
						' Rebuilds the date from yyyyMMdd at midnight.
						Dim d As New Date(CType(data(1).Substring(0, 4), Integer), CType(data(1).Substring(4, 2), Integer), CType(data(1).Substring(6, 2), Integer))
						Return d

					Case "adInteger"
						Type = DataTypeEnum.adInteger
						Return CType(data(1), Integer)

					Case "adChar"
						Type = DataTypeEnum.adChar
						Return data(1)

					Case "adVarChar"
						Type = DataTypeEnum.adVarChar
						Return data(1)

					Case "adSmallInt"
						Type = DataTypeEnum.adSmallInt
						Return CType(data(1), Short)

					Case "adNumeric"
						Type = DataTypeEnum.adNumeric
						Return CType(data(1), Decimal)

					Case Else
						' Invalid format

				End Select

			Else
				Type = DataTypeEnum.adChar
				Return Text
			End If

		Catch ex As Exception
			NeedleMain.oAgora.Debug.Warning(ex.Message)
			Return Nothing

		End Try

		' Invalid or unknown format
		Return ""

	End Function
#End Region
#End Region

End Class

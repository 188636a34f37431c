' Partial form code for two jobs: adding a product's connection and handling the setup window's
' buttons. ProductAddDatabase runs an external COM generator. If the generator leaves a product
' code behind, AutoUserAllocation gives every user access to that product. CmFileLookup_Click
' sends the selected connection to a cube add, a plug-in window or a file browse, based on its
' engine. ProductArrayAdd stores a new numbered sub-connection under the current product.
' CmOK_Click saves connection, language, favorites and email settings, then closes the form. Most
' paths rely on mCurrentConnection as a 1-based index into EngineBase.curcon, where 0 means no
' connection is selected.
Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form
	
	
	Private Sub ProductAddDatabase(ByRef PlatForm As LS_ALCHEMY_DEF_GENERATOR_TYPE)
		Dim Controller As Object
		Dim PassWord As String
		
		PassWord = ""
		' Resume Next only covers the CreateObject step, so a missing COM class is caught by the
		' Err.Number test and reported as a warning. Later failures go to ErrorHandler instead.
		On Error Resume Next
		
		Err.Clear()
		EngineBase.LogMessage("ProductAddDatabase", "PlatForm=" & CStr(PlatForm))
		Controller = CreateObject("LsAgAlGn.RenverexAlchemyDefGenerator")
		If Err.Number <> 0 Then
			EngineBase.SystemWarning("ProductAddDatabase", "ERROR can't create LsAgAlGn.RenverexAlchemyDefGenerator" & vbLf & "Error=" & CStr(Err.Number) & " " & Err.Description)
			Exit Sub
		End If
		On Error GoTo ErrorHandler
		' Add returning True clears PassWord, so user allocation only runs when Add returns False
		' and a non-empty value is left in PassWord. That value is passed on as the product code.
		If Controller.Add(PlatForm, "", PassWord, EngineBase.ec.Translation) Then
			PassWord = ""
		End If
		Controller = Nothing
		' The connection list is refreshed before the allocation so the new product's code can be
		' found in curcon. It is refreshed again afterwards because the allocation starts and
		' shuts down the system.
		EngineBase.ConnectRefesh()
		If PassWord <> "" Then
			AutoUserAllocation(Trim(PassWord))
		End If
		EngineBase.ConnectRefesh()
		ConnectionDetailsDisplayAll()
		' Lets pending UI messages run so the refreshed details are shown before the click handler
		' re-reads the selection.
		System.Windows.Forms.Application.DoEvents()
		
		ConnectionsClickEvent()
		Exit Sub
		
ErrorHandler: 
		EngineBase.SystemWarning("ProductAddDatabase", "Error " & CStr(Err.Number) & " " & Err.Description)
	End Sub
	
	Private Sub AutoUserAllocation(ByVal ProductCode As String)
		
		Dim CounterC As Integer
		Dim IsThumbRule As Boolean
		Dim CounterB As Integer
		Dim UserAllocationList() As String
		Dim UserAllocationCount As Long
		Dim UserListReader As IDataReader

		UserAllocationList = New String(0) {""}
		
		On Error GoTo ErrorHandler
		
		' The first connection whose ProductCode matches sets CounterC. CounterC stays 0 when
		' nothing matches, and the sub then exits before the system is started, so no shutdown is
		' needed.
		For CounterB = 1 To EngineBase.curcon.Count
			If EngineBase.curcon.Item(CounterB).ProductCode = ProductCode Then CounterC = CounterB : Exit For
		Next CounterB
		If CounterC = 0 Then Exit Sub
		' SilentRunning is only held True during SystemStart. Every path after a start, whether it
		' succeeds, exits early or errors, ends with SystemShutdown.
		EngineBase.ec.SilentRunning = True
		If EngineBase.SystemStart(True) <> LS_START.IS_OK Then
			EngineBase.ec.SilentRunning = False
			EngineBase.SystemShutdown(EngineBase.ec.Application)
			Exit Sub
		End If
		EngineBase.ec.SilentRunning = False
		UserListReader = Nothing
		EngineBase.ServerRegisterFind(EngineBase.SerialModuleUserAllocationKeyLike(ProductCode, 0), False, "", False, UserListReader, True)
		'FIND OUT IF USERS ARE STARTED ALREADY. IF SO, THIS ROUTINE WORKS
		'AGAINST MANUAL ADJUSTED PRIORITY LISTS
		IsThumbRule = False
		' Any register record matching the product's allocation key makes IsThumbRule True. The
		' loop just steps through the reader to its end.
		Do Until EngineBase.ServerRegisterEof(UserListReader)
			IsThumbRule = True
			EngineBase.ServerRegisterMoveNext(UserListReader)
		Loop 
		If IsThumbRule = True Then
			EngineBase.SystemShutdown(EngineBase.ec.Application)
			Exit Sub
		End If
		'GET ALL USER
		EngineBase.UserFind("<ALL>", False, False)
		Do Until EngineBase.UserEOF
			UserAllocationCount += 1
			' The list is 1-based and element 0 stays "". For example, three users give bounds
			' 0..3 with UserAllocationCount = 3, and that count is passed to each save.
			ReDim Preserve UserAllocationList(UserAllocationCount)
			UserAllocationList(UserAllocationCount) = EngineBase.CurUser.Code
			EngineBase.UserMoveNext()
		Loop 
		'ADD EACH USER TO ALL MICROSOFT APPLICAIONS
		If UserAllocationCount <> 0 Then
			' The same user list is saved once for each of nine application types, all against
			' connection CounterC with the argument 1.
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_ALERT, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_EXECUTIVE, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_XL, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_WORD, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_ETL, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_GENERATOR, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_REPORT_DESK, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_REPORT_WRITER, UserAllocationList, UserAllocationCount)
			EngineBase.SerialModuleUserAllocationSave(CounterC, 1, LS_APPLICATION.IS_WAREHOUSE, UserAllocationList, UserAllocationCount)
		End If
		EngineBase.SystemShutdown(EngineBase.ec.Application)
		Exit Sub
		
ErrorHandler: 
		EngineBase.ec.SilentRunning = False
		EngineBase.SystemWarning("FrmSetup.AutoUserAllocation", "Error " & CStr(Err.Number) & " " & Err.Description)
		EngineBase.SystemShutdown(EngineBase.ec.Application)
	End Sub
	
	Private Sub CmLanguageSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmLanguageSettings.Click
	End Sub
	
	Private Sub CmOdbcLookup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmOdbcLookup.Click
		' Resume Next means a failed Shell or lookup is silently ignored. Odbcad32.exe is the
		' Windows ODBC data source administrator, launched when the Access file box is hidden.
		On Error Resume Next
		System.Windows.Forms.Application.DoEvents()
		If TxAccessFile.Visible Then
			FileLookup(TxAccessFile, "Access (*.mdb)|*.mdb")
		Else
			Shell("Odbcad32.exe", AppWinStyle.NormalFocus)
		End If
	End Sub
	
	Private Sub CmFileLookup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmFileLookup.Click
		On Error GoTo ErrorHandler
		If mCurrentConnection = 0 Then Exit Sub
		' The selected connection's engine picks the action: OLAP engines add a cube, plug-ins
		' open their own setup window, and Access and FoxPro browse with their system-file masks.
		Select Case EngineBase.curcon.Item(mCurrentConnection).Engine
			Case LS_CONNECTION.IS_MSOLAP, LS_CONNECTION.IS_MISAG
				ProductAddCube()
			Case LS_CONNECTION.IS_PLUGIN
				PlugInSetup(False)
			Case LS_CONNECTION.IS_ACCESS
				FileLookup(TxDatabase, "Access system (*.mdw)|*.mdw")
			Case LS_CONNECTION.IS_FOXPRO
				FileLookup(TxDatabase, "FoxPro system (*.dbc)|*.dbc")
			Case Else
				FileLookup(TxDatabase, "*.*")
		End Select
		Exit Sub
ErrorHandler: 
		EngineBase.SystemWarning("CmFileLookup_Click", "Error " & CStr(Err.Number) & " " & Err.Description)
	End Sub
	
	''' <summary>
	''' Returns True only from ErrorHandler, meaning the COM object could not be created or used.
	''' Otherwise it returns the default False. TestOnly True runs a Start/Shutdown check, and False
	''' opens the plug-in's own setup window.
	''' </summary>
	Private Function PlugInSetup(ByRef TestOnly As Boolean) As Boolean
		Dim ObjectName As String
		Dim Controller As Object
		Dim PassWord As String
		
		PassWord = ""
		On Error GoTo ErrorHandler
		' The COM class name comes from the connection's Database field plus
		' ".RenverexAlchemyPlugIn".
		ObjectName = EngineBase.curcon.Item(mCurrentConnection).Database & ".RenverexAlchemyPlugIn"
		Controller = CreateObject(ObjectName)
		If TestOnly = True Then
			' When Start returns True, a non-empty PassWord is shown as the error text. Otherwise
			' the generic failed-object message is shown.
			If Controller.Start(EngineBase.curcon.Item(mCurrentConnection).UserID, PassWord) = True Then
				If PassWord <> "" Then
					MsgBox(PassWord, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, EngineBase.TranslateMes("@SETUP_ERROR"))
				Else
					MsgBox(EngineBase.TranslateMes("@FAILED_OBJECT", ObjectName) & vbLf & EngineBase.TranslateMes("@ERROR%", CStr(Err.Number) & " " & Err.Description), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, EngineBase.TranslateMes("@SETUP_ERROR"))
				End If
			End If
			Controller.Shutdown()
		Else
			Controller.SetupWindow(EngineBase.curcon.Item(mCurrentConnection).UserID)
		End If
		
		Controller = Nothing
		Exit Function
		
ErrorHandler: 
		Beep()
		PlugInSetup = True
		EngineBase.LogMessage("ERROR", "PlugInSetup " & ObjectName & CStr(Err.Number) & " " & Err.Description)
		MsgBox(EngineBase.TranslateMes("@FAILED_OBJECT", ObjectName) & vbLf & EngineBase.TranslateMes("@ERROR%", CStr(Err.Number) & " " & Err.Description), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, EngineBase.TranslateMes("@SETUP_ERROR"))
	End Function
	
	Private Sub FileLookup(ByRef TxObject As System.Windows.Forms.TextBox, ByRef FileMask As String)
		Dim FilePath As String
		On Error GoTo L1
		' Plug-in connections are configured through their own window, so they are never browsed
		' here.
		If mCurrentConnection <> 0 Then
			If EngineBase.curcon.Item(mCurrentConnection).Engine = LS_CONNECTION.IS_PLUGIN Then
				MsgBox("Open Plug in Setup Window", MsgBoxStyle.Information)
				Exit Sub
			End If
		End If
		' Browsing only happens when the database label shows the translated directory caption.
		' The browse starts from the textbox's current text.
		If LbDatabase.Text = EngineBase.TranslateMes("@DIRECTORY") Then
			FilePath = TxObject.Text
			' A True result from BrowseWindow leaves the textbox unchanged, and so does an empty
			' returned path.
			If EngineBase.BrowseWindow(Me.Handle.ToInt32, FrConnectionDetails.Text, FilePath, 0, LS_BROWSE_FLAG.IS_DEFAULT) Then Exit Sub
			If FilePath <> "" Then TxObject.Text = FilePath
		Else
			On Error GoTo 0
		End If
		Exit Sub
L1: 
		EngineBase.SystemWarning("FileLookup", "Error " & CStr(Err.Number) & " " & Err.Description)
	End Sub
	
	Private Sub CmHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmHelp.Click
		' Shows help for the selected connection's product first, then the general client setup
		' topic.
		EngineBase.WindowHelpBasedOnProductConIndex(mCurrentConnection, True)
		EngineBase.WindowHelp("ClientSetup", "")
	End Sub
	
	Private Sub CmOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmOK.Click
		
		'SAVE FAVORITES SERVER OR LOCAL
		
		Dim CounterA, CounterB As Short
		'SAVE EMAIL SETTINGS
		'LANGUAGE SETUP
		
		EngineBase.ConnectSettingsSave()
		
		' Saves 16 language slots, 0 to 15, under two-digit key prefixes. For example, slot 3
		' writes keys such as "03_Font". A character-set error only raises a message; the value is
		' still saved.
		For CounterB = 0 To 15
			With EngineBase
				CounterA = CounterB
				EngineBase.ClientSetData("LS_LAN", Format(CounterA, "00") & "_Font", .Lang.Item(CounterA).Font)
				EngineBase.ClientSetData("LS_LAN", Format(CounterA, "00") & "_FontFixed", .Lang.Item(CounterA).FontP)
				EngineBase.ClientSetData("LS_LAN", Format(CounterA, "00") & "_UserName", .Lang.Item(CounterA).UserName)
				If EngineBase.FormulaOneCharSetCheckForErrors(CounterB) Then
					Beep()
					MsgBox(EngineBase.TranslateMes("@F1_CHAR_SET"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, .Lang.Item(CounterA).UserName)
				End If
				EngineBase.ClientSetData("LS_LAN", Format(CounterA, "00") & "_F1CharSet", CStr(.Lang.Item(CounterA).FormulaOneCharSet))
			End With
		Next 

		' Option 0 checked stores "Yes"; anything else stores "No".
		EngineBase.ClientSetData("LS_SYS", "FavoritesLocServer", EngineBase.xif(OpFavoritesLocation(0).Checked = True, "Yes", "No"))

		If EngineBase.oEmailSettings IsNot Nothing Then EmailUpdate(EngineBase.oEmailSettings)
		
		' Marks the form as not cancelled before closing.
		mFormCancelled = False
		Me.Close()
	End Sub
	
	Private Sub ProductArrayAdd()
		Dim ConnectionCount As Short
		Dim NewEntry As Short
		Dim ConnectionTotal As Short
		Dim CurrentCount As Short
		Dim Group As String
		Dim DescriptionNew As String
		Dim DescriptionOld As String
		
		DescriptionNew = ""
		Group = ""
		DescriptionOld = ""
		On Error GoTo ErrorHandler
		' The default button is No, so only an explicit Yes continues.
		If MsgBox(EngineBase.TranslateMes("@CONNECT_NEW", TxProduct.Text), MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, TxProduct.Text) <> MsgBoxResult.Yes Then Exit Sub
L0: 
		' On a retry after a duplicate, the previous entry is pre-filled. A blank or cancelled
		' input ends the sub without changes.
		DescriptionNew = Trim(InputBox(EngineBase.TranslateMes("@CONNECT_NEW", TxProduct.Text), TxProduct.Text, DescriptionNew))
		If DescriptionNew = "" Then Exit Sub
		With EngineBase
			ConnectionCount = 0
			' Scans slots 1 to 99. The first slot where ClientFind returns True becomes
			' ConnectionTotal, which is the slot that gets written. Each slot where it returns
			' False is compared with the new description, ignoring case and surrounding spaces,
			' and the last such slot becomes ConnectionCount. For example, if slots 1 and 2 return
			' False, ConnectionTotal is 3, ConnectionCount is 2, and SubMax becomes 3.
			For NewEntry = 1 To 99
				If EngineBase.ClientFind("AL_CON_SUB", EngineBase.ConnectSettingsGroupSubConnectionKey(.curcon.Item(mCurrentConnection).ProductCode, NewEntry, "SubDesc"), DescriptionOld) Then
					If ConnectionTotal = 0 Then ConnectionTotal = NewEntry
				Else
					If UCase(Trim(DescriptionOld)) = UCase(DescriptionNew) Then
						Beep()
						MsgBox(EngineBase.TranslateMes("@CODE_IN_USE%", DescriptionNew), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, TxProduct.Text)
						GoTo L0
					End If
					ConnectionCount = NewEntry
				End If
			Next NewEntry
			If ConnectionTotal > ConnectionCount Then ConnectionCount = ConnectionTotal
			' If no slot returned True, ConnectionTotal is still 0 and the key group is built for
			' index 0.
			Group = EngineBase.ConnectSettingsGroupSubConnectionKey(.curcon.Item(mCurrentConnection).ProductCode, ConnectionTotal, "")
			EngineBase.ClientSetData("AL_CON_SUB", .curcon.Item(mCurrentConnection).ProductCode & ":SubMax", CStr(ConnectionCount))
			EngineBase.ClientSetData("AL_CON_SUB", Group & "SubDesc", DescriptionNew)
			EngineBase.ClientSetData("AL_CON_SUB", Group & "SubAlias", "")
			EngineBase.ClientSetData("AL_CON_SUB", Group & "Enabled", "Yes")
			EngineBase.ClientSetData("AL_CON_SUB", Group & "Status", CStr(0))
			EngineBase.ClientSetData("AL_CON_SUB", Group & "DSN", "")
			EngineBase.ClientSetData("AL_CON_SUB", Group & "Database", "")
			' The new sub-connection copies the parent's user, engine, timeout and OEM setting.
			' The parent's password is stored after SecretDecode, while DSN and database are left
			' empty.
			EngineBase.ClientSetData("AL_CON_SUB", Group & "UserID", .curcon.Item(mCurrentConnection).UserID)
			EngineBase.ClientSetData("AL_CON_SUB", Group & "Password", EngineBase.SecretDecode(.curcon.Item(mCurrentConnection).Password))
			EngineBase.ClientSetData("AL_CON_SUB", Group & "Engine", CStr(.curcon.Item(mCurrentConnection).Engine))
			EngineBase.ClientSetData("AL_CON_SUB", Group & "QueryTimeOut", CStr(.curcon.Item(mCurrentConnection).QueryTimeOut))
			EngineBase.ClientSetData("AL_CON_SUB", Group & "OEMtoANSI", CStr(.curcon.Item(mCurrentConnection).ConvertOEMtoANSI))
			CurrentCount = mCurrentConnection + 1
		End With
		' Reloads the settings so the new sub-connection appears in curcon before the display is
		' rebuilt.
		EngineBase.ConnectSettingsLoad()
		ConnectionDetailsDisplayAll()
		System.Windows.Forms.Application.DoEvents()
		System.Windows.Forms.Application.DoEvents()
		ConnectionsClickEvent()
		Exit Sub
		
ErrorHandler: 
		EngineBase.SystemWarning("FrmSetup.ProductArrayAdd", "Error " & CStr(Err.Number) & " " & Err.Description)
	End Sub
End Class

' Loads the connection record EngineBase.curcon.Item(mCurrentConnection) into the setup form's
' connection panel. It first sets the add and delete menus, the sub-connection and alias fields,
' and the raw DSN, database, user and timeout values. It then rebuilds the platform combo from the
' record's Platforms string and selects the entry for its engine. Next it resets every field to a
' default layout, which a per-engine Select Case hides, relabels or bolds. It needs
' mCurrentConnection to index an existing record and LvConnections to have a selected item, and it
' leaves the shared field mCmProductArrayDelete_Visible set for the delete menus and the sub-code
' label's bold font.
#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility
#End Region

Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Fills every connection field, lookup and option from EngineBase.curcon.Item(mCurrentConnection),
	''' showing only the fields the connection's engine uses.
	''' </summary>
	Private Sub ConnectionDisplay()
		
		' Any error before the icon step jumps to ErrorHandler, so the panel can be left partly
		' filled with the earlier connection's values in the later controls.
		On Error GoTo ErrorHandler
		
		Dim i As Short
		
		TxProduct.text = EngineBase.TranslateMes(EngineBase.curcon.Item(mCurrentConnection).ProductDesc)
		
		
		' The install button appears only when the install script is non-blank after trimming; a
		' script of spaces counts as empty.
		CmFentenoInstall.Visible = Trim(EngineBase.curcon.Item(mCurrentConnection).Scripting.InstallScript) <> ""
		
		
		' Connection 1 can never add or delete connections, whatever its engine or product code.
		If mCurrentConnection = 1 Then
			MenuAddConnection.Enabled = False
			ConMenuConnectionAdd.Enabled = False
			
			MenuDeleteConnection.Enabled = False
			ConMenuConnectionDelete.Enabled = False
			mCmProductArrayDelete_Visible = False
			
		Else
			
			' OLAP-type engines (MSOLAP and MISAG) cannot spawn new connections from the menu;
			' every other engine can.
			Select Case EngineBase.curcon.Item(mCurrentConnection).Engine
				Case csEngineConstants.LS_CONNECTION.IS_MSOLAP, csEngineConstants.LS_CONNECTION.IS_MISAG
					MenuAddConnection.Enabled = False
					ConMenuConnectionAdd.Enabled = False
					
				Case Else
					MenuAddConnection.Enabled = True
					ConMenuConnectionAdd.Enabled = True
			End Select
			' A child sub-connection (Id above zero and not the parent) is always deletable;
			' parents and standalone records fall through to the product-code test.
			If Not EngineBase.curcon.Item(mCurrentConnection).SubConnection.IsParent And EngineBase.curcon.Item(mCurrentConnection).SubConnection.Id > 0 Then
				
				mCmProductArrayDelete_Visible = True
				
			Else
				
				
				' Only the first three characters of ProductCode are compared, so "CB-1234" gives
				' "CB-" and is deletable, while "cb-1234" is not, because the match is
				' case-sensitive.
				Select Case Microsoft.VisualBasic.Left(EngineBase.curcon.Item(mCurrentConnection).ProductCode, 3)
					Case "LS-", "CB-"
						mCmProductArrayDelete_Visible = True
					Case Else
						mCmProductArrayDelete_Visible = False
				End Select
			End If
			' The menu and context-menu delete items follow the same flag, which also sets the
			' sub-code label's bold font further down.
			MenuDeleteConnection.Enabled = mCmProductArrayDelete_Visible
			ConMenuConnectionDelete.Enabled = mCmProductArrayDelete_Visible
		End If
		' The sub-connection frame is shown only for children, with their code read-only; parents
		' hide it, and standalone records also clear the description so no earlier value remains.
		If EngineBase.curcon.Item(mCurrentConnection).SubConnection.Id > 0 Or EngineBase.curcon.Item(mCurrentConnection).SubConnection.IsParent Then
			
			If EngineBase.curcon.Item(mCurrentConnection).SubConnection.IsParent Then
				FrProductSubIndex.Visible = False
			Else
				FrProductSubIndex.Visible = True
				LbProductSubCode.Visible = True
				TxProductSubDescription.Visible = True
				TxProductSubDescription.Enabled = False
				TxProductSubDescription.ReadOnly = True
				TxProductSubDescription.text = EngineBase.curcon.Item(mCurrentConnection).SubConnection.Code
			End If
		Else
			FrProductSubIndex.Visible = False
			TxProductSubDescription.text = ""
			
		End If
		
		' Primary connections carry no alias, so the alias box is cleared as well as hidden.
		If EngineBase.curcon.Item(mCurrentConnection).UseAsPrimary Then
			LbProductAlias.Visible = False
			TxProductSubAlias.text = ""
			TxProductSubAlias.Visible = False
		Else
			LbProductAlias.Visible = True
			TxProductSubAlias.Visible = True
			TxProductSubAlias.text = EngineBase.curcon.Item(mCurrentConnection).SubConnection.SubAlias
		End If
		
		
		
		
		
		' For Access and Excel the file path is kept in Database and shown in TxAccessFile, while
		' DSN goes into TxDatabase; FoxPro keeps its path in Database; all other engines show DSN
		' in the combo.
		Select Case EngineBase.curcon.Item(mCurrentConnection).Engine
			Case csEngineConstants.LS_CONNECTION.IS_ACCESS, csEngineConstants.LS_CONNECTION.IS_XL
				TxAccessFile.text = EngineBase.curcon.Item(mCurrentConnection).Database
				TxDatabase.text = EngineBase.curcon.Item(mCurrentConnection).DSN
			Case csEngineConstants.LS_CONNECTION.IS_FOXPRO
				TxAccessFile.text = ""
				CbDSN.text = ""
				TxDatabase.text = EngineBase.curcon.Item(mCurrentConnection).Database
			Case Else
				CbDSN.text = EngineBase.curcon.Item(mCurrentConnection).DSN
				TxDatabase.text = EngineBase.curcon.Item(mCurrentConnection).Database
		End Select
		
		TxUserID.text = EngineBase.curcon.Item(mCurrentConnection).UserID
		' The box shows LS_DUMMY_PASSWORD while Tag holds the stored password, so the real value
		' never appears as the field's text.
		TxPassword.text = LS_DUMMY_PASSWORD
		TxPassword.Tag = EngineBase.curcon.Item(mCurrentConnection).Password
		TxQueryTimeOut.text = EngineBase.curcon.Item(mCurrentConnection).QueryTimeOut
		LbProductSubCode.Font = VB6.FontChangeBold(LbProductSubCode.Font, mCmProductArrayDelete_Visible)
		
		' ConnectionDisplayStatus is given the same index, so it works on the same record as the
		' rest of this method.
		ConnectionDisplayStatus(mCurrentConnection)
		
		' The platform list is rebuilt on every call, so items from the previously displayed
		' connection never carry over.
		CbDbSelect.Items.Clear()
		
		' InStr returns the match position, and a nonzero position counts as True; tokens are
		' found as substrings, so "ORACLE,MS-SQL" adds SQL Server (data 1) and then Oracle (data
		' 3), in the order of these lines rather than the order of the string.
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "MS-SQL") Then CbDbSelect.Items.Add((New VB6.ListBoxItem(EngineBase.TranslateMes("@MS_SQL"), 1)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "MS-OLAP") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Microsoft Analysis Services", 2)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "ACCESS") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Microsoft Access", 4)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "FOXPRO") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Microsoft FoxPro", 6)))
		
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "ORACLE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Oracle", 3)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "DB2") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("DB2", 10)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "DBASE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("dBase", 5)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "SYBASE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Sybase", 7)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "CACHE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Cache", 8)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "CONCORDE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Concorde", 9)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "BTRIEVE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Pervasive Btrieve", 11)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "RETRIEVE") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("Retrieve", 12)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "MICROFOCUS") Then CbDbSelect.Items.Add((New VB6.ListBoxItem("MicroFocus", 13)))
		
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "XL") Then CbDbSelect.Items.Add((New VB6.ListBoxItem(EngineBase.TranslateMes("@MS_EXCEL"), 14)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "TEXT") Then CbDbSelect.Items.Add((New VB6.ListBoxItem(EngineBase.TranslateMes("@SQL_TEXT"), 15)))
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "MYSQL") Then CbDbSelect.Items.Add((New VB6.ListBoxItem(EngineBase.TranslateMes("MySQL"), 17)))
		
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "OTHER") Then CbDbSelect.Items.Add((New VB6.ListBoxItem(EngineBase.TranslateMes("@OTHER"), 18)))
		
		' A plug-in entry is captioned with the connection's DSN when that is non-empty, otherwise
		' "Plug In", and always carries item data 99.
		If InStr(EngineBase.curcon.Item(mCurrentConnection).Platforms, "PLUGIN") Then CbDbSelect.Items.Add((New VB6.ListBoxItem(EngineBase.xif(EngineBase.curcon.Item(mCurrentConnection).DSN <> "", EngineBase.curcon.Item(mCurrentConnection).DSN, "Plug In"), 99)))
		
		
		
		
		' The entry whose item data equals Engine is selected; for an Oracle record the loop stops
		' on the item with data 3, and if no platform matches the engine, nothing is selected.
		For i = 0 To (CbDbSelect.Items.Count) - 1
			If VB6.GetItemData(CbDbSelect, i) = EngineBase.curcon.Item(mCurrentConnection).Engine Then
				CbDbSelect.SelectedIndex = i
				Exit For
			End If
		Next 
		
		' Every control is reset to a common default layout here, before the engine Select Case,
		' so each engine case only states where it differs; reversing the order would let one
		' connection's layout leak into the next.
		CbDSN.Visible = True
		CbDSN.Enabled = True
		
		LbDSN.Visible = True
		LbDatabase.Visible = True
		TxDatabase.Visible = True
		TxDatabase.Enabled = True
		
		CmOdbcLookup.Visible = True
		LbDSN.Visible = True
		CmFileLookup.Visible = False
		
		LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, False)
		LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, False)
		LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, False)
		
		TxAccessFile.Visible = False
		
		LbUserID.Visible = True
		LbUserID.text = EngineBase.TranslateMes((LbUserID.Tag))
		
		LbPassword.Visible = True
		TxUserID.Visible = True
		TxPassword.Visible = True
		
		LbDSN.text = EngineBase.TranslateMes("@DSN")
		
		LbTimeout.Visible = True
		TxQueryTimeOut.Visible = True
		LbSeconds.Visible = True
		CkDSNOther.Visible = False
		
		For i = 0 To (CbDbSelect.SelectedIndex - 1)
			If VB6.GetItemData(CbDbSelect, i) = EngineBase.curcon.Item(mCurrentConnection).Engine Then
				CbDbSelect.SelectedIndex = i
				Exit For
			End If
		Next 
		
		' Engines with no case here keep the defaults: DSN combo with ODBC lookup, database box,
		' user, password and timeout.
		Select Case EngineBase.curcon.Item(mCurrentConnection).Engine
			Case csEngineConstants.LS_CONNECTION.IS_MSSQL
				LbDatabase.text = EngineBase.TranslateMes("@DB")
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, True)
				
			Case csEngineConstants.LS_CONNECTION.IS_OTHER
				CbDSN.Visible = False
				' The text box is moved onto the DSN combo's position so it takes the combo's
				' place; here it shows the value loaded earlier from the Case Else branch above.
				TxAccessFile.Top = CbDSN.Top
				TxAccessFile.Visible = True
				LbDSN.Visible = True
				LbDSN.text = EngineBase.TranslateMes("@CONNECT_STR")
				LbDSN.Font = VB6.FontChangeBold(LbDSN.Font, True)
				LbDatabase.Visible = True
				LbDatabase.text = EngineBase.TranslateMes("@PARAMETER")
				
				CbDSN.Visible = False
				
				CmOdbcLookup.Visible = False
				CmFileLookup.Visible = False
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, True)
				LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, True)
				
			' Both OLAP engines use a file lookup in place of the ODBC list and label the DSN as a
			' server name.
			Case csEngineConstants.LS_CONNECTION.IS_MSOLAP, csEngineConstants.LS_CONNECTION.IS_MISAG
				CmFileLookup.Visible = True
				CbDSN.Enabled = True
				LbDSN.text = EngineBase.TranslateMes("@ODBC_SERV_NAME")
				LbDatabase.text = EngineBase.TranslateMes("@DB")
				LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, True)
				TxDatabase.Enabled = True
				
				CmFileLookup.Visible = True
				CmOdbcLookup.Visible = False
				
				' Only MSOLAP hides the credentials; MISAG keeps user and password visible.
				If EngineBase.curcon.Item(mCurrentConnection).Engine = csEngineConstants.LS_CONNECTION.IS_MSOLAP Then
					LbUserID.Visible = False
					LbPassword.Visible = False
					TxUserID.Visible = False
					TxPassword.Visible = False
				End If
				
			Case csEngineConstants.LS_CONNECTION.IS_ORACLE
				
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, True)
				
			Case csEngineConstants.LS_CONNECTION.IS_DB2
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, True)
				
			Case csEngineConstants.LS_CONNECTION.IS_ACCESS
				
				CbDSN.Visible = False
				
				TxAccessFile.Top = CbDSN.Top
				TxAccessFile.Visible = True
				LbDSN.Visible = True
				LbDSN.text = EngineBase.TranslateMes("@FILENAME")
				LbDSN.Font = VB6.FontChangeBold(LbDSN.Font, True)
				LbDatabase.Visible = True
				LbDatabase.text = EngineBase.TranslateMes("@SYSTEM_DATABAS")
				CbDSN.Visible = False
				
				CmOdbcLookup.Visible = True
				CmFileLookup.Visible = True
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, False)
				LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, False)
				
			Case csEngineConstants.LS_CONNECTION.IS_DBASE
				LbDatabase.text = EngineBase.TranslateMes("@DIRECTORY")
				LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, True)
				
				TxDatabase.Visible = True
				CmFileLookup.Visible = True
				LbUserID.Visible = False
				LbPassword.Visible = False
				TxUserID.Visible = False
				TxPassword.Visible = False
				
			Case csEngineConstants.LS_CONNECTION.IS_FOXPRO
				CbDSN.Visible = False
				LbDSN.Visible = False
				CmOdbcLookup.Visible = False
				LbDatabase.Visible = True
				LbDatabase.text = EngineBase.TranslateMes("@SYSTEM_DATABAS")
				LbDatabase.Font = VB6.FontChangeBold(LbDatabase.Font, True)
				CmFileLookup.Visible = True
				
				' FoxPro reuses the user ID label and box for options, so TxUserID holds options
				' text for this engine.
				LbUserID.text = EngineBase.TranslateMes("@OPTIONS")
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, False)
				
			Case csEngineConstants.LS_CONNECTION.IS_SYBASE
				LbDatabase.text = EngineBase.TranslateMes("@ODBC_SERV_NAME")
				
			Case csEngineConstants.LS_CONNECTION.IS_CACHE
				LbDatabase.text = EngineBase.TranslateMes("@DB")
				
			Case csEngineConstants.LS_CONNECTION.IS_CONCORDE
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, False)
				
			Case csEngineConstants.LS_CONNECTION.IS_BTRIEVE
				
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				CmFileLookup.Visible = False
				LbUserID.Visible = False
				LbPassword.Visible = False
				TxUserID.Visible = False
				TxPassword.Visible = False
				
				
			Case csEngineConstants.LS_CONNECTION.IS_RETRIEVE
				
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, True)
				
			Case csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
				
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				CmFileLookup.Visible = False
				LbUserID.Visible = False
				LbPassword.Visible = False
				TxUserID.Visible = False
				TxPassword.Visible = False
				
			Case csEngineConstants.LS_CONNECTION.IS_XL
				
				CbDSN.Visible = False
				
				TxAccessFile.Top = CbDSN.Top
				TxAccessFile.Visible = True
				LbDSN.Visible = True
				LbDSN.text = EngineBase.TranslateMes("@FILENAME")
				LbDSN.Font = VB6.FontChangeBold(LbDSN.Font, True)
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				' The header checkbox takes the place of the hidden database box, on the same top
				' and left coordinates.
				CkDSNOther.text = EngineBase.TranslateMes("@HEADERRECORD")
				CkDSNOther.Top = TxDatabase.Top
				CkDSNOther.Left = TxDatabase.Left
				
				' The test is case-insensitive, so a DSN such as "Excel 8.0;hdr=yes" becomes
				' "EXCEL 8.0;HDR=YES" and the box is checked; any other text leaves it unchecked.
				If InStr(UCase(EngineBase.curcon.Item(mCurrentConnection).DSN), "HDR=YES") Then
					CkDSNOther.CheckState = System.Windows.Forms.CheckState.Checked
				Else
					CkDSNOther.CheckState = System.Windows.Forms.CheckState.Unchecked
				End If
				
				CkDSNOther.Visible = True
				CbDSN.Visible = False
				
				CmOdbcLookup.Visible = True
				CmFileLookup.Visible = False
				LbUserID.Visible = False
				LbPassword.Visible = False
				TxUserID.Visible = False
				TxPassword.Visible = False
				
			Case csEngineConstants.LS_CONNECTION.IS_TEXT
				
				LbDatabase.Visible = False
				TxDatabase.Visible = False
				LbUserID.Visible = False
				LbPassword.Visible = False
				TxUserID.Visible = False
				TxPassword.Visible = False
				
			' Plug-ins show their client setup in a disabled database box and hide the timeout,
			' user and password fields entirely.
			Case csEngineConstants.LS_CONNECTION.IS_PLUGIN
				CbDSN.Visible = False
				LbDSN.Visible = False
				LbDatabase.Visible = True
				LbDatabase.text = EngineBase.TranslateMes("@CLIENT_SETUP")
				TxDatabase.Visible = True
				TxDatabase.Enabled = False
				CmFileLookup.Visible = True
				CmOdbcLookup.Visible = False
				
				LbTimeout.Visible = False
				LbSeconds.Visible = False
				TxQueryTimeOut.Visible = False
				
				LbUserID.Visible = False
				LbPassword.Visible = False
				TxUserID.Visible = False
				TxPassword.Visible = False
				
			Case csEngineConstants.LS_CONNECTION.IS_MYSQL
				LbDatabase.text = EngineBase.TranslateMes("@DB")
				LbUserID.Font = VB6.FontChangeBold(LbUserID.Font, True)
				
		End Select
		
		' The picture is cleared first so the previous connection's icon does not stay when this
		' one has none or fails to load.
		ImProduct.image = Nothing
		
		If EngineBase.curcon.Item(mCurrentConnection).GraphicsIconFileName(1) <> "" Then
			' A failure to load the icon file is skipped; Resume Next stays in force until the end
			' of the method, so errors in the checkbox steps below are skipped instead of reaching
			' ErrorHandler.
			On Error Resume Next
			ImProduct.image = Image.FromFile(EngineBase.curcon.Item(mCurrentConnection).GraphicsIconFileName(2))
		End If
		
		' A product code of "Vision" in any letter case is always enabled: its checkbox is hidden
		' and the list row is forced to checked, which needs a selected row in LvConnections.
		If UCase(EngineBase.curcon.Item(mCurrentConnection).ProductCode) = UCase("Vision") Then
			CkConnectionEnable.CheckState = System.Windows.Forms.CheckState.Checked
			CkConnectionEnable.Visible = False
			LvConnections.SelectedItems(0).Checked = True
		Else
			' For every other product the enable checkbox mirrors the checked state of the
			' selected list row, not a field of the connection record.
			CkConnectionEnable.CheckState = EngineBase.xif(LvConnections.SelectedItems(0).Checked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
			CkConnectionEnable.Visible = True
		End If
		
		CkConnectionVisible.CheckState = EngineBase.xif(EngineBase.curcon.Item(mCurrentConnection).Visible, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		
		' Primary connections get no OEM-to-ANSI option, so the box is hidden and unchecked;
		' others show the record's ConvertOEMtoANSI flag.
		If EngineBase.curcon.Item(mCurrentConnection).UseAsPrimary Then
			
			CkOEMtoANSI.Visible = False
			CkOEMtoANSI.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			
			CkOEMtoANSI.Visible = True
			CkOEMtoANSI.CheckState = EngineBase.xif(EngineBase.curcon.Item(mCurrentConnection).ConvertOEMtoANSI, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		End If
		Exit Sub
		
' Reports the method name with the error number and description; the form stays open with whatever
' controls were set before the error.
ErrorHandler: 
		EngineBase.SystemWarning("FrmSetup.ConnectionDisplay", "Error " & Err.Number & " " & Err.Description)
		
	End Sub
End Class

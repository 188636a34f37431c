' This partial form class defines enums for generator kinds, mail systems and mail error codes,
' and handles the email and connection parts of setup. The mail option buttons call EmailSet_Size,
' which shows the matching frame and records MailSystem on the shared EngineBase.oEmailSettings
' object. Text boxes write straight into that same object, and every change goes through
' EmailNeedsTest, which clears TestPassed. EmailUpdate then persists such an object to the
' "LS_MAL" client data section. ConnectionsClickEvent loads the selected connection into the edit
' fields, and DSNAndDriversComboLoad fills a combo from the machine-wide ODBC data source list,
' filtered by driver name.
Imports VB = Microsoft.VisualBasic

Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Generator kinds are numbered from 1, unlike LS_EMAIL_TYPE below.
	''' </summary>
	Public Enum LS_ALCHEMY_DEF_GENERATOR_TYPE
		IS_XL = 1
		IS_TEXT = 2
		IS_MSSQL = 3
		IS_ORACLE = 4
		IS_ACCESS = 5
		IS_OTHER = 6
	End Enum
	
	''' <summary>
	''' With no explicit values these are IS_MAPI = 0, IS_SMTP = 1, IS_VIM = 2 and IS_LOTUS = 3,
	''' which is what MailSystem is compared against.
	''' </summary>
	Public Enum LS_EMAIL_TYPE
		IS_MAPI
		IS_SMTP
		IS_VIM
		IS_LOTUS
	End Enum
		
	''' <summary>
	''' The codes are grouped by range: SMTP codes are below 100, POP codes are in the 100s, and
	''' IS_OK is zero.
	''' </summary>
	Public Enum LS_EMAIL_ERROR
		IS_PROFILE_ERROR = &H80040111
		
		IS_SMTP_UNKNOWN = 1
		IS_SMTP_NO_MESSAGE = 2
		IS_SMTP_BAD_FROM = 7
		IS_SMTP_BAD_TO_CC_BCC = 8
		IS_SMTP_CONNECTION_ERROR = 9
		IS_SMTP_TIMEOUT = 22
		IS_SMTP_HOST_TIMEOUT = 21
		
		IS_POP_ERROR_CONNECTING = 101
		IS_POP_BAD_USERNAME = 102
		IS_POP_BAD_PASSWORD = 104
		IS_POP_NO_RESOLVE = 111
		IS_POP_TIMEOUT_RESOLVING = 112
		IS_POP_TIMEOUT_CONNECTION = 113
		
		IS_OK = 0
	End Enum
	
	''' <summary>
	''' The parameter is late-bound, so any object exposing these properties works. A MailSystem
	''' outside the four cases writes no MailClient key, but every other key is still written.
	''' </summary>
	Public Sub EmailUpdate(ByVal oEMail As Object)
		Dim c As Object
		
		c = oEMail
		
		Select Case c.MailSystem
			Case FrmSetup.LS_EMAIL_TYPE.IS_MAPI
				EngineBase.ClientSetData("LS_MAL", "MailClient", "MAPI")
			Case FrmSetup.LS_EMAIL_TYPE.IS_SMTP
				EngineBase.ClientSetData("LS_MAL", "MailClient", "SMTP")
			Case FrmSetup.LS_EMAIL_TYPE.IS_VIM
				EngineBase.ClientSetData("LS_MAL", "MailClient", "VIM")
			Case FrmSetup.LS_EMAIL_TYPE.IS_LOTUS
				EngineBase.ClientSetData("LS_MAL", "MailClient", "LOTUS")
		End Select
		
		EngineBase.ClientSetData("LS_MAL", "Timeout", c.Timeout)
		EngineBase.ClientSetData("LS_MAL", "ProfileName", c.ProfileName)
		EngineBase.ClientSetData("LS_MAL", "SMTPServer", c.servername)
		EngineBase.ClientSetData("LS_MAL", "SMTPPort", c.SMTPPortNumber)
		EngineBase.ClientSetData("LS_MAL", "POPPort", c.POPPortNumber)
		EngineBase.ClientSetData("LS_MAL", "MAIL_USERNAME", c.UserName)
		' The password is passed through EngineBase.SecretCode before storing, here and for the
		' Lotus key.
		EngineBase.ClientSetData("LS_MAL", "MAIL_PASSWORD", EngineBase.SecretCode(c.Password))
		EngineBase.ClientSetData("LS_MAL", "MAIL_REPLY", c.ReplyAddress)
		' TestPassed is stored as the text "Yes" or "No".
		EngineBase.ClientSetData("LS_MAL", "PassedTest", EngineBase.xif(c.TestPassed, "Yes", "No"))
		
		' Lotus stores the same server, user name, password and reply values a second time under
		' Lotus-specific keys.
		If c.MailSystem = FrmSetup.LS_EMAIL_TYPE.IS_LOTUS Then
			EngineBase.ClientSetData("LS_MAL", "LOTUS_SERVER", c.servername)
			EngineBase.ClientSetData("LS_MAL", "LOTUS_FILE", c.UserName)
			EngineBase.ClientSetData("LS_MAL", "LOTUS_PASSWORD", EngineBase.SecretCode(c.Password))
			EngineBase.ClientSetData("LS_MAL", "LOTUS_REPLY", c.ReplyAddress)
		End If
		
		c = Nothing
	End Sub
	
	'UPGRADE_WARNING: Event optMAPI.CheckedChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub optMAPI_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMAPI.CheckedChanged
		
		' Skipping while the form initializes keeps the loading of saved settings from resetting
		' the layout and the test state.
		If m_InitializingDefInstance Then
			Exit Sub
		End If
		' CheckedChanged fires both for the button being cleared and for the one being set, so
		' acting only on the checked one runs EmailSet_Size once per switch.
		If eventSender.Checked Then
			EmailSet_Size()
		End If
	End Sub

	Private Sub optSMTP_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optSMTP.CheckedChanged
    If m_InitializingDefInstance Then Exit Sub
    If eventSender.Checked Then
      EmailSet_Size()
    End If
  End Sub
  Private Sub optVIM_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optVIM.CheckedChanged
    If m_InitializingDefInstance Then Exit Sub
    If eventSender.Checked Then
      EmailSet_Size()
    End If
  End Sub
  ''' <summary>
  ''' Any edit to a credential or server field invalidates an earlier successful test through
  ''' EmailNeedsTest.
  ''' </summary>
  Private Sub txtLogon_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtLogon.TextChanged
    If m_InitializingDefInstance Then Exit Sub
    EngineBase.oEmailSettings.UserName = txtLogon.Text
    EmailNeedsTest()
  End Sub
  Private Sub txtPassword_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtPassword.TextChanged
    If m_InitializingDefInstance Then Exit Sub
    EngineBase.oEmailSettings.Password = txtPassword.Text
    EmailNeedsTest()
  End Sub
  ''' <summary>
  ''' txtPostOffice and txtServer both write servername, so whichever changed last supplies the
  ''' value.
  ''' </summary>
  Private Sub txtPostOffice_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtPostOffice.TextChanged
    If m_InitializingDefInstance Then Exit Sub
    EngineBase.oEmailSettings.servername = txtPostOffice.Text
    EmailNeedsTest()
  End Sub
  ''' <summary>
  ''' These handlers have no initialization check, so filling them at load also clears TestPassed.
  ''' </summary>
  Private Sub txtProfile_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtProfile.TextChanged
    EngineBase.oEmailSettings.ProfileName = txtProfile.Text
    EmailNeedsTest()
  End Sub
  Private Sub txtReplyAddress_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtReplyAddress.TextChanged
    EngineBase.oEmailSettings.ReplyAddress = txtReplyAddress.Text
    EmailNeedsTest()
  End Sub
  Private Sub txtServer_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtServer.TextChanged
    EngineBase.oEmailSettings.servername = txtServer.Text
    EmailNeedsTest()
  End Sub
  Private Sub txtVIMPwd_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtVIMPwd.TextChanged
    EngineBase.oEmailSettings.Password = txtVIMPwd.Text
    EmailNeedsTest()
  End Sub
  Private Sub txtVIMUserName_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtVIMUserName.TextChanged
    EngineBase.oEmailSettings.UserName = txtVIMUserName.Text
    EmailNeedsTest()
  End Sub
	
	''' <summary>
	''' The VIM and MAPI frames are moved onto the SMTP frame's position so the single visible frame
	''' always sits in the same place. Select Case True takes the first checked option, in the order
	''' MAPI, SMTP, VIM, Lotus. Lotus reuses the SMTP frame with relabelled captions. If no option
	''' is checked, only the positions change, and EmailNeedsTest still runs.
	''' </summary>
	Private Sub EmailSet_Size()
		cmdAssistServer.Visible = True
		FrEmailVIM.Top = FrEmailSMTP.Top
		FrEmailVIM.Left = FrEmailSMTP.Left
		FrEmailMAPI.Top = FrEmailSMTP.Top
		FrEmailMAPI.Left = FrEmailSMTP.Left
		
		Select Case True
			Case optMAPI.Checked
				FrEmailMAPI.visible = True
				FrEmailSMTP.visible = False
				FrEmailVIM.visible = False
				EngineBase.oEmailSettings.MailSystem = FrmSetup.LS_EMAIL_TYPE.IS_MAPI
			Case optSMTP.Checked
				FrEmailMAPI.visible = False
				FrEmailSMTP.visible = True
				FrEmailVIM.visible = False
				EngineBase.oEmailSettings.MailSystem = FrmSetup.LS_EMAIL_TYPE.IS_SMTP
				' The SMTP branch restores the captions that the Lotus branch overwrites on the
				' shared frame.
				LbEmailUserName(1).Text = EngineBase.TranslateMes("@USER_NAME")
				LbSMTPServer.Text = EngineBase.TranslateMes("@EMAIL_SMTP_SRV")
			Case optVIM.Checked
				FrEmailMAPI.visible = False
				FrEmailSMTP.visible = False
				FrEmailVIM.visible = True
				EngineBase.oEmailSettings.MailSystem = FrmSetup.LS_EMAIL_TYPE.IS_VIM
			Case optLotus.Checked
				FrEmailMAPI.visible = False
				FrEmailSMTP.visible = True
				LbSMTPServer.Text = EngineBase.TranslateMes("@SERVER")
				LbEmailUserName(1).Text = EngineBase.TranslateMes("@EMAIL_FILE")
				FrEmailVIM.visible = False
				EngineBase.oEmailSettings.MailSystem = FrmSetup.LS_EMAIL_TYPE.IS_LOTUS
				cmdAssistServer.Visible = False
				
		End Select
		EmailNeedsTest()
	End Sub
	
	''' <summary>
	''' ImEmail(1) is the untested indicator and ImEmail(0) the passed one. EmailTestOK only swaps
	''' the images back and leaves TestPassed unchanged.
	''' </summary>
	Private Sub EmailNeedsTest()
		ImEmail(0).Visible = False
		ImEmail(1).Visible = True
		EngineBase.oEmailSettings.TestPassed = False
	End Sub
	
	Private Sub EmailTestOK()
		ImEmail(0).Visible = True
		ImEmail(1).Visible = False
	End Sub
	
	'   Name: ConnectionsClickEvent
	Private Sub ConnectionsClickEvent()
		On Error GoTo ConnectionsClickevent_err
		Me.Refresh()
		If LvConnections.Items.Count = 0 Then
			EngineBase.SystemWarning("FrmSeutp!ConnectionsClickEvent", "No connections visible!!")
			Exit Sub
		End If
		
		If LvConnections.SelectedItems.Count = 0 Then
			Exit Sub
		End If
		' The list item's Tag holds the connection index. Val gives 0 for an empty or non-numeric
		' tag, so such items are rejected by the check below.
		mCurrentConnection = Val(LvConnections.SelectedItems(0).Tag)
		If mCurrentConnection < 1 Then
			EngineBase.SystemWarning("FrmSeutp!ConnectionsClickEvent", "Invalid connection index")
			Exit Sub
		End If
		
		' mConnectionTransfer stays True while the fields are cleared and refilled by
		' ConnectionDisplay, so these programmatic changes can be told apart from user edits.
		mConnectionTransfer = True
		TxProduct.Text = ""
		CbDSN.Text = ""
		CbDSN.Items.Clear()
		TxAccessFile.Text = ""
		TxDatabase.Text = ""
		TxUserID.Text = ""
		' The password box gets a placeholder while its Tag is emptied, and 999 is the default
		' query timeout shown before ConnectionDisplay fills in the real values.
		TxPassword.Text = LS_DUMMY_PASSWORD
		TxPassword.Tag = "" 'Pass The Already Known Except When Modify
		TxQueryTimeOut.Text = "999"
		ConnectionDisplay()
		mConnectionTransfer = False
		
		LvConnections.Refresh()
		System.Windows.Forms.Application.DoEvents()
		Exit Sub
		
ConnectionsClickevent_err: 
		EngineBase.SystemWarning("FrmSeutp!ConnectionsClickEvent", "Error " & Err.Number & " " & Err.Description)
	End Sub
	
	''' <summary>
	''' The connection type picks a driver-name filter in which tab separates alternatives. The
	''' combo is then filled with every ODBC data source whose driver description contains any of
	''' those alternatives.
	''' </summary>
	Private Sub DSNAndDriversComboLoad(ByRef cboDSNList As System.Windows.Forms.ComboBox, ByRef cboDrivers As System.Windows.Forms.ComboBox, ByRef Filter As csEngineConstants.LS_CONNECTION)
		Dim sDSN As String
		Dim RegistryKey As Microsoft.Win32.RegistryKey = Nothing
		Dim ValueNames() As String
		Dim i As Long
		
		On Error GoTo DSNandDriverCombosLoad_err
		
		Dim cDriverFilter As String = ""
		Select Case Filter
			Case csEngineConstants.LS_CONNECTION.IS_MSSQL
				cDriverFilter = "SQL"
			Case csEngineConstants.LS_CONNECTION.IS_MSOLAP
				cDriverFilter = "SQL"
			Case csEngineConstants.LS_CONNECTION.IS_DB2
				cDriverFilter = "DB2"
			Case csEngineConstants.LS_CONNECTION.IS_ORACLE
				cDriverFilter = "ORAC"
			Case csEngineConstants.LS_CONNECTION.IS_ACCESS
				cDriverFilter = "ACCESS"
			Case csEngineConstants.LS_CONNECTION.IS_DBASE
				' dBase has two alternatives: "VISION" and the branding name.
				cDriverFilter = UCase("Vision") & vbTab & EngineBase.ec.Branding.Name
			Case csEngineConstants.LS_CONNECTION.IS_FOXPRO
				cDriverFilter = "FOX"
			Case csEngineConstants.LS_CONNECTION.IS_SYBASE
				cDriverFilter = "ANYWHERE"
			Case csEngineConstants.LS_CONNECTION.IS_CACHE
				cDriverFilter = "INTERSYSTEMS"
			Case csEngineConstants.LS_CONNECTION.IS_CONCORDE
				cDriverFilter = "CONCORDE"
			Case csEngineConstants.LS_CONNECTION.IS_BTRIEVE
				cDriverFilter = "BTRIEVE" & vbTab & "PERVASIVE"
			Case csEngineConstants.LS_CONNECTION.IS_RETRIEVE
				cDriverFilter = "SAGE"
			Case csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
				cDriverFilter = "FOCUS"
			Case csEngineConstants.LS_CONNECTION.IS_PLUGIN
				' An empty filter matches every source: Split gives one empty part, and
				' IndexOf("") returns 0.
				cDriverFilter = ""
			Case csEngineConstants.LS_CONNECTION.IS_XL
				cDriverFilter = "EXCEL"
			Case csEngineConstants.LS_CONNECTION.IS_TEXT
				cDriverFilter = "TEXT"
			Case csEngineConstants.LS_CONNECTION.IS_MISAG
				cDriverFilter = "TORVODEX"
			Case csEngineConstants.LS_CONNECTION.IS_MYSQL
				cDriverFilter = "MYSQL"
			Case csEngineConstants.LS_CONNECTION.IS_OTHER
				cDriverFilter = ""
		End Select
		cboDSNList.Items.Clear()
		' The key is opened read-only. Each value name is a DSN, and its data is the driver
		' description. If the key is absent, OpenSubKey returns Nothing and the next line raises,
		' sending control to the error label with the combo left empty.
		RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ODBC\ODBC.INI\ODBC DATA SOURCES", False)
		ValueNames = RegistryKey.GetValueNames
		For i = 0 To RegistryKey.ValueCount - 1
			sDSN = CStr(RegistryKey.GetValue(ValueNames(i)))
			If DriverMatchesFilter(sDSN, cDriverFilter) Then
				cboDSNList.Items.Add(ValueNames(i))
			End If
		Next 
		RegistryKey.Close()
		Exit Sub
		
DSNandDriverCombosLoad_err: 
		' The error path closes the key if it was opened and reports nothing, so the combo keeps
		' whatever was added before the failure.
		If Not RegistryKey Is Nothing Then RegistryKey.Close()
	End Sub
	
	''' <summary>
	''' This is a case-insensitive substring test. For example, "Pervasive ODBC Engine" with the
	''' filter "BTRIEVE" &amp; vbTab &amp; "PERVASIVE" fails on the first part and matches on the
	''' second.
	''' </summary>
	Private Function DriverMatchesFilter(ByVal sDriver As String, ByVal cFilter As String) As Boolean
		Dim sPart As String
		For Each sPart In cFilter.Split(CChar(vbTab))
			If UCase(sDriver).IndexOf(UCase(sPart)) >= 0 Then Return True
		Next
		Return False
	End Function
	
	''' <summary>
	''' The menu items reuse the button handlers, so saving, cancelling and deleting follow exactly
	''' one code path.
	''' </summary>
	Private Sub MenuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSave.Click
	CmOK_Click(sender, e)
	End Sub
	
	Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
	CmCancel_Click(sender, e)
	End Sub
	
	Private Sub ConMenuConnectionDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMenuConnectionDelete.Click
	CmProductArrayDelete_Click(CmProductArrayDelete, New System.EventArgs())
	End Sub
	
	Private Sub MenuAddConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAddConnection.Click
	ProductArrayAdd()
	End Sub
	
	Private Sub ConMenuConnectionAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMenuConnectionAdd.Click
	ProductArrayAdd()
	End Sub
End Class

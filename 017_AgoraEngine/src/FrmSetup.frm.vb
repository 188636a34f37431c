' Shows and edits the engine's database connections and email settings, and tests a selected
' connection. Load sets the form flags, reads client data, fills the connection list and DSN
' combos, creates the email settings object and trims the tabs. Activated then runs once per
' showing to pick a connection (a failed visible one first), copy email settings into the controls
' and set the favorites option. The Test button and the status images share one routine that
' reopens the connection and reads a probe query. The shared flag mFormActiveDone ties these
' together: Closing and the Ctrl+Alt right-click clear it so Activated runs again.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once Load has removed its two tabs; Load runs again from the Ctrl+Alt right-click
    ''' handler, and removing by index a second time would take away further tabs.
    ''' </summary>
    Private mTabsRemoved As Boolean = False

    ''' <summary>
    ''' Closes and reopens the current connection, reads an engine-specific probe query for up to
    ''' about seven seconds while showing each first-column value, then reports the result. A
    ''' nonzero ConnectOpen result or any runtime error ends in FunctionError, which marks the
    ''' connection failed and closes it.
    ''' </summary>
    Private Sub CmTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmTest.Click
        Dim rdo As System.Data.IDataReader = Nothing
        Dim SQLerror As String

        Dim SQLKey As String = ""
        Dim SQLexec As String = ""
        SQLerror = ""

        ' Index 0 means no connection is selected, as curcon is 1-based.
        If mCurrentConnection = 0 Then Exit Sub

        On Error GoTo FunctionError
        Call EngineBase.LogMessage("FrmSetup!CmTest_Click", "ConIndex=" & mCurrentConnection)

        ' Closing first makes the test do a fresh open.
        Call EngineBase.ConnectClose(mCurrentConnection)
        With EngineBase.curcon.Item(mCurrentConnection)

            FrTestConnection.Text = EngineBase.TranslateMes("@TEST_CONNECT") & " " & .DSN
            FrTestConnection.Visible = True
            CmTestConnection.Visible = True

            LbTestStage.Text = EngineBase.TranslateMes("@START")
            LbTestComment.Text = .db.ConnectionDisplay
            ' DoEvents lets the frame and stage labels repaint before the blocking open.
            System.Windows.Forms.Application.DoEvents()

            Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' ConnectOpen reports failure through its return value, so the jump to the handler is
            ' made by hand.
            If EngineBase.ConnectOpen(mCurrentConnection, True) <> 0 Then GoTo FunctionError
            ' Each engine gets a cheap query that proves rows can be returned; an empty string
            ' skips the read phase, so the test then rests on the open alone. Engines with a
            ' TableCheck table read that table, and MicroFocus falls back to its system table list
            ' when none is set.
            Select Case .Engine
                Case csEngineConstants.LS_CONNECTION.IS_MSSQL
                    SQLexec = "Select name from sysobjects order by name"

                Case csEngineConstants.LS_CONNECTION.IS_MISAG
                    SQLexec = ""

                Case csEngineConstants.LS_CONNECTION.IS_OTHER
                    SQLexec = ""

                Case csEngineConstants.LS_CONNECTION.IS_MSOLAP
                    SQLexec = ""

                Case csEngineConstants.LS_CONNECTION.IS_DB2
                    SQLexec = "select SYSCAT.TABLES.TABNAME from SYSCAT.TABLES"

                Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                    SQLexec = "SELECT DISTINCT name proc_name FROM user_source WHERE TYPE = 'PROCEDURE'"

                Case csEngineConstants.LS_CONNECTION.IS_ACCESS
                    SQLexec = "SELECT 1=1"
                Case csEngineConstants.LS_CONNECTION.IS_DBASE
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT COUNT(*) FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_FOXPRO
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If


                Case csEngineConstants.LS_CONNECTION.IS_SYBASE
                    SQLexec = "Select name from sysobjects order by name"

                Case csEngineConstants.LS_CONNECTION.IS_CACHE
                    If EngineBase.ClientFind("LS_SYS", "CacheDatabaseTest", SQLexec) Then
                        SQLexec = ""
                    Else
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_CONCORDE
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_BTRIEVE
                    SQLexec = "SELECT Xf$Name FROM X$File"

                Case csEngineConstants.LS_CONNECTION.IS_RETRIEVE
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_PLUGIN
                    If PlugInSetup(True) = True Then GoTo PassedTest

                Case csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = "SELECT TABLE_NAME FROM SYSTABLES"
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_XL
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_TEXT
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If

                Case csEngineConstants.LS_CONNECTION.IS_MYSQL
                    If .SQL.TableCheck <> "" Then
                        SQLexec = "SELECT * FROM " & .SQL.TableCheck
                    Else
                        SQLexec = ""
                    End If
                Case Else
                    Call EngineBase.SystemWarning("FrmSetup!CmTest_Click", "Unknow engine enum type " & CStr(EngineBase.curcon.Item(mCurrentConnection).Engine))
                    Exit Sub
            End Select


            LbTestStage.Text = EngineBase.TranslateMes("@EXTRACT")
            LbTestComment.Text = ""
            System.Windows.Forms.Application.DoEvents()

            If SQLexec <> "" Then
                Dim startTime As Double = VB.Timer
                Call EngineBase.ConnectOpenIDataReader(mCurrentConnection, rdo, SQLexec)

                LbTestStage.Text = EngineBase.TranslateMes("@XLB_OUT_TABNAM")
                LbTestComment.Text = ""

                ' Only column 0 is shown; DBNull becomes "<NULL>" because CStr cannot convert it.
                While rdo.Read()
                    If IsDBNull(rdo(0)) Then
                        SQLKey = "<NULL>"
                    Else
                        SQLKey = CStr(rdo(0))
                    End If


                    LbTestComment.Text = SQLKey
                    ' DoEvents shows each name as it arrives and keeps the form responsive during
                    ' a long read.
                    System.Windows.Forms.Application.DoEvents()
                    If EngineBase.ec.Logging = True Then Call EngineBase.LogMessage("", SQLKey)

                    'stop after 7 seconds
                    If VB.Timer - startTime > 7 Then
                        ' VB.Timer counts seconds, so the read is cut off after 7 have passed:
                        ' with a start of 100.0, a row read at 107.2 ends the loop.
                        Call EngineBase.sql_IDataReaderClose(rdo)
                        Exit While
                    End If

                End While
                Call EngineBase.sql_IDataReaderClose(rdo)
                On Error GoTo FunctionError
            End If

            FrTestConnection.Visible = False
            CmTestConnection.Visible = False
            Cursor = System.Windows.Forms.Cursors.Default
            Call ConnectionDisplayStatus(mCurrentConnection)

            ' The success box appears only when this product check returns False; a True result
            ' refreshes the status display and leaves.
            If EngineBase.ConnectCheckIsReallyCorrectProduct(mCurrentConnection, True) = True Then
                Call ConnectionDisplayStatus(mCurrentConnection)
                Exit Sub
            End If
            Dim TestOkMessage As String = EngineBase.TranslateMes("@ODBC_TEST_OK")
            MsgBox(TestOkMessage, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EngineBase.TranslateMes("@TEST_CONNECT") & " " & .ProductDesc)
            Exit Sub
        End With

PassedTest:
FunctionError:
        ' ErrorToString gives the text of the current Err, which the message box appends after the
        ' connection's own ErrorMessage.
        SQLerror = ErrorToString()
        'DONT Log message - ConnectOpen does it
        FrTestConnection.Visible = False
        CmTestConnection.Visible = False
        ' The connection is marked failed and its status image refreshed before the message box,
        ' so the list already shows the failure.
        Call EngineBase.ConnectStatusSet(mCurrentConnection, csEngineConstants.LS_CONNECTION_STATUS.IS_FAILED)
        Call ConnectionDisplayStatus(mCurrentConnection)
        Cursor = System.Windows.Forms.Cursors.Default
        ' Both the form cursor and the application-wide current cursor are reset so the wait
        ' cursor cannot linger.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' The reader is closed here as well, since an error can leave the read loop with it still
        ' open.
        Call EngineBase.sql_IDataReaderClose(rdo)

        MsgBox(EngineBase.TranslateMes("@FAILED_NAME", EngineBase.curcon.Item(mCurrentConnection).ErrorMessage) & vbLf & vbLf & SQLerror, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, EngineBase.TranslateMes("@TEST_CONNECT"))
        ' Closing after the message means a failed test leaves the connection shut.
        Call EngineBase.ConnectClose(mCurrentConnection)
        Exit Sub

    End Sub
	
	''' <summary>
	''' The body runs only once per showing: mFormActiveDone blocks repeats until Closing or the
	''' super-mode click clears it, and mFormActiveSuppress blocks it entirely. The error handler
	''' also sets the done flag, so a failure is warned about once and not retried on each later
	''' activation.
	''' </summary>
	Private Sub FrmSetup_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
		Dim substitute As String = ""
        Dim ConnectionIndex As Short
        Dim FailedShown As Boolean = False

		If mFormActiveSuppress = True Then Exit Sub
		If mFormActiveDone = True Then Exit Sub
		mFormActiveDone = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If LvConnections.Items.Count = 0 Then Call EngineBase.SystemWarning("FrmSeutp!Form_Activate", "No connections visible!!") : Exit Sub

		Me.MenuAddDatabaseCubeAnalysis.Enabled = EngineBase.ec.AppModulesVisible(86)
		' Selecting item 0 may raise, so errors are ignored for this step only before the normal
		' handler is restored.
		On Error Resume Next
        LvConnections.Items.Item(0).Selected = True
		Call ConnectionsClickEvent()
		On Error GoTo Form_Activate_Error
		
        ' TxAccessFile takes CbDSN's top, so the two controls share one position.
        TxAccessFile.Top = CbDSN.Top
        ' curcon is 1-based and also holds hidden connections, so the index is mapped to its list
        ' position; the first visible failed connection gets selected in place of the first item,
        ' which the list (multi-select) would otherwise keep selected and show.
        For ConnectionIndex = 1 To EngineBase.curcon.Count
            With EngineBase.curcon.Item(ConnectionIndex)
                If .Status = csEngineConstants.LS_CONNECTION_STATUS.IS_FAILED And .Visible = True Then
                    LvConnections.Items.Item(0).Selected = False
                    LvConnections.Items.Item(ConnectionIndexToListViewIndex(ConnectionIndex)).Selected = True
                    Call ConnectionsClickEvent()
                    FailedShown = True
                    Exit For
                End If
            End With
        Next

		If EngineBase.oEmailSettings Is Nothing Then
            'do nothing
		Else
			Call EmailPopulate(EngineBase.oEmailSettings)
			With EngineBase.oEmailSettings
				' TestPassed is kept aside before the controls are filled and EmailSet_Size runs,
				' then written back, so the stored test result chooses between EmailTestOK and
				' EmailNeedsTest.
				Dim Tested As Short = .TestPassed

				txtProfile.Text = .ProfileName
                ' The server and post office boxes share servername, and the logon, VIM user name
                ' and both password boxes share UserName and Password, so each mail system's page
                ' shows the same stored values.
                txtServer.Text = .servername
                txtPostOffice.Text = .servername
                txtReplyAddress.Text = .ReplyAddress
                txtLogon.Text = .UserName
                txtVIMPwd.Text = .Password
                txtVIMUserName.Text = .UserName
                txtPassword.Text = .Password

                ' The Lotus option is hidden when CheckLotusNotes is true and shown otherwise.
                optLotus.Visible = EngineBase.xif(CBool(.CheckLotusNotes) = True, False, True)

				Select Case .MailSystem
                    Case LS_EMAIL_TYPE.IS_MAPI
                        optMAPI.Checked = True
                    Case LS_EMAIL_TYPE.IS_SMTP
                        optSMTP.Checked = True
                    Case LS_EMAIL_TYPE.IS_VIM
                        optVIM.Checked = True
                    Case LS_EMAIL_TYPE.IS_LOTUS
                        optLotus.Checked = True
				End Select
				

                Call EmailSet_Size()
                .TestPassed = Tested
                If .TestPassed Then
                    Call EmailTestOK()
                Else
                    Call EmailNeedsTest()
                End If
			End With
		End If
		
		' With no failed visible connection found, the first item is selected and its details
		' shown.
		If Not FailedShown Then
			LvConnections.Items.Item(0).Selected = True
			Call ConnectionsClickEvent()
		End If
		
        TxProductSubDescription.MaxLength = 5
		TxProductSubAlias.MaxLength = 100

        ' When ClientFind returns True, substitute is forced to Yes; otherwise the value it left
        ' is tested, and anything IsYes rejects picks option 1.
        If EngineBase.ClientFind("LS_SYS", "FavoritesLocServer", substitute) Then
			substitute = "Yes"
		Else
		End If
		If EngineBase.IsYes(substitute) = True Then
            OpFavoritesLocation.Item(0).Checked = True
		Else
            OpFavoritesLocation.Item(1).Checked = True
        End If

        Call ReloadDSNCombo()

Form_Activate_Exit:
		Exit Sub

Form_Activate_Error:
		mFormActiveDone = True
        Call EngineBase.SystemWarning("FrmSeutp!Form_Activate", "Error " & CStr(Err.Number) & " " & Err.Description)
	End Sub
	
    ''' <summary>
    ''' Sets the form flags with mFormCancelled starting True, and closes straight away while the
    ''' Jet database is open. Otherwise it prepares client data and translation, fills the
    ''' connection details and combos, binds the email settings object and trims the tabs.
    ''' </summary>
    Private Sub FrmSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        mFormLoading = True
        mFormCancelled = True
        mFormInstallModeActive = False
        mFormActiveDone = False

        If EngineBase.JetEngineDatabaseOpen Then Close() : Exit Sub
        If EngineBase.ClientRegisterNotInstalled Then Call EngineBase.InstallClientRegisterIfRequired()
        Call EngineBase.ClientSystemDataRead()
        Call EngineBase.TranslateFormNET(Me)

        Call ConnectionDetailsDisplayAll()
        ' mConnectionTransfer is True only while the combos are filled.
        mConnectionTransfer = True
        Call DSNAndDriversComboLoad(CbDSN, CbWork, EngineBase.curcon.Item(mCurrentConnection).Engine)
        mConnectionTransfer = False

        ' Errors are ignored for the rest of Load, and Err.Number is checked by hand. The second
        ' class name is tried only when the first fails, and if both fail the email frames and
        ' test button are disabled.
        On Error Resume Next
        Err.Clear()
        EngineBase.oEmailSettings = CreateObject("LsAgEM10.RenverexEmailSettings")
        If Err.Number <> 0 Then
            Err.Clear()
            EngineBase.oEmailSettings = CreateObject("LsAgEM10SQS.RenverexEmailSettings")
        End If
        If Err.Number <> 0 Then
            Me.FrameEmailSystem.Enabled = False
            Me.FrEmailSMTP.Enabled = False
            Me.FrEmailMAPI.Enabled = False
            FrEmailVIM.Enabled = False
            cmdTestEmail.Enabled = False
        End If

        If Not mTabsRemoved Then
            SSTab1.TabPages(0).ImageIndex = 0
            SSTab1.TabPages(2).ImageIndex = 1 '1 = Favorites icon
            'Remove TAB 1 (Security) on default Setup page
            SSTab1.TabPages.Remove(SSTab1.TabPages(4))
            SSTab1.TabPages.Remove(SSTab1.TabPages(1))
            mTabsRemoved = True
        End If

        CmLanguageSettings.Visible = False
        mFormLoading = False

    End Sub
	
	
    Private Sub FrmSetup_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Button and Shift rebuild VB6-style codes from the .NET enums: MouseButtons.Right is
        ' &H200000, giving 2, and Keys.Control &H20000 plus Keys.Alt &H40000 make &H60000, giving
        ' 6.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo MouseDown_Error
        'intercepts Ctrl+Alt right click
        If Button = 2 And Shift = 6 Then
            ' Super mode shows the visibility checkbox and clears the done flag, so calling Load
            ' and then Activated rebuilds the form; mTabsRemoved stops the tabs from being removed
            ' twice.
            Call Beep()
            CkConnectionVisible.Visible = True
            mFormSuperMode = True
            mFormActiveDone = False
            FrmSetup_Load(Me, New System.EventArgs())
            FrmSetup_Activated(Me, New System.EventArgs())
        End If
MouseDown_Exit:
        Exit Sub

MouseDown_Error:
        Call EngineBase.SystemWarning("FrmSeutp!Form_MouseDown", "Error " & CStr(Err.Number) & " " & Err.Description)
    End Sub
	
	''' <summary>
	''' While install mode is active the close is cancelled with a beep. Otherwise the flags are
	''' cleared so the next showing runs Activated again in normal mode, and the email settings
	''' object created in Load is released.
	''' </summary>
	Private Sub FrmSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		
		If mFormInstallModeActive = True Then
			Call Beep()
			e.Cancel = True
			Exit Sub
		End If
		mFormActiveDone = False
		mFormSuperMode = False
		EngineBase.oEmailSettings = Nothing
		
		
	End Sub
	
	Private Sub FrConnectionDetails_MouseUp(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single)
        
		' Button code 2 is the right button, which opens the add menu with False.
		If Button = 2 Then
			Call MenuAddPopup(False)
		End If
	End Sub
	
	Private Sub ImConnectionStatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImConnectionStatus.Click
		Dim Index As Short = ImConnectionStatus.GetIndex(eventSender)
		' Every status image, whatever its index, runs the same test as the Test button on the
		' current connection.
		Call CmTest_Click(Me.CmTest, New System.EventArgs())
	End Sub

    Private Sub ImProduct_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImProduct.Click

	End Sub
End Class

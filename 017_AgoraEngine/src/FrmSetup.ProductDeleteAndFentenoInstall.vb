' Handles two actions on the selected connection: deleting a product or one of its
' sub-connections, and running a product's install script in a VBScript host. Both read the
' selected entry through mCurrentConnection as an index into EngineBase.curcon. Deleting removes
' either a product directory or a set of stored sub-connection settings, then reloads the settings
' and redraws the connection list. Installing saves the settings, loads the connection's fields
' into script variables and runs the script with the form locked. The script's values are copied
' back into the connection and its list row only if the script sets ProductUpdateDetails.
Option Strict Off
Option Explicit On

Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Deletes the selected entry after a Yes/No confirmation; answering No exits before anything
	''' is reloaded or redrawn.
	''' </summary>
	Private Sub CmProductArrayDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmProductArrayDelete.Click
        Dim index As Short
		
		On Error GoTo ERROR_Renamed
		
        index = mCurrentConnection - 1
        Dim EngineMsg As String
        With EngineBase
            ' A ParentConnectionIndex of zero marks a top-level product, so the whole product
            ' directory is removed; any other value deletes only that sub-connection's stored
            ' settings.
            If .curcon.Item(mCurrentConnection).SubConnection.ParentConnectionIndex = 0 Then
                Beep()
                ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
                If MsgBox(.TranslateMes("@ASK_DELETE", TxProduct.Text, Nothing, Nothing, Nothing, Nothing), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, TxProduct.Text) = MsgBoxResult.Yes Then
                    ' The directory path is the folder from AlchemyDirectoryGet followed by the
                    ' product code; no settings keys are removed in this branch.
                    EngineBase.DirDelete(EngineBase.AlchemyDirectoryGet(False, False) & .curcon.Item(mCurrentConnection).ProductCode)
                Else
                    Exit Sub
                End If
            Else
                Beep()
                If MsgBox(.TranslateMes("@ASK_DELETE", TxProduct.Text & "(" & .curcon.Item(mCurrentConnection).SubConnection.Code & ")", Nothing, Nothing, Nothing, Nothing), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, TxProduct.Text) = MsgBoxResult.Yes Then
                    ' The key prefix comes from the product code and the sub-connection Id, and
                    ' each ClientDelete below adds one field name to it in the AL_CON_SUB section.
                    EngineMsg = EngineBase.ConnectSettingsGroupSubConnectionKey(.curcon.Item(mCurrentConnection).ProductCode, .curcon.Item(mCurrentConnection).SubConnection.Id, "")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "SubDesc")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "SubAlias")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "Enabled")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "Status")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "DSN")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "Database")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "UserID")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "Password")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "Engine")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "QueryTimeOut")
                    Call EngineBase.ClientDelete("AL_CON_SUB", EngineMsg & "OEMtoANSI")
                Else
                    Exit Sub
                End If
            End If
        End With
        ' Settings are reloaded after the delete so the list is rebuilt from what remains; the two
        ' DoEvents let pending window messages from the redraw run before the click handler
        ' selects again.
        Call EngineBase.ConnectSettingsLoad()
        Call ConnectionDetailsDisplayAll()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        Call ConnectionsClickEvent()
        Exit Sub
		
ERROR_Renamed: 
        ' On an error the reload and redraw are skipped and only a warning is raised.
        Call EngineBase.SystemWarning("FrmSetup.CmProductArrayDelete_Click", "Error " & Err.Number & " " & Err.Description)
		
	End Sub
	
	
	''' <summary>
	''' Disables the tabs, the buttons frame and the install button while a script runs.
	''' mFormInstallModeActive records whether that lock is on.
	''' </summary>
	Private Sub InstallModeLockObjects(ByRef LockValue As Boolean)
		
		SSTab1.Enabled = Not LockValue
		FrButtons.Enabled = Not LockValue
		FrButtons.Visible = Not LockValue
        CmFentenoInstall.Enabled = Not LockValue
        mFormInstallModeActive = LockValue
		
	End Sub
	
	''' <summary>
	''' Runs the selected connection's install script and, if the script asks for it, writes the
	''' connection values it returns back into the connection and the list row.
	''' </summary>
	Private Sub CmFentenoInstall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmFentenoInstall.Click
        Dim CurrentConnection As Short
        Dim IncludeCode As String
        Dim EngineMsg As String
        Dim SubItem As System.Windows.Forms.ListViewItem
        Dim SubConnectionEnabled As Object
        Dim VbScriptObject As Object
        Const QUOTE As String = """"

        VbScriptObject = Nothing
        On Error GoTo ERROR_Renamed
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' A True result from CreateObjectVbScript counts as failure here.
        If EngineBase.CreateObjectVbScript(VbScriptObject, True) Then
            Call EngineBase.SystemWarning("FrmSetup.CmFentenoInstall_Click", "Failed to create VbScript object")
            Exit Sub
        End If
        ' The index is copied to a local so the whole run uses one entry, and mCurrentConnection
        ' is set back to it before redisplay.
        CurrentConnection = mCurrentConnection
        ' Current settings are saved before the script sees them.
        EngineBase.ConnectSettingsSave()

        With EngineBase
            'load variables
            On Error Resume Next
            Err.Clear()
            ' Text values are wrapped in double quotes to form VBScript string literals, e.g. a
            ' product code ABC gives ProductCode="ABC"; the index and timeout go in unquoted as
            ' numbers.
            VbScriptObject.ExecuteStatement("Result=" & QUOTE & "" & QUOTE)
            VbScriptObject.ExecuteStatement("ProductCode=" & QUOTE & .curcon.Item(CurrentConnection).ProductCode & QUOTE)
            VbScriptObject.ExecuteStatement("ProductSubCode=" & QUOTE & .curcon.Item(CurrentConnection).SubConnection.Code & QUOTE)
            VbScriptObject.ExecuteStatement("ProductDescription=" & QUOTE & .curcon.Item(CurrentConnection).ProductDesc & QUOTE)
            VbScriptObject.ExecuteStatement("ProductConIndex=" & CurrentConnection)
            VbScriptObject.ExecuteStatement("ProductDirectory=" & QUOTE & .curcon.Item(CurrentConnection).Directory & QUOTE)
            VbScriptObject.ExecuteStatement("ProductEngine=" & QUOTE & .curcon.Item(CurrentConnection).EngineName & QUOTE)
            VbScriptObject.ExecuteStatement("ProductDSN=" & QUOTE & .curcon.Item(CurrentConnection).DSN & QUOTE)
            VbScriptObject.ExecuteStatement("ProductDatabase=" & QUOTE & .curcon.Item(CurrentConnection).Database & QUOTE)
            VbScriptObject.ExecuteStatement("ProductUser=" & QUOTE & .curcon.Item(CurrentConnection).UserID & QUOTE)
            VbScriptObject.ExecuteStatement("ProductPassword=" & QUOTE & .curcon.Item(CurrentConnection).Password & QUOTE)
            VbScriptObject.ExecuteStatement("ProductQueryTimeOut=" & .curcon.Item(CurrentConnection).QueryTimeOut)
            ' CStr(False) makes the statement ProductUpdateDetails=False, so the script must set
            ' this to True for its values to be read back.
            VbScriptObject.ExecuteStatement("ProductUpdateDetails=" & CStr(False)) 'Flag to update all the variables when we exit
            If Err.Number Then
                Call EngineBase.SystemWarning("FrmSetup.CmFentenoInstall_Click", "VBScript variable ExecuteStatement error: " & Err.Number & " " & Err.Description)
                Err.Clear()
            End If
            Err.Clear()

            'Run the code
            IncludeCode = .curcon.Item(CurrentConnection).Scripting.InstallScript
            ' The code that is logged and executed is whatever IncludeCode holds after
            ' IncludeFileRead, given the connection's directory and description.
            Call EngineBase.IncludeFileRead(.curcon.Item(CurrentConnection).Directory, .curcon.Item(CurrentConnection).ProductDesc, IncludeCode)
            ' The form stays locked only while the script runs and is unlocked whether the script
            ' fails or not.
            InstallModeLockObjects(True)
            Call EngineBase.LogMessage("CmFentenoInstall_Click", IncludeCode)
            VbScriptObject.ExecuteStatement(IncludeCode)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            InstallModeLockObjects(False)
            ' The script's error text, line and column come from the host's Error object; the log
            ' records the original InstallScript rather than the combined code.
            If Err.Number Then
                Beep()
                Call MsgBox(.TranslateMes("@ERROR%", VbScriptObject.Error.Text & " Line:" & VbScriptObject.Error.Line & " Column:" & VbScriptObject.Error.Column, Nothing, Nothing, Nothing, Nothing), MsgBoxStyle.Exclamation, "Script Error " & .curcon.Item(CurrentConnection).ProductDesc)
                EngineBase.LogMessage("ERROR", "VbScirpt Error=" & VbScriptObject.Error.Text & " Line:" & VbScriptObject.Error.Line & " Column:" & VbScriptObject.Error.Column & vbLf & .curcon.Item(CurrentConnection).Scripting.InstallScript)
                Exit Sub
            End If

            ' If the flag is still False, nothing is copied back and the list row is left
            ' unchanged.
            SubConnectionEnabled = VbScriptObject.Eval("ProductUpdateDetails")
            If SubConnectionEnabled = False Then Exit Sub

            .curcon.Item(CurrentConnection).DSN = VbScriptObject.Eval("ProductDSN")
            .curcon.Item(CurrentConnection).Database = VbScriptObject.Eval("ProductDatabase")
            .curcon.Item(CurrentConnection).UserID = VbScriptObject.Eval("ProductUser")
            .curcon.Item(CurrentConnection).Password = VbScriptObject.Eval("ProductPassword")
            .curcon.Item(CurrentConnection).QueryTimeOut = VbScriptObject.Eval("ProductQueryTimeOut")
            EngineMsg = Trim(UCase(VbScriptObject.Eval("ProductEngine")))
            ' The returned engine name is trimmed and upper-cased; if it maps to IS_NONE, a
            ' warning is raised and the previous Engine is kept.
            If EngineBase.ConnectGetEngineEnum(EngineMsg) = csEngineConstants.LS_CONNECTION.IS_NONE Then
                Call EngineBase.SystemWarning("FrmSetup.CmFentenoInstall_Click", "Fenteno Error invalid Engine name returned " & EngineMsg)
            Else
                .curcon.Item(CurrentConnection).Engine = EngineBase.ConnectGetEngineEnum(EngineMsg)
            End If

            SubItem = LvConnections.SelectedItems.Item(0)
            ' Column order in the row depends on the engine: Access and XL show Database then DSN,
            ' FoxPro clears its DSN first, and all others show DSN then Database.
            Select Case .curcon.Item(CurrentConnection).Engine
                Case Is = csEngineConstants.LS_CONNECTION.IS_ACCESS, csEngineConstants.LS_CONNECTION.IS_XL
                    SubItem.SubItems(1).Text = .curcon.Item(CurrentConnection).Database
                    SubItem.SubItems(2).Text = .curcon.Item(CurrentConnection).DSN
                Case Is = csEngineConstants.LS_CONNECTION.IS_FOXPRO
                    .curcon.Item(CurrentConnection).DSN = ""
                    SubItem.SubItems(1).Text = .curcon.Item(CurrentConnection).Database
                    SubItem.SubItems(2).Text = .curcon.Item(CurrentConnection).DSN
                Case Else
                    SubItem.SubItems(1).Text = .curcon.Item(CurrentConnection).DSN
                    SubItem.SubItems(2).Text = .curcon.Item(CurrentConnection).Database
            End Select
            mCurrentConnection = CurrentConnection
            ' mConnectionTransfer is True only while ConnectionDisplay runs, and the error handler
            ' also clears it.
            mConnectionTransfer = True
            Call ConnectionDisplay()
            mConnectionTransfer = False
            Call EngineBase.LogMessage("CmFentenoInstall_Click", "End")
        End With
        Exit Sub
' Restores the cursor, releases the lock and clears the transfer flag so the form stays usable
' after a failure.
ERROR_Renamed:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        With EngineBase
            Call .SystemWarning("FrmSetup.CmFentenoInstall_Click", "Error " & Err.Number & " " & Err.Description & vbLf & "CurrentConnection=" & CurrentConnection)
        End With
        Call InstallModeLockObjects(False)
        mConnectionTransfer = False
    End Sub

End Class

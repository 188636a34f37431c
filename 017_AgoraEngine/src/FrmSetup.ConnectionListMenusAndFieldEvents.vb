' Keeps the connection record selected in the connection list view in step with the setup form's
' edit fields, shows each connection's test status, routes the connection and add-database menu
' commands, and runs the e-mail settings test. Almost every text-change handler calls
' ConnectionRetrieve, which copies the fields into EngineBase.curcon at mCurrentConnection and
' refreshes the selected list row. It then keeps the UseAsPrimary flag in order: the flag is
' cleared on all others when the current connection has it, and one connection is flagged when
' none has it. mConnectionTransfer is a shared guard: while it is set, the handlers write nothing
' back. Each list view row holds its connection's 1-based collection index in Tag, and
' ConnectionIndexToListViewIndex maps that index back to a row.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility

#If ALCHEMY Then
Imports EvoUpgrade
#End If

Partial Friend Class FrmSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides all three status images, then shows the one that matches the connection's Status and
    ''' sets the row icon: untested gives icon 1, OK gives icon 0 and failed gives icon 2. Any other
    ''' status leaves every image hidden and the row icon unchanged.
    ''' </summary>
    Private Sub ConnectionDisplayStatus(ByRef ConnectionIndex As Short)
        ImConnectionStatus(0).Visible = False
        ImConnectionStatus(1).Visible = False
        ImConnectionStatus(2).Visible = False

        With EngineBase.curcon.Item(ConnectionIndex)
            Select Case .Status
                Case LS_CONNECTION_STATUS.IS_UNTESTED
                    ImConnectionStatus(0).Visible = True
                    LvConnections.Items(ConnectionIndexToListViewIndex(ConnectionIndex)).ImageIndex = 1
                Case LS_CONNECTION_STATUS.IS_OK
                    ImConnectionStatus(1).Visible = True
                    LvConnections.Items(ConnectionIndexToListViewIndex(ConnectionIndex)).ImageIndex = 0
                Case LS_CONNECTION_STATUS.IS_FAILED
                    ImConnectionStatus(2).Visible = True
                    LvConnections.Items(ConnectionIndexToListViewIndex(ConnectionIndex)).ImageIndex = 2

            End Select
        End With
    End Sub
    ''' <summary>
    ''' Searches the rows in order for the one whose Tag equals the connection index. For example,
    ''' if the rows are tagged 3, 1, 2, then index 1 returns row 1. When no row matches it raises a
    ''' warning and returns 0, so the caller then updates the first row.
    ''' </summary>
    Private Function ConnectionIndexToListViewIndex(ByVal ConnectionIndex As Short) As Integer
        'Converts a connection collection index
        'To a list view index
        Dim I As Integer
        For I = 0 To LvConnections.Items.Count - 1
            If CInt(LvConnections.Items(I).Tag) = ConnectionIndex Then
                ConnectionIndexToListViewIndex = I
                Exit Function
            End If
        Next I
        ConnectionIndexToListViewIndex = 0
        EngineBase.SystemWarning("ConnectionIndexToListViewIndex", "ConnectionIndex " & CStr(ConnectionIndex) & " not found!!")
    End Function
    ''' <summary>
    ''' Writes the edit fields back into the current connection and updates its list row. Because
    ''' the text-change handlers call it on every keystroke, it must stay cheap and tolerate
    ''' half-typed input.
    ''' </summary>
    Private Sub ConnectionRetrieve()
        'Procedure to retrieve which connection is called
        'It first retrieves to connection information
        'Then it redisplays the connection information
        Dim mConnection As Short
        Dim mConnectionDefault As Short
        Dim X As Short
        Dim bUseAsPrimaryFound As Boolean
        Dim mLvItem As ListViewItem

        ' mConnectionTransfer is set while code fills the fields. Without this guard, loading a
        ' connection would write half-loaded values back into it.
        If mConnectionTransfer Then
            Exit Sub
        End If
        ' Index 0 means no connection is selected, because the collection is addressed from 1.
        If (mCurrentConnection = 0) Then
            Exit Sub
        End If
        On Error GoTo ConnectionRetrieve_Error

        With EngineBase.curcon.Item(mCurrentConnection)
            ' Where values are stored depends on the engine. For Access and Excel, the file path
            ' goes into Database. Access keeps TxDatabase in DSN. Excel stores the header option
            ' (HDR=Yes or HDR=No) from CkDSNOther in DSN. FoxPro clears DSN. Every other engine
            ' takes its DSN from the combo box.
            If .Engine = LS_CONNECTION.IS_ACCESS Then
                .Database = TxAccessFile.Text
                .DSN = TxDatabase.Text
            ElseIf .Engine = LS_CONNECTION.IS_FOXPRO Then
                .Database = TxDatabase.Text
                .DSN = ""
            ElseIf .Engine = LS_CONNECTION.IS_XL Then
                .Database = TxAccessFile.Text
                .DSN = EngineBase.xif(CkDSNOther.CheckState = System.Windows.Forms.CheckState.Checked, "HDR=Yes", "HDR=No")
            Else
                .DSN = CbDSN.Text
                .Database = TxDatabase.Text
            End If
            .UserID = TxUserID.Text
            ' The password is read from Tag, which TxPassword_TextChanged fills, and not from
            ' Text.
            .Password = CStr(TxPassword.Tag)
            ' Val stops at the first non-numeric character, so "30s" becomes 30 and an empty field
            ' becomes 0.
            .QueryTimeOut = CInt(Val(TxQueryTimeOut.Text))
            .Enabled = EngineBase.xif(CkConnectionEnable.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
            .Visible = EngineBase.xif(CkConnectionVisible.CheckState = System.Windows.Forms.CheckState.Checked, True, False)

            ' Engine is updated only after the field mapping above, so that mapping follows the
            ' previous engine value. The list-column switch below follows the new one.
            If CbDbSelect.SelectedIndex >= 0 Then
                .Engine = VB6.GetItemData(CbDbSelect, CbDbSelect.SelectedIndex)
            End If

            ' A sub-connection description is kept only for a child, meaning Id above 0 and not a
            ' parent. Parents and connections without a sub-connection get an empty code.
            If .SubConnection.Id > 0 Or .SubConnection.IsParent = True Then
                If .SubConnection.IsParent = True Then
                    .SubConnection.Code = ""
                Else
                    .SubConnection.Code = Trim(TxProductSubDescription.Text)
                End If
            Else
                .SubConnection.Code = ""
            End If
            ' The alias is compared before it is assigned, so a changed alias stamps the
            ' LastCompile client setting with the current time.
            If .SubConnection.SubAlias <> Trim(TxProductSubAlias.Text) Then
                EngineBase.ClientSetData("LS_ALC", "LastCompile", Format(Now(), "yyyy-MM-dd HH\:mm\:ss"))
            End If
            .SubConnection.SubAlias = Trim(TxProductSubAlias.Text)

            .ConvertOEMtoANSI = (CkOEMtoANSI.CheckState = System.Windows.Forms.CheckState.Checked)

            ' The first selected row is taken as the current connection's row. If no row is
            ' selected, the access raises an error and the handler below reports it.
            mLvItem = LvConnections.SelectedItems(0)
            ' File-based engines show Database in column 1 and DSN in column 2. Server engines
            ' swap the two, so column 1 always shows the main identifier.
            Select Case .Engine
                Case LS_CONNECTION.IS_ACCESS, LS_CONNECTION.IS_XL
                    mLvItem.SubItems(1).Text = .Database
                    mLvItem.SubItems(2).Text = .DSN
                Case LS_CONNECTION.IS_FOXPRO
                    .DSN = ""
                    mLvItem.SubItems(1).Text = .Database
                    mLvItem.SubItems(2).Text = .DSN
                Case Else
                    mLvItem.SubItems(1).Text = .DSN
                    mLvItem.SubItems(2).Text = .Database
            End Select
            ' When the current connection is primary, the flag is cleared on every other
            ' connection, so only this one keeps it.
            If .UseAsPrimary = True Then
                For X = 1 To EngineBase.curcon.Count
                    If X <> mCurrentConnection Then EngineBase.curcon.Item(X).UseAsPrimary = False
                Next X
            End If
            mLvItem.Checked = .Enabled

            ConnectionDisplayStatus(mCurrentConnection)
            LvConnections.Refresh()
        End With

        ' Second pass: stop as soon as any connection is primary. Otherwise choose a default. The
        ' first enabled connection is chosen. If that connection is the current one, the first
        ' other enabled connection is chosen instead, or failing that the first other connection.
        ' For example, with three connections, none primary, current = 1, and 1 and 3 enabled, the
        ' default becomes 3.
        bUseAsPrimaryFound = False
        For X = 1 To EngineBase.curcon.Count
            With EngineBase
                If .curcon.Item(X).UseAsPrimary Then
                    bUseAsPrimaryFound = True
                    Exit For
                ' mConnectionDefault starts at 0, and this check stops any later connection from
                ' replacing a default that has already been chosen.
                ElseIf .curcon.Item(X).Enabled And mConnectionDefault = 0 Then
                    If X = mCurrentConnection Then
                        For mConnection = 1 To EngineBase.curcon.Count
                            If mConnection <> X And EngineBase.curcon.Item(mConnection).Enabled = True Then
                                mConnectionDefault = mConnection
                                Exit For
                            End If
                        Next
                        If mConnectionDefault = 0 Then
                            For mConnection = 1 To EngineBase.curcon.Count
                                If mConnection <> X Then
                                    mConnectionDefault = mConnection
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        mConnectionDefault = X
                    End If
                End If
            End With
        Next
        If bUseAsPrimaryFound = False Then
            ' If only the current connection exists, no other candidate is found, so connection 1
            ' becomes primary.
            If mConnectionDefault = 0 Then
                mConnectionDefault = 1
            End If
            EngineBase.curcon.Item(mConnectionDefault).UseAsPrimary = True
            ' Redisplays the status after the primary flag has changed.
            ConnectionDisplayStatus(mCurrentConnection)
        End If
        Exit Sub
ConnectionRetrieve_Error:
        EngineBase.SystemWarning("ConnectionRetrieve", "Error " & CStr(Err.Number) & " " & Err.Description)
    End Sub
    Private Sub LvConnections_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LvConnections.ItemCheck
        If LvConnections.Items.Count = 0 Then Exit Sub
    End Sub
    ''' <summary>
    ''' Activating a row and clicking it both run the same selection handling.
    ''' </summary>
    Private Sub LvConnections_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvConnections.ItemActivate
        ConnectionsClickEvent()
    End Sub
    Private Sub LvConnections_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvConnections.Click
        ConnectionsClickEvent()
    End Sub
    ''' <summary>
    ''' A right-click calls MenuAddPopup with AddOnly set to False.
    ''' </summary>
    Private Sub LvConnections_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LvConnections.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            MenuAddPopup(False)
        End If
    End Sub
    ''' <summary>
    ''' Each Popup handler forwards to the matching Click handler, so opening the menu item runs the
    ''' same action as clicking it. This one has no Handles clause, so it runs only where it is
    ''' wired up elsewhere.
    ''' </summary>
    Public Sub MenuAddConnection_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        MenuAddConnection_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' The context-menu items (ConMenu) and the main-menu items (Menu) come in pairs, and each pair
    ''' makes the same call.
    ''' </summary>
    Private Sub ConMenuDatabaseAddCubeAnalysis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddCubeAnalysis.Click
        ProductAddCube()
    End Sub
    Public Sub MenuAddDatabaseCubeAnalysis_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseCubeAnalysis.Popup
        MenuAddDatabaseCubeAnalysis_Click(eventSender, eventArgs)
    End Sub
    Public Sub MenuAddDatabaseCubeAnalysis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseCubeAnalysis.Click
        ProductAddCube()
    End Sub
    ''' <summary>
    ''' The generator type passed in decides which kind of database ProductAddDatabase adds.
    ''' </summary>
    Private Sub ConMenuDatabaseAddTextFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddTextFiles.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_TEXT)
    End Sub
    Public Sub MenuAddDatabaseTextFiles_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseTextFiles.Popup
        MenuAddDatabaseTextFiles_Click(eventSender, eventArgs)
    End Sub
    Public Sub MenuAddDatabaseTextFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseTextFiles.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_TEXT)
    End Sub
    Private Sub ConMenuDatabaseAddMicrosoftSQL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddMicrosoftSQL.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_MSSQL)
    End Sub
    Public Sub MenuAddDatabaseMSSQL_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseMSSQL.Popup
        MenuAddDatabaseMSSQL_Click(eventSender, eventArgs)
    End Sub
    Public Sub MenuAddDatabaseMSSQL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseMSSQL.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_MSSQL)
    End Sub
    Private Sub ConMenuDatabaseAddExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddExcel.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_XL)
    End Sub
    Public Sub MenuAddDatabaseXL_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseXL.Popup
        MenuAddDatabaseXL_Click(eventSender, eventArgs)
    End Sub
    Public Sub MenuAddDatabaseXL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseXL.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_XL)
    End Sub
    Private Sub ConMenuDatabaseAddOracle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddOracle.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_ORACLE)
    End Sub
    Public Sub MenuAddDatabaseOracle_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseOracle.Popup
        MenuAddDatabaseOracle_Click(eventSender, eventArgs)
    End Sub
    Public Sub MenuAddDatabaseOracle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddDatabaseOracle.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_ORACLE)
    End Sub
    Private Sub ConMenuDatabaseAddMicrosoftAccess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddMicrosoftAccess.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_ACCESS)
    End Sub
    Private Sub MenuAddDatabaseMicrosoftAccess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAddDatabaseMicrosoftAccess.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_ACCESS)
    End Sub
    Private Sub ConMenuDatabaseAddOther_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConMenuDatabaseAddOther.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_OTHER)
    End Sub
    Private Sub MenuAddDatabaseOther_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAddDatabaseOther.Click
        ProductAddDatabase(LS_ALCHEMY_DEF_GENERATOR_TYPE.IS_OTHER)
    End Sub
    Private Sub MenuAddPopup(ByRef AddOnly As Boolean)
        On Error GoTo MenuAddPopup_Error

        If AddOnly = True Then
            Exit Sub
        End If

        Exit Sub
MenuAddPopup_Error:
        EngineBase.SystemWarning("FrmSetup.MenuAddPopup", "Error " & CStr(Err.Number) & " " & Err.Description)
    End Sub
    Public Sub MenuDeleteConnection_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDeleteConnection.Popup
        MenuDeleteConnection_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Deleting from the menu reuses the delete button's handler and passes the button as sender,
    ''' so both paths behave the same.
    ''' </summary>
    Public Sub MenuDeleteConnection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDeleteConnection.Click

        CmProductArrayDelete_Click(CmProductArrayDelete, New System.EventArgs())

    End Sub
    Public Sub MenuTestConnection_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTestConnection.Popup
        MenuTestConnection_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Testing from the menu runs the Test button's handler in the same way.
    ''' </summary>
    Public Sub MenuTestConnection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTestConnection.Click

        CmTest_Click(CmTest, New System.EventArgs())

    End Sub
    ''' <summary>
    ''' eventSender is late-bound. The e-mail section is resized only when the Lotus option becomes
    ''' checked, not when it is cleared.
    ''' </summary>
    Private Sub optLotus_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLotus.CheckedChanged
        If eventSender.Checked Then
            EmailSet_Size()
        End If
    End Sub
    ''' <summary>
    ''' The file path is written back, and the tooltip mirrors the full text so that a long path can
    ''' still be read.
    ''' </summary>
    Private Sub TxAccessFile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxAccessFile.TextChanged
        ConnectionRetrieve()
        ToolTip1.SetToolTip(TxAccessFile, TxAccessFile.Text)
    End Sub
    Private Sub TxDatabase_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxDatabase.TextChanged
        ConnectionRetrieve()
        ToolTip1.SetToolTip(TxDatabase, TxDatabase.Text)
    End Sub
    ''' <summary>
    ''' During a transfer, Tag keeps its loaded value. Otherwise Tag mirrors the typed text before
    ''' the write-back reads it.
    ''' </summary>
    Private Sub TxPassword_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxPassword.TextChanged
        If mConnectionTransfer Then Exit Sub
        TxPassword.Tag = TxPassword.Text
        ConnectionRetrieve()
    End Sub
    ''' <summary>
    ''' Triggers a full write-back even though ConnectionRetrieve reads no product-name field
    ''' itself.
    ''' </summary>
    Private Sub TxProduct_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxProduct.TextChanged
        ConnectionRetrieve()
    End Sub
    Private Sub TxProductSubAlias_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxProductSubAlias.TextChanged
        ConnectionRetrieve()
    End Sub
    Private Sub TxProductSubDescription_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxProductSubDescription.TextChanged
        ConnectionRetrieve()
    End Sub
    ''' <summary>
    ''' Blocks the listed punctuation, the space and the double quote, which is doubled inside the
    ''' literal, and beeps for each blocked key. Setting Handled drops the key, so typing "a b"
    ''' gives "ab". Only typed characters pass through KeyPress.
    ''' </summary>
    Private Sub TxProductSubDescription_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxProductSubDescription.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' InStr returns the 1-based position of the character, or 0 when it is absent, so any
        ' match counts as true.
        If InStr("!@#$%^&*\/?,.: |<>{}[]()`""", Chr(KeyAscii)) Then
            KeyAscii = 0
            Beep()
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TxQueryTimeOut_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxQueryTimeOut.TextChanged
        ConnectionRetrieve()
    End Sub
    Private Sub TxUserID_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxUserID.TextChanged
        ConnectionRetrieve()
    End Sub
    ''' <summary>
    ''' Check_Fields must pass first. DoEvents lets the wait cursor appear before the form is
    ''' disabled and the test starts.
    ''' </summary>
    Private Sub cmdTestEmail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestEmail.Click
        If Not (Check_Fields()) Then Exit Sub
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Me.Enabled = False
        ' TestPassed is reset before the test and set again only on a full success.
        EngineBase.oEmailSettings.TestPassed = False
        ' Each failure code shows its own translated message and marks the settings as needing a
        ' new test. Unknown codes show ErrDescription.
        Select Case EngineBase.oEmailSettings.Test(True, EngineBase.TranslateMes("@EMAIL_TEST_SUB"), EngineBase.TranslateMes("@EMAIL_TEST"))
            Case LS_EMAIL_ERROR.IS_OK
                txtProfile.Text = EngineBase.oEmailSettings.ProfileName
                EmailTestOK()
                EngineBase.oEmailSettings.TestPassed = True
                MsgBox(EngineBase.TranslateMes("@TEST_SUCCESS"), MsgBoxStyle.Information, EngineBase.TranslateMes("@EMAIL"))
            Case LS_EMAIL_ERROR.IS_SMTP_CONNECTION_ERROR
                EmailNeedsTest()
                MsgBox(EngineBase.TranslateMes("@MAIL_CONN_FAIL"), MsgBoxStyle.Information, EngineBase.TranslateMes("@EMAIL"))
            Case LS_EMAIL_ERROR.IS_PROFILE_ERROR
                EmailNeedsTest()
                MsgBox(EngineBase.TranslateMes("@PROFILE_BAD"), MsgBoxStyle.Information, EngineBase.TranslateMes("@EMAIL"))
            Case LS_EMAIL_ERROR.IS_POP_BAD_USERNAME
                EmailNeedsTest()
                MsgBox(EngineBase.TranslateMes("@USERNAME_CHK"))
            Case LS_EMAIL_ERROR.IS_POP_BAD_PASSWORD
                EmailNeedsTest()
                MsgBox(EngineBase.TranslateMes("@INVALID_PWD"), MsgBoxStyle.Information, EngineBase.TranslateMes("@EMAIL"))
            Case Else
                EmailNeedsTest()
                MsgBox(EngineBase.TranslateMes("@EMAIL_TEST_ERR", EngineBase.oEmailSettings.ErrDescription), MsgBoxStyle.Information, EngineBase.TranslateMes("@EMAIL"))
        End Select
        ' After any outcome, the profile name is shown, the cursor is restored and the form is
        ' re-enabled.
        txtProfile.Text = EngineBase.oEmailSettings.ProfileName
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

    End Sub

End Class

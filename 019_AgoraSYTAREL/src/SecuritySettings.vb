' Defines permission flags as single bits of an Integer, builds WinForms checkbox lists for them,
' and converts between those checkboxes and bit masks. CreateSettingsListPanel stacks a header
' list per area, with each checkbox tagged with its flag value. PermissionMaskApplyToControl shows
' a stored mask on those boxes, and PermissionMaskGetFromControl reads them back as a "normal"
' mask and a "grey" (indeterminate) mask. PermissionsApply merges the two masks into an existing
' permission value. The three report functions produce a numbered header, one row of XX/-- cells
' per permission value, and a legend, all in the same column order.
Imports Agora.Needle
Imports Agora.Gateway
Imports System.Text
Imports Agora.Engine
Imports System.Windows.Forms

Friend Module SecuritySettings

#Region "Permission Settings Definitions"
    ''' <summary>
    ''' Each flag from BudgetEdit to GeneralStoredFileManager owns one bit (2^0 to 2^25), so
    ''' permissions combine with Or and are tested with And. The checkboxes store these values in
    ''' Tag, and the mask code reads them back with CInt. Count is the number of single-bit flags.
    ''' All is 2^26 - 1, which sets every one of those 26 bits. Count, All and the two Mask members
    ''' are not permissions, so the report loops skip them.
    ''' </summary>
    Public Enum VbmSecuritySettingsStyle As Integer
        'Budget Specific 
        BudgetEdit = 2 ^ 0
        BudgetAdd = 2 ^ 1
        BudgetDelete = 2 ^ 2
        BudgetVersionChange = 2 ^ 3
        'Group Specific
        GroupEdit = 2 ^ 4
        GroupAdd = 2 ^ 5
        GroupDelete = 2 ^ 6
        'Workbook Specific
        WorkbookEdit = 2 ^ 7
        WorkbookAdd = 2 ^ 8
        WorkbookDelete = 2 ^ 9
        WorkbookTransfer = 2 ^ 10
        WorkbookImport = 2 ^ 11
        WorkbookDispatch = 2 ^ 12
        WorkbookStatusChange = 2 ^ 13
        'General
        GeneralSecurityManager = 2 ^ 14
        GeneralProfileManager = 2 ^ 15
        GeneralStatusCodesManager = 2 ^ 16
        GeneralBackupAndRestoreManager = 2 ^ 17
        GeneralUserDefinedFieldsManager = 2 ^ 18
        GeneralFilterManager = 2 ^ 19
        GeneralTemplateManager = 2 ^ 20
        GeneralDispatchManager = 2 ^ 21
        GeneralReceiveManager = 2 ^ 22
        GeneralTransferManager = 2 ^ 23
        GeneralRemindersManager = 2 ^ 24
        GeneralStoredFileManager = 2 ^ 25
        'Maximum value
        Count = 26
        All = 67108863 'Do not increase this any higher to allow a budget count of up to 63
        MaskGeneral = 67092482
        MaskGeneralNot = 16381
    End Enum
#End Region

#Region "User Interface"
#Region "Create Panel Summaries"
    ''' <summary>
    ''' Rebuilds Panel from scratch and stacks one labelled list per area top to bottom: General
    ''' (only when IsShowGeneral is True), then Budget, Cost centre and Workbook. Every checkbox
    ''' starts checked, so callers that want to show stored rights must follow with
    ''' PermissionMaskApplyToControl. In each list, the first Add call passes 7 and the rest pass 0.
    ''' </summary>
    Public Sub CreateSettingsListPanel(ByVal Connection As TreeItemConnection, ByVal Panel As Panel, Optional ByVal IsShowGeneral As Boolean = False)

        'Initialisation
        If Panel Is Nothing Then Return
        ' Clearing first stops a second call from stacking new lists under the old ones, because
        ' SettingsListAddToPanel places each list below the panel's last control.
        Panel.Controls.Clear()

        'Create budget containers
        Dim ctrWorkset As ucPanelControlListWithHeader

        'Add general
        If IsShowGeneral = True Then
            ctrWorkset = New ucPanelControlListWithHeader(ControlListHeaderStyle.Label)
            ctrWorkset.HeaderText = oAgora.Translate("@GENERAL")
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralSecurityManager), 7, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralProfileManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralStatusCodesManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralBackupAndRestoreManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralFilterManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralTemplateManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralDispatchManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralReceiveManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralTransferManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralRemindersManager), 0, 24, 20)
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GeneralStoredFileManager), 0, 24, 20)
            ' BudgetAdd is listed under the General header, not in the Budget list further down.
            ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.BudgetAdd), 0, 24, 20)
            ctrWorkset.Synchronise()
            SettingsListAddToPanel(Panel, ctrWorkset)
        End If

        'Add Budget
        ctrWorkset = New ucPanelControlListWithHeader(ControlListHeaderStyle.Label)
        ctrWorkset.HeaderText = oAgora.Translate("@BGT_BUDGET")
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.BudgetEdit), 7, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.BudgetDelete), 0, 24, 20)
        ' The version-change box exists only when the connection's configuration allows version
        ' control. If it is absent, PermissionMaskGetFromControl never sets that bit from this
        ' panel.
        If Connection.FentenoConfiguration.IsVersionControlAllowed Then ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.BudgetVersionChange), 0, 24, 20)
        ctrWorkset.Synchronise()
        SettingsListAddToPanel(Panel, ctrWorkset)

        'Add cost centre
        ctrWorkset = New ucPanelControlListWithHeader(ControlListHeaderStyle.Label)
        ctrWorkset.HeaderText = oAgora.Translate("@BGT_CCENTRE")
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GroupAdd), 7, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GroupEdit), 0, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.GroupDelete), 0, 24, 20)
        ctrWorkset.Synchronise()
        SettingsListAddToPanel(Panel, ctrWorkset)

        'Add workbooks
        ctrWorkset = New ucPanelControlListWithHeader(ControlListHeaderStyle.Label)
        ctrWorkset.HeaderText = oAgora.Translate("@WORKBOOK")
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookAdd), 7, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookEdit), 0, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookDelete), 0, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookStatusChange), 0, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookTransfer), 0, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookDispatch), 0, 24, 20)
        ctrWorkset.Add(CreateSecurityPanelCheckBox(VbmSecuritySettingsStyle.WorkbookImport), 0, 24, 20)
        ctrWorkset.Synchronise()
        SettingsListAddToPanel(Panel, ctrWorkset)

    End Sub
    ''' <summary>
    ''' Text comes from the short label and Tag holds the flag as an Integer. If building the label
    ''' throws, the error is logged and the box is still returned. It may then have no Tag, and the
    ''' mask functions skip boxes whose Tag is Nothing.
    ''' </summary>
    Private Function CreateSecurityPanelCheckBox(ByVal Style As VbmSecuritySettingsStyle) As CheckBox
        Dim Check As New CheckBox
        Try
            Check.Text = ConvertSecuritySettingsStyleToShortString(Style)
            Check.Tag = CInt(Style)
            Check.Checked = True
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try
        Return Check
    End Function
    ''' <summary>
    ''' Places NewControl directly under the panel's current last control, so the call order sets
    ''' the vertical order of the sections.
    ''' </summary>
    Private Sub SettingsListAddToPanel(ByVal Panel As Panel, ByVal NewControl As Control, Optional ByVal OffsetY As Integer = 0)
        Try
            ' On an empty panel the index is -1, the ControlCollection indexer throws, and the
            ' Catch puts the first control at Top 0.
            Dim Last As Control = Panel.Controls.Item(Panel.Controls.Count - 1)
            NewControl.Top = Last.Top + Last.Height
        Catch
            NewControl.Top = 0
        End Try
        NewControl.Left = 0
        NewControl.Width = Panel.Width
        ' Anchoring left, top and right together with the full panel width makes each list stretch
        ' when the panel is resized.
        NewControl.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Panel.Controls.Add(NewControl)

    End Sub
#End Region

#Region "Convert system classification"
    ''' <summary>
    ''' Returns the translated checkbox caption for one flag. The three Edit flags share one
    ''' caption, and the Delete flags share another.
    ''' </summary>
    Private Function ConvertSecuritySettingsStyleToShortString(ByVal Style As VbmSecuritySettingsStyle) As String
        Select Case Style
            Case VbmSecuritySettingsStyle.BudgetEdit, VbmSecuritySettingsStyle.GroupEdit, VbmSecuritySettingsStyle.WorkbookEdit : Return oAgora.Translate("@EDIT")
            ' Select Case takes the first matching Case, so BudgetAdd gets this caption, and the
            ' Add case below applies to GroupAdd and WorkbookAdd.
            Case VbmSecuritySettingsStyle.BudgetAdd : Return oAgora.Translate("@BGT_NEW")
            Case VbmSecuritySettingsStyle.BudgetAdd, VbmSecuritySettingsStyle.GroupAdd, VbmSecuritySettingsStyle.WorkbookAdd : Return oAgora.Translate("@ADD")
            Case VbmSecuritySettingsStyle.BudgetDelete, VbmSecuritySettingsStyle.GroupDelete, VbmSecuritySettingsStyle.WorkbookDelete : Return oAgora.Translate("@DELETE")
            Case VbmSecuritySettingsStyle.BudgetVersionChange : Return oAgora.Translate("@CHANGE_VERSION")
            Case VbmSecuritySettingsStyle.WorkbookTransfer : Return oAgora.Translate("@TRANSFER")
            Case VbmSecuritySettingsStyle.WorkbookImport : Return oAgora.Translate("@WB_RECEIVE")
            Case VbmSecuritySettingsStyle.WorkbookDispatch : Return oAgora.Translate("@BGT_DISPATCH")
            Case VbmSecuritySettingsStyle.WorkbookStatusChange : Return oAgora.Translate("@WB_STATUSCHG")
            Case VbmSecuritySettingsStyle.GeneralSecurityManager : Return oAgora.Translate("@SEC_MANAGE")
            Case VbmSecuritySettingsStyle.GeneralProfileManager : Return oAgora.Translate("@PROFILE_MAN")
            Case VbmSecuritySettingsStyle.GeneralStatusCodesManager : Return oAgora.Translate("@STATUS_COD_MAN")
            Case VbmSecuritySettingsStyle.GeneralBackupAndRestoreManager : Return oAgora.Translate("@BACKUP_RESTORE")
            Case VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager : Return oAgora.Translate("@UDF_MANAGE")
            Case VbmSecuritySettingsStyle.GeneralFilterManager : Return oAgora.Translate("@FILTERS_MAN")
            Case VbmSecuritySettingsStyle.GeneralTemplateManager : Return oAgora.Translate("@TEMPLATE_MAN")
            Case VbmSecuritySettingsStyle.GeneralDispatchManager : Return oAgora.Translate("@DISPATCH_MAN")
            Case VbmSecuritySettingsStyle.GeneralReceiveManager : Return oAgora.Translate("@RECEIVE_MAN")
            Case VbmSecuritySettingsStyle.GeneralTransferManager : Return oAgora.Translate("@TRANSFER_MAN2")
            Case VbmSecuritySettingsStyle.GeneralRemindersManager : Return oAgora.Translate("@REMIND_MAN")
            Case VbmSecuritySettingsStyle.GeneralStoredFileManager : Return oAgora.Translate("@FILE_STORE_MA2")
            ' Combined or non-permission values such as All, Count or the masks land here. The
            ' value is logged as a number and the caption is an empty string.
            Case Else
                oAgora.Debug.Warning("Unhandled security setting style", CInt(Style).ToString())
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Returns the translated legend wording for one flag, with a separate resource key for every
    ''' permission. ConvertPermissionToReportLegend uses it.
    ''' </summary>
    Private Function ConvertSecuritySettingsStyleToLongString(ByVal Style As VbmSecuritySettingsStyle) As String
        Select Case Style
            Case VbmSecuritySettingsStyle.BudgetEdit : Return oAgora.Translate("@BGT_MOD") '"edit budgets"
            Case VbmSecuritySettingsStyle.GroupEdit : Return oAgora.Translate("@BGT_CCMOD") '"edit cost centres"
            Case VbmSecuritySettingsStyle.WorkbookEdit : Return oAgora.Translate("@BGT_FILEMOD") '"edit workbooks"
            Case VbmSecuritySettingsStyle.BudgetAdd : Return oAgora.Translate("@BGT_NEW") '"add budgets"
            Case VbmSecuritySettingsStyle.GroupAdd : Return oAgora.Translate("@BGT_CCNEW") '"add cost centres"
            Case VbmSecuritySettingsStyle.WorkbookAdd : Return oAgora.Translate("@BGT_FILEADD") '"add workbooks"
            Case VbmSecuritySettingsStyle.BudgetDelete : Return oAgora.Translate("@BUDGET_DEL") '"delete budgets"
            Case VbmSecuritySettingsStyle.GroupDelete : Return oAgora.Translate("@BGT_DELGROUP") '"delete cost centres"
            Case VbmSecuritySettingsStyle.WorkbookDelete : Return oAgora.Translate("@WB_DEL") '"delete workbooks"
            Case VbmSecuritySettingsStyle.BudgetVersionChange : Return oAgora.Translate("@VERSION_BUDCH") '"switch budget versions"
            Case VbmSecuritySettingsStyle.WorkbookTransfer : Return oAgora.Translate("@WB_TRANSFER") '"transfer workbooks"
            Case VbmSecuritySettingsStyle.WorkbookImport : Return oAgora.Translate("@WB_RECEIVE2") '"import workbooks"
            Case VbmSecuritySettingsStyle.WorkbookDispatch : Return oAgora.Translate("@WB_DISPATCH") '"dispatch workbooks"
            Case VbmSecuritySettingsStyle.WorkbookStatusChange : Return oAgora.Translate("@WB_STATUSCHG") '"change workbook status"
            Case VbmSecuritySettingsStyle.GeneralSecurityManager : Return oAgora.Translate("@SEC_MANAGE") '"access security manager"
            Case VbmSecuritySettingsStyle.GeneralProfileManager : Return oAgora.Translate("@PROFILE_MAN") '"access profile manager"
            Case VbmSecuritySettingsStyle.GeneralStatusCodesManager : Return oAgora.Translate("@STATUS_COD_MAN") '"access status codes manager"
            Case VbmSecuritySettingsStyle.GeneralBackupAndRestoreManager : Return oAgora.Translate("@BACKUP_RESTORE") '"access backup and restore manager"
            Case VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager : Return oAgora.Translate("@UDF_MANAGE") '"access user defined fields manager"
            Case VbmSecuritySettingsStyle.GeneralFilterManager : Return oAgora.Translate("@FILTERS_MAN") '"access filter manager"
            Case VbmSecuritySettingsStyle.GeneralTemplateManager : Return oAgora.Translate("@TEMPLATE_MAN") '"access template manager"
            Case VbmSecuritySettingsStyle.GeneralDispatchManager : Return oAgora.Translate("@DISPATCH_MAN2") '"use dispatch manager"
            Case VbmSecuritySettingsStyle.GeneralReceiveManager : Return oAgora.Translate("@RECEIVE_MAN2") '"use receive manager"
            Case VbmSecuritySettingsStyle.GeneralTransferManager : Return oAgora.Translate("@TRANSFER_MAN3") '"use transfer manager"
            Case VbmSecuritySettingsStyle.GeneralRemindersManager : Return oAgora.Translate("@REMIND_MAN") '"use reminders manager"
            Case VbmSecuritySettingsStyle.GeneralStoredFileManager : Return oAgora.Translate("@FILE_STORE_MAN") '"use stored file manager"
            Case Else
                oAgora.Debug.Warning("Unhandled security setting style", CInt(Style).ToString())
                Return ""
        End Select
    End Function
#End Region

#End Region

#Region "Low level bitwise operations"
    ''' <summary>
    ''' Walks the control tree recursively and ORs each tagged checkbox's flag into one of the two
    ''' ByRef masks. Fully checked boxes go to MaskNormal, and indeterminate ones go to MaskGrey.
    ''' Unchecked boxes add nothing. The masks are only ever ORed into, so callers should start them
    ''' at 0. Checkboxes themselves are not searched for children.
    ''' </summary>
    Public Sub PermissionMaskGetFromControl(ByVal c As Control, ByRef MaskNormal As Integer, ByRef MaskGrey As Integer)
        For i As Integer = 0 To c.Controls.Count - 1
            If TypeOf c.Controls(i) Is CheckBox Then
                If c.Controls(i).Tag IsNot Nothing Then
                    Dim check As CheckBox = DirectCast(c.Controls(i), CheckBox)
                    ' A checkbox named chkHeader is excluded even when it carries a Tag.
                    If check.Name <> "chkHeader" Then
                        If check.Checked = True Then
                            ' CheckBox.Checked is True for both Checked and Indeterminate states,
                            ' so the CheckState test is what sends grey boxes to MaskGrey instead
                            ' of MaskNormal.
                            If check.CheckState <> CheckState.Indeterminate Then MaskNormal = MaskNormal Or CInt(check.Tag) Else MaskGrey = MaskGrey Or CInt(check.Tag)
                        End If
                    End If
                End If
            ElseIf c.Controls(i).Controls.Count <> 0 Then
                PermissionMaskGetFromControl(c.Controls(i), MaskNormal, MaskGrey)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Bits in MaskGrey keep their value from PermissionsCurrent, bits in MaskNormal are set, and
    ''' all other bits are cleared. Example: current = 5 (BudgetEdit + BudgetDelete), grey = 4,
    ''' normal = 2 gives (5 And 4) Or 2 = 6. BudgetAdd is granted, BudgetDelete is kept, and
    ''' BudgetEdit is removed.
    ''' </summary>
    Public Function PermissionsApply(ByVal MaskNormal As Integer, ByVal MaskGrey As Integer, ByVal PermissionsCurrent As Integer) As Integer
        Return (PermissionsCurrent And MaskGrey) Or MaskNormal
    End Function

    ''' <summary>
    ''' This is the reverse of PermissionMaskGetFromControl. It walks the same tree and sets each
    ''' tagged checkbox from the masks, so a later read returns the same normal and grey bits. The
    ''' ByRef masks are only read here.
    ''' </summary>
    Public Sub PermissionMaskApplyToControl(ByVal c As Control, ByRef MaskNormal As Integer, ByRef MaskGrey As Integer)
        Dim iPerm As Integer
        For i As Integer = 0 To c.Controls.Count - 1
            If TypeOf c.Controls(i) Is CheckBox Then
                If c.Controls(i).Tag IsNot Nothing Then
                    Dim check As CheckBox = DirectCast(c.Controls(i), CheckBox)
                    If check.Name <> "chkHeader" Then
                        iPerm = CInt(check.Tag)
                        ' Each box is reset to unchecked and two-state before the masks are
                        ' tested, so nothing from an earlier call carries over.
                        check.Checked = False
                        check.ThreeState = False
                        ' The test requires every bit of the tag to be present. MaskNormal is
                        ' tested first, so a flag found in both masks shows as checked, not grey.
                        If (MaskNormal And iPerm) = iPerm Then
                            check.Checked = True
                        ElseIf (MaskGrey And iPerm) = iPerm Then
                            ' ThreeState is turned on only for grey boxes, so only those boxes let
                            ' the user click back to the indeterminate state.
                            check.ThreeState = True
                            check.CheckState = CheckState.Indeterminate
                        End If
                    End If
                End If
            ElseIf c.Controls(i).Controls.Count <> 0 Then
                PermissionMaskApplyToControl(c.Controls(i), MaskNormal, MaskGrey)
            End If
        Next
    End Sub
#End Region

#Region "Create report conversions"
    ''' <summary>
    ''' Produces one report row as two-character cells, XX when the flag is held and -- when it is
    ''' not. Enum.GetValues returns values in ascending order, so the cells follow bit order from
    ''' BudgetEdit upward. Of the 26 flags, three General ones are left out, which gives 23 cells.
    ''' </summary>
    Public Function ConvertPermissionToReportValue(ByVal Permissions As Integer) As String
        Dim sRet As New StringBuilder
        For Each iPerm As Integer In [Enum].GetValues(GetType(VbmSecuritySettingsStyle))
            If iPerm <> VbmSecuritySettingsStyle.All And iPerm <> VbmSecuritySettingsStyle.Count Then
                Select Case CType(iPerm, VbmSecuritySettingsStyle)
                    ' This exclusion list must stay the same in the header and legend functions,
                    ' or the numbered columns will no longer match the legend lines.
                    Case VbmSecuritySettingsStyle.MaskGeneral, VbmSecuritySettingsStyle.MaskGeneralNot, VbmSecuritySettingsStyle.GeneralStatusCodesManager, VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager, VbmSecuritySettingsStyle.GeneralTemplateManager
                        'Do not add any of the above. These have been built using the lower grain permissions.
                    Case Else
                        If iPerm <> 0 Then sRet.Append(" ")
                        ' Example: with Permissions = 3, the first three cells read XX, XX, -- for
                        ' BudgetEdit, BudgetAdd and BudgetDelete.
                        If (Permissions And iPerm) = iPerm Then sRet.Append("XX") Else sRet.Append("--")
                End Select
            End If
        Next
        Return sRet.ToString()
    End Function

    ''' <summary>
    ''' Numbers the same columns as ConvertPermissionToReportValue, from 1 to 23. Each number is
    ''' padded to two characters so it lines up above an XX or -- cell, and numbers are separated by
    ''' single spaces.
    ''' </summary>
    Public Function ConvertPermissionToReportHeader() As String
        Dim sRet As New StringBuilder, iCount As Integer
        For Each iPerm As Integer In [Enum].GetValues(GetType(VbmSecuritySettingsStyle))
            If iPerm <> VbmSecuritySettingsStyle.All And iPerm <> VbmSecuritySettingsStyle.Count Then
                Select Case CType(iPerm, VbmSecuritySettingsStyle)
                    Case VbmSecuritySettingsStyle.MaskGeneral, VbmSecuritySettingsStyle.MaskGeneralNot, VbmSecuritySettingsStyle.GeneralStatusCodesManager, VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager, VbmSecuritySettingsStyle.GeneralTemplateManager
                        'Do not add any of the above. These have been built using the lower grain permissions.
                    Case Else
                        iCount += 1
                        If iCount <> 1 Then sRet.Append(" ")
                        ' Example: the ninth column prints as " 9" and the tenth as "10", both two
                        ' characters wide like a value cell.
                        sRet.Append(iCount.ToString().PadLeft(2))
                End Select
            End If
        Next
        Return sRet.ToString
    End Function

    ''' <summary>
    ''' Builds one line per report column, such as " 1 - " followed by that flag's long wording and
    ''' a newline. It uses the same order and exclusions as the header, so each number here names
    ''' the matching column.
    ''' </summary>
    Public Function ConvertPermissionToReportLegend() As String
        Dim sRet As New StringBuilder, iCount As Integer
        For Each iPerm As Integer In [Enum].GetValues(GetType(VbmSecuritySettingsStyle))
            If iPerm <> VbmSecuritySettingsStyle.All And iPerm <> VbmSecuritySettingsStyle.Count Then
                Select Case CType(iPerm, VbmSecuritySettingsStyle)
                    Case VbmSecuritySettingsStyle.MaskGeneral, VbmSecuritySettingsStyle.MaskGeneralNot, VbmSecuritySettingsStyle.GeneralStatusCodesManager, VbmSecuritySettingsStyle.GeneralUserDefinedFieldsManager, VbmSecuritySettingsStyle.GeneralTemplateManager
                        'Do not add any of the above. These have been built using the lower grain permissions.
                    Case Else
                        iCount += 1
                        ' iPerm is passed as an Integer and widened to the enum parameter. The
                        ' same count is used as in the header, so the legend numbers and the
                        ' column numbers always match.
                        sRet.Append(iCount.ToString.PadLeft(2) & " - " & ConvertSecuritySettingsStyleToLongString(iPerm) & ControlChars.NewLine)
                End Select
            End If
        Next
        Return sRet.ToString()
    End Function
#End Region

End Module

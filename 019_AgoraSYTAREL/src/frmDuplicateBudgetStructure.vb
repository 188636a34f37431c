Imports System.Windows.Forms

Imports Agora.Needle
Imports Agora.Engine
Imports System.IO
Imports Microsoft.VisualBasic

''' <summary>
''' Copies the selected budget under a new name, with its nested groups, their permissions and
''' optionally their workbooks. All of it runs in one transaction, so any failure rolls back the
''' whole copy.
''' </summary>
Public Class frmDuplicateBudgetStructure
    '============================================================================
    '   General declarations
    '============================================================================
    'Properties
    Private _IsInitialised As Boolean = False
    Private Connection As TreeItemConnection
    Private _WindowMetrics As WindowMetricDetail
    Private _SelectedBudget As VbmBudgetItem
    Private StatusBarData As GenericStatusBarData
    Private frmStatus As GenericStatusBar
    Private myLabelGroup As GenericStatusBarDataItem
    Private myLabelBook As GenericStatusBarDataItem
    Private myBarBook As GenericstatusBarDataItem

    ''' <summary>
    ''' Must run before the form is shown: it names the connection whose selected budget is copied.
    ''' </summary>
    Public Sub InitialiseFormData(ByVal Connection As TreeItemConnection)
        Me.Connection = Connection
        _WindowMetrics = New WindowMetricDetail("SYTAREL", "wmDuplicateBudgetStructure" & Connection.AlchemyConnectionIndex.ToString)
        _IsInitialised = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        'Description: Provides online help for selected form
        oAgora.HelpDisplay("SYTAREL:DuplicateBudget")
    End Sub

    Private Sub frmDuplicateBudgetStructure_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' The height is held at the minimum so only the width can change. A minimized window is
        ' left alone.
        If Me.Height <> Me.MinimumSize.Height Then Me.Height = MinimumSize.Height
    End Sub

    Private Sub frmDuplicateBudgetStructure_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Description: Initialises the user interface of the form.
        '   Checks that the class level Connection variable has been set.
        '   If not closes the form.
        '   The 'load window metrics' and 'initialise form' methods are called
        '   but the main form Data Load is deferred until required.

        If Not _IsInitialised Then
            ' Without initialisation Connection is not set, so the form closes before anything
            ' reads it.
            oAgora.Debug.Warning("Form has not been initialised")
            Me.Close()
            Exit Sub
        End If

        'load window metrics
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        InitialiseForm()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'Description: Click event procedure for Ok button
        'Validate the form.  If ok and the data has been processed successfully then save the window metrics 
        'and close the form.  If validation or data processing is not successful then do nothing and remain
        'on the form.

        'Save windows setup
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        If Not DataProcess() Then Exit Sub
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Description: Click event procedure for Cancel button
        'Close the form without processing or saving changes

        Me.Close()

    End Sub

    Private Sub InitialiseForm()
        'Description: Initialises the user interface
        oAgora.FormTranslate(Me)

        Try
            ' If the selected node is not a budget, the cast fails and the form closes.
            _SelectedBudget = CType(oConsole.GetSelectedNode.ConsoleTreeItemGet, TreeItemBudget).Item
        Catch
            oAgora.Debug.Warning("Selected item is not a budget item")
            Me.Close()
            Exit Sub
        End Try

        ' The default name is validated at once, so an existing "copy of" name is flagged before
        ' the user types.
        txtBudgetName.Text = oAgora.Translate("@COPY_OF%") & " " & _SelectedBudget.Name

        txtBudgetName.SelectAll()
        ValidateBudgetName()

        'Initialise error provider
        InitialiseErrorProvider()

    End Sub

    Private Sub InitialiseErrorProvider()
        'Description: Initialises the error provider object
        With ErrorProvider1
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtBudgetName, ErrorIconAlignment.MiddleRight)
            ' The negative padding places the icon inside the right edge of the text box.
            .SetIconPadding(txtBudgetName, -18)
        End With

    End Sub

    Private Sub txtBudgetName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBudgetName.Validating
        ValidateBudgetName()
    End Sub

    Private Sub ValidateForm()
        'Description: Apply validation to the entire form
        ValidateBudgetName()

    End Sub

    Private Sub ValidateBudgetName()
        'Description: Apply validation to single control:
        '               txtBudgetName - mandatory


        Dim myList As List(Of VbmBudgetItem)

        If txtBudgetName.Enabled Then
            ' An empty name keeps the mandatory error and skips the duplicate check.
            If Not oNeedle.FormValidation.ValidateMandatory(txtBudgetName, lblBudgetName.Text, ErrorProvider1) Then
                Exit Sub
            End If
        End If

        myList = Connection.Database.TableHandlers.Budget.FindListForManager
        For i As Integer = 0 To myList.Count - 1
            ' The comparison ignores case, so "Budget A" clashes with "BUDGET A". The first match
            ' leaves the error set and skips the clear below.
            If txtBudgetName.Text.ToUpper = myList(i).Name.ToUpper Then
                ErrorProvider1.SetError(txtBudgetName, oAgora.Translate("@EXISTS_NAM_AL%", "@BGT_BUDGET", txtBudgetName.Text))
                Exit Sub
            End If
        Next

        'Clear any previous error
        ErrorProvider1.SetError(txtBudgetName, "")
    End Sub

    Private Function DataProcess() As Boolean
        'Description: Process data
        Dim mySource As VbmBudgetItem

        ValidateForm()
        ' ValidateForm refreshes the error first, so the check sees the current text.
        If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, Me.ErrorProvider1, ProjectDisplayName, False, True) Then Return False
        Try
            'Start building the new object
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            ' Cloning leaves _SelectedBudget untouched, so its Guid can still be used to find the
            ' source permissions and groups.
            mySource = CType(_SelectedBudget.Clone, VbmBudgetItem)
            mySource.Name = txtBudgetName.Text

            'Reset the guid in preparation for adding as a new item
            mySource.Guid = Nothing

            'Reset the Display Index
            mySource.DisplayIndex = Connection.Database.TableHandlers.Budget.GetMaxDisplayIndex + 1

            'Add the budget to the database
            If Not Connection.Database.TableHandlers.Budget.Add(mySource) Then GoTo Fail

            ' By this point mySource.Guid must hold the new budget's Guid, because it becomes the
            ' parent of the copied permissions and groups.
            If Not Connection.Database.TableHandlers.BudgetUser.DuplicatePermissions(_SelectedBudget.Guid, mySource.Guid) Then GoTo Fail

            'prepare progress bars
            If chkIsDuplicateWorkbooks.Checked Then
                'Define labels
                StatusBarData = New GenericStatusBarData(oAgora.Translate("@BUDGRP_DUPING"))
                ' Items are added in display order: group label, workbook label, then the bar.
                myLabelGroup = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Label))
                myLabelBook = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Label))

                'Define bar
                myBarBook = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Bar))

                'Activate statusbar
                frmStatus = New GenericStatusBar
                frmStatus.AddStatusBarData(StatusBarData)
                Connection.GEM.Active.frmStatus = frmStatus
            End If

            'Duplicate the budget groups, groups and workbooks
            If Not BudgetGroupsAdd(_SelectedBudget.Guid, VbmBudgetGroupParentType.Budget, mySource.Guid) Then GoTo Fail

            ' Commits only after the whole tree has been copied. Every earlier GoTo Fail still
            ' rolls back.
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            'Ensure that the display is up to date otherwise exit with fail
            If Not Connection.EnsureDisplayIsUpToDate Then
                If chkIsDuplicateWorkbooks.Checked Then
                    frmStatus.Close()
                    StatusBarData = Nothing
                End If
                Return False
            End If

            'Set the form to be active so that the user sees the new item on the console
            Me.Activate()

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo Fail
        End Try

        ' frmStatus exists only when workbooks are included, so closing it uses the same check.
        If chkIsDuplicateWorkbooks.Checked Then
            frmStatus.Close()
            StatusBarData = Nothing
        End If
        Return True
Fail:
        ' Rolls back everything added since the transaction began. frmStatus is still Nothing if
        ' the failure came before the status bar was created, so closing it is wrapped in a Try.
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Try
            If chkIsDuplicateWorkbooks.Checked Then
                'Close form since this behaves differently in C# and VB
                frmStatus.Close()
                StatusBarData = Nothing
            End If
        Catch

        End Try


        Return False
    End Function

    ''' <summary>
    ''' Copies groups depth first. The top call passes Budget as the parent type and nested calls
    ''' pass Group. The type describes the new group's parent.
    ''' </summary>
    Private Function BudgetGroupsAdd(ByVal ParentGuidSource As String, ByVal ParentTypeSource As VbmBudgetGroupParentType, ByVal ParentGuidNew As String) As Boolean
        'Summary: Generates new groups based on already defined template(ParentGuidSource)
        'Parameters:    ParentGuidSource    - Guid of the original budget (used as template)
        '               ParentTypeSource    - budget or group
        '               ParentGuidNew       - targeted budget
        'Returns:       Success/ failure
        'Remarks:       Recursive method
        Dim myBudgetGroupListSource As List(Of String)
        Dim myBudgetGroupSource As VbmBudgetGroupItem = Nothing
        Dim myBudgetGroupNew As VbmBudgetGroupItem

        ' An empty list returns True, which ends the recursion at a leaf group.
        myBudgetGroupListSource = Connection.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(ParentGuidSource)
        For i As Integer = 0 To myBudgetGroupListSource.Count - 1

            ' Add the budget groups to the new budget
            myBudgetGroupSource = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(myBudgetGroupListSource(i))

            'Progress bar
            If chkIsDuplicateWorkbooks.Checked Then
                myLabelGroup.Text = myBudgetGroupSource.Name
                frmStatus.Show()
            End If

            myBudgetGroupNew = CType(myBudgetGroupSource.Clone, VbmBudgetGroupItem)
            myBudgetGroupNew.Guid = Nothing
            myBudgetGroupNew.ParentGuid = ParentGuidNew
            myBudgetGroupNew.ParentType = ParentTypeSource

            'Create new group
            If Not Connection.Database.TableHandlers.BudgetGroup.Add(myBudgetGroupNew) Then Return False

            If Not Connection.Database.TableHandlers.BudgetUser.DuplicatePermissions(myBudgetGroupSource.Guid, myBudgetGroupNew.Guid) Then Return False

            If chkIsDuplicateWorkbooks.Checked Then
                'Add the workbooks for this budget group
                If Not WorkbooksAdd(myBudgetGroupSource.Guid, myBudgetGroupNew.Guid) Then Return False
            End If

            'recursive call method for its own group
            If Not BudgetGroupsAdd(myBudgetGroupSource.Guid, VbmBudgetGroupParentType.Group, myBudgetGroupNew.Guid) Then Return False
        Next

        Return True
    End Function

    Private Function WorkbooksAdd(ByVal ParentGuidSource As String, ByVal ParentGuidNew As String) As Boolean
        'Summary: Generates workbooks based on already defined template(ParentGuidSource)
        'Parameters:    ParentGuidSource    - Guid of the original budget group (used as template)
        '               ParentGuidNew       - targeted budget group
        'Returns:       Success/ failure

        Dim myListSource As List(Of String)
        Dim myBudgetWorkbookSource As VbmBudgetFileItemHelperWorkbook = Nothing

        myListSource = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidArrayByParentGuid(ParentGuidSource)

        'prepare for workbooks
        If chkIsDuplicateWorkbooks.Checked Then
            ' The bar restarts for each group and counts only that group's workbooks. With 3
            ' workbooks it shows 1, 2 and 3 of 3.
            myBarBook.Maximum = myListSource.Count
            myBarBook.Value = 0
        End If
        For i As Integer = 0 To myListSource.Count - 1
            If Not PrepareWorkbook(myListSource(i), ParentGuidNew) Then Return False
        Next

        Return True

    End Function

    Private Function PrepareWorkbook(Guid As String, ParentGuidNew As String) As Boolean

        Dim myTemplate As VbmBudgetFileItemHelperWorkbook = Nothing
        Dim myTargetWorkbook As VbmBudgetFileItemHelperWorkbook
        Dim sDirectory As String
        Dim myWb As Excel.Workbook
        Dim i As Integer

        ' Returns False without a message when Excel is not ready.
        If Not oExcel.IsExcelReady Then Return False

        myTemplate = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Guid)

        'Duplicate the workbook
        myTargetWorkbook = CType(myTemplate.Clone, VbmBudgetFileItemHelperWorkbook)

        'progress bar
        If chkIsDuplicateWorkbooks.Checked Then
            myLabelBook.Text = myTemplate.File.Name
            myBarBook.Value += 1
            frmStatus.Show()
        End If

        'Assign new parent group and reset file guid ready for adding as a new workbook
        myTargetWorkbook.File.Guid = Nothing
        myTargetWorkbook.File.BudgetGroupGuid = ParentGuidNew

        'Since this is a workbook copy Generate a new DateTime as BgtFwWorkbook.Guid (inc mil-secs)
        myTargetWorkbook.Workbook.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
        For i = 0 To myTargetWorkbook.Workbook.Worksheets.Count - 1
            'Update worksheet GvbmBookGuid
            myTargetWorkbook.Workbook.Worksheets(i).WorkbookGuid = myTargetWorkbook.Workbook.Guid
        Next

        'Check if workbook is open
        If Not oExcel.EnsureWorkbookClosed(myTargetWorkbook.File.Name) Then
            GoTo Fail
        End If

        'Create temp file
        sDirectory = Path.GetTempPath & "Renverex\SYTAREL\" & myTargetWorkbook.File.Name

        'Write the workbook image to a temp file for uploading
        If Not oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(myTargetWorkbook.Workbook.FileImage), sDirectory) Then GoTo Fail

        'Open the new workbook so it can be modified
        If Not oExcel.WorkbookOpen(sDirectory, False) Then
            Try
                File.Delete(sDirectory)
            Catch ex As Exception
            End Try
            GoTo Fail
        End If

        'Update the workbook guid property
        oExcel.WorkbookPropertiesSetValue(myTargetWorkbook.File.Name, "GvbmBookGuid", myTargetWorkbook.Workbook.Guid)

        ' Excel workbooks are indexed by file name, which matches the temp file just opened.
        myWB = oExcel.Application.Workbooks(myTargetWorkbook.File.Name)

        IsDuplicateInProgress = True
        myWB.Save()
        ' Marking the workbook saved and closing with False means no save prompt appears.
        myWB.Saved = True
        myWB.Close(False)
        myWB = Nothing
        ' Clearing the reference and collecting lets the interop wrapper for the workbook be
        ' released.
        GC.Collect()
        IsDuplicateInProgress = False

        ' set up xceed compression api to image
        myTargetWorkbook.Workbook.FileImage = Xceed.Compression.QuickCompression.Compress(oNeedle.FileToByteArray(sDirectory))

        'Delete temporary file
        Try
            ' A failed delete is ignored, since the image has already been read back into
            ' FileImage.
            File.Delete(sDirectory)
        Catch ex As Exception
        End Try

        ' The workbook must be added before its permissions are copied, because they need the new
        ' File.Guid.
        If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Add(myTargetWorkbook, Nothing, False) Then Return False

        'Duplicate permissions
        If Not Connection.Database.TableHandlers.BudgetUser.DuplicatePermissions(myTemplate.File.Guid, myTargetWorkbook.File.Guid) Then Return False

        Return True

Fail:
        ' Only the Excel and temp-file steps reach this message. Database failures return False
        ' silently.
        SafeMessage(oAgora.Translate("@FILE_OPEN_ERR", myTargetWorkbook.File.Name), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)

        Return False

    End Function
End Class

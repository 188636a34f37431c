Imports Agora.Needle
Imports Agora.Generic

Public Class frmBalanceMethodManager

    'Fields
    Private _IsInitialised As Boolean
    Private Connection As TreeItemConnection
    Private _WindowMetrics As WindowMetricDetail


    ''' <summary>
    ''' Captured once at initialisation and used only to mark the current row. It is not updated
    ''' after a change.
    ''' </summary>
    Private _BalanceMethodIndex As Integer
    ''' <summary>
    ''' Setting a column width raises ColumnWidthChanged again, and this flag stops that from
    ''' recursing.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean

    ''' <summary>
    ''' The dialog for the balance method of Connection's ledger.
    ''' </summary>
    Public Sub New(ByVal Connection As TreeItemConnection)
        InitializeComponent()
        Me.Connection = Connection
        _WindowMetrics = New WindowMetricDetail("SYTAREL", "wmBalanceMethod" & Connection.AlchemyConnectionIndex.ToString)
        InitialiseFormData()
    End Sub

#Region " Business Logic "


#End Region


#Region " Menu, Statusbar, Toolbar & Help Events "

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click

        oAgora.HelpDisplay("SYTAREL:BalanceMethod")

    End Sub

#End Region

#Region " Initialisation "

    ''' <summary>
    ''' Must run before the form is shown, or Shown skips loading metrics.
    ''' </summary>
    Private Sub InitialiseFormData()

        'This sub will set up the initial values on the form

        'Set labels
        lblInstruction.Text = oAgora.Translate("@BAL_INST")

        'Set reference variables
        _BalanceMethodIndex = Connection.FentenoConfiguration.PostTransferMethodCurrentIndex

        'Set flags
        _IsInitialised = True

    End Sub

#End Region

#Region " List User Interface "

    ''' <summary>
    ''' Only allowed methods are listed. If the current method is not allowed, no row is marked or
    ''' selected.
    ''' </summary>
    Private Sub SynchroniseList()

        'Declare variables
        Dim itmX As ListViewItem = Nothing

        'Clear list
        lvBalanceMethods.Items.Clear()

        'Process all methods
        For I As Integer = 0 To Connection.FentenoConfiguration.PostTransferMethods.Count - 1

            'Is this an allowed method
            If Connection.FentenoConfiguration.PostTransferMethods(I).IsAllowed Then

                'Add method to list
                itmX = lvBalanceMethods.Items.Add(Connection.FentenoConfiguration.ConvertFentenoConfigurationPostTransferMethodToString(Connection.FentenoConfiguration.PostTransferMethods(I)))

                'Is this the current method
                If I = _BalanceMethodIndex Then

                    'Set image
                    itmX.ImageIndex = 0

                    'Select list item
                    itmX.Selected = True

                    'Set current tooltip
                    itmX.ToolTipText = oAgora.Translate("@BAL_METHOD_CUR")

                Else

                    'Remove image
                    itmX.ImageIndex = -1

                End If

                'Set tag
                itmX.Tag = I

            End If

        Next I

    End Sub

    ''' <summary>
    ''' Window metrics load only after InitialiseFormData has run. Otherwise a warning is logged.
    ''' </summary>
    Private Sub frmBalanceMethodManager_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        'Exit if not initialised
        If _IsInitialised = False Then

            'Report error
            oAgora.Debug.Warning("Form has not been initialised")

        Else

            'Set window metrics
            oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

        End If

    End Sub

#End Region

#Region " Apllication "

    ''' <summary>
    ''' Metrics are saved before the work because a successful apply closes this form.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApply.Click

        'Get window metrics
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        'Do work
        Select Case DataProcess()

            ' The user declined the prompt before any transaction began.
            Case Windows.Forms.DialogResult.Cancel
                Exit Sub

            ' The rollback has already happened inside DataProcess.
            Case Windows.Forms.DialogResult.No
                SafeMessage(oAgora.Translate("@OPERATION_FAIL"), , MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub

            ' On success, all form controllers are closed and the connection reset before this
            ' form closes.
            Case Windows.Forms.DialogResult.Yes
                SafeMessage(oAgora.Translate("@BGT_FINISHED"), , MessageBoxButtons.OK, MessageBoxIcon.Information)
                Connection.FormControllers.CloseAll(Nothing)
                Connection.Reset()
                Me.Close()

        End Select

    End Sub

#End Region

#Region " Close "

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click

        'Get window metrics
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        'Close form
        Me.Close()

    End Sub


#End Region

#Region " Form Events "

    ''' <summary>
    ''' Fits the single column to the list width minus 20. For example, 279 becomes 259.
    ''' </summary>
    Private Sub ColumnResize()

        'Guard
        If _IsIgnoreEvents Then Exit Sub

        'Update flag
        _IsIgnoreEvents = True

        ''Set balance method width
        lvBalanceMethods.Columns(0).Width = lvBalanceMethods.Width - 20

        'Update flag
        _IsIgnoreEvents = False

    End Sub

    Private Sub lvBalanceMethods_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvBalanceMethods.ColumnWidthChanged

        'Resize
        ColumnResize()

    End Sub

    ''' <summary>
    ''' Any exception from the apply path is discarded here, so a double click never raises an
    ''' error.
    ''' </summary>
    Private Sub lvBalanceMethods_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvBalanceMethods.DoubleClick

        Try

            'Start edit
            cmdApply_Click(Nothing, Nothing)

        Catch

        End Try

    End Sub


    Private Sub lvBalanceMethods_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles lvBalanceMethods.Resize

        'Resize
        ColumnResize()

    End Sub


    ''' <summary>
    ''' Also fires when the selection is cleared. In that case the effect text is left as it was.
    ''' </summary>
    Private Sub lvBalanceMethods_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvBalanceMethods.SelectedIndexChanged

        Try

            'Declare variables
            Dim EffectMessage As String = ""
            Dim MethodList As ListView = CType(sender, ListView)

            'Check for selection
            If MethodList.SelectedItems.Count = 0 Then Exit Sub

            'Get new method index number
            Dim BalanceMethodIndex As Integer = CType(MethodList.SelectedItems(0).Tag, Integer)

            'Is this a different balance method
            If Connection.FentenoConfiguration.PostTransferMethodCurrentIndex <> BalanceMethodIndex Then

                'Get balance method information
                Dim OldMethod As FentenoConfigurationPostTransferMethod = Connection.FentenoConfiguration.PostTransferMethods(Connection.FentenoConfiguration.PostTransferMethodCurrentIndex)
                Dim NewMethod As FentenoConfigurationPostTransferMethod = Connection.FentenoConfiguration.PostTransferMethods(BalanceMethodIndex)

                'Are these different?
                If OldMethod.Style <> NewMethod.Style Then

                    'Build message
                    EffectMessage = oAgora.Translate("@DAWA_ALLDATDEL")

                Else

                    'Build effect details
                    Select Case NewMethod.Style
                        Case FentenoConfigurationPostTransferMethodStyle.SytarelControlled

                            'Get message
                            EffectMessage = Connection.GEM.Generic.BalanceMethodChangeEffectMessageGet(OldMethod, NewMethod)

                        Case FentenoConfigurationPostTransferMethodStyle.FentenoControlled

                            'Get message
                            EffectMessage = Connection.GEM.Fenteno.BalanceMethodChangeEffectMessageGet(OldMethod, NewMethod)

                    End Select

                End If

            End If

            'Show effect
            SynchroniseEffectMessage(EffectMessage)

        Catch ex As Exception

            'Report error
            oAgora.Debug.Warning(ex.Message)

        End Try

    End Sub

#End Region

#Region " Effect "

    Private Sub SynchroniseEffectMessage(ByVal Message As String)

        ' In Visual Basic, a Nothing string also equals "", so both show the black no-effect text.
        If Message = "" Then

            'Set effect
            lblEffectMessage.Text = oAgora.Translate("@EFFECT_NO")

            'Set effect color
            lblEffectMessage.ForeColor = Color.Black

        Else

            'Set effect
            lblEffectMessage.Text = Message

            'Set effect color
            lblEffectMessage.ForeColor = Color.Red

        End If

    End Sub

#End Region

#Region " Data Process "

    ''' <summary>
    ''' Returns Yes after commit, No after rollback, Cancel when the user declines, None with no
    ''' selection, and -1 when the selected method is already current.
    ''' </summary>
    Private Function DataProcess() As DialogResult

        Try

            'Check for selection
            If lvBalanceMethods.SelectedItems.Count = 0 Then Return Windows.Forms.DialogResult.None

            'Get new method index number
            Dim BalanceMethodIndex As Integer = CType(lvBalanceMethods.SelectedItems(0).Tag, Integer)

            'Is this the current balance method
            If Connection.FentenoConfiguration.PostTransferMethodCurrentIndex = BalanceMethodIndex Then Return CType(-1, DialogResult)

            'Get balance method information
            Dim OldMethod As FentenoConfigurationPostTransferMethod = Connection.FentenoConfiguration.PostTransferMethods(Connection.FentenoConfiguration.PostTransferMethodCurrentIndex)
            ' The tag holds the position in the full PostTransferMethods list, not the list view
            ' row. Disallowed methods are skipped in the view, so the two can differ.
            Dim NewMethod As FentenoConfigurationPostTransferMethod = Connection.FentenoConfiguration.PostTransferMethods(BalanceMethodIndex)

            '------------------------------------------------------------------
            ' User Interface
            '------------------------------------------------------------------

            'Build effect details
            Dim Confirmation As New System.Text.StringBuilder
            Confirmation.Append(oAgora.Translate("@EFFECT_PROCEED") & vbNewLine)
            ' Reuses the preview text set by the selection handler, so the confirmation shows what
            ' the label last showed.
            Confirmation.Append(lblEffectMessage.Text & vbNewLine)
            Confirmation.Append(oAgora.Translate("@CONTINUE_RUSUR"))

            'Ask to proceed
            If SafeMessage(Confirmation.ToString, , MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Return Windows.Forms.DialogResult.Cancel

            '------------------------------------------------------------------
            ' Database Processes
            '------------------------------------------------------------------

            'Begin Transaction
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            'Are old and new method the same?
            If OldMethod.Style <> NewMethod.Style Then

                '-------------------------------------------------------------------------------
                ' Switching between SYTAREL controlled and Fenteno controlled balance methods
                '-------------------------------------------------------------------------------

                'Process method here
                Select Case OldMethod.Style

                    ' When the styles differ, the handler for the old style clears the data. The
                    ' new style's change work is not run in this branch.
                    Case FentenoConfigurationPostTransferMethodStyle.SytarelControlled

                        'Delete all transactions
                        If Connection.GEM.Generic.DeleteAllTransactions = False Then GoTo Abort

                    Case FentenoConfigurationPostTransferMethodStyle.FentenoControlled

                        'Delete all transactions and reset all budgets
                        If Connection.GEM.Fenteno.DeleteAllTransactions = False Then GoTo Abort

                End Select

            Else

                '-------------------------------------------------------------------------------
                ' New method is different, therefor many items change
                '-------------------------------------------------------------------------------

                'Update flag
                Dim ApplyAdjustmentGroupsToAllBudgets As Boolean = False

                'Process method here
                Select Case NewMethod.Style

                    Case FentenoConfigurationPostTransferMethodStyle.SytarelControlled

                        'Carry out change
                        If Connection.GEM.Generic.BalanceMethodChangeDoWork(OldMethod, NewMethod, ApplyAdjustmentGroupsToAllBudgets) = False Then GoTo Abort

                    Case FentenoConfigurationPostTransferMethodStyle.FentenoControlled

                        'Carry out change
                        If Connection.GEM.Fenteno.BalanceMethodChangeDoWork(OldMethod, NewMethod, ApplyAdjustmentGroupsToAllBudgets) = False Then GoTo Abort

                End Select

                'Apply adjustment groups
                If ApplyAdjustmentGroupsToAllBudgets Then

                    'Convert adjustment groups to non adjustment groups
                    If Connection.Database.TableHandlers.BudgetGroup.ConvertAdjustmentGroupsToNonAdjustmentGroups = False Then GoTo Abort

                End If

            End If

            'Get transfer method index setting
            Dim SystemItem As New VbmSystemItem
            ' The stored value is the index into PostTransferMethods as text, for example "2" for
            ' the third method.
            SystemItem.Name = "ConfigPostTransferMethodIndex"
            SystemItem.Value = BalanceMethodIndex.ToString

            'Write setting
            If Connection.Database.TableHandlers.System.WriteSafe(SystemItem) = False Then GoTo Abort

            'Write synch. record
            Connection.WriteSynchronisationRecord()

            'Commit Transaction
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            'Record new text
            Connection.FentenoConfiguration.PostTransferMethodCurrentIndex = BalanceMethodIndex

            'Return
            Return Windows.Forms.DialogResult.Yes

        Catch ex As Exception

            'Report error
            oAgora.Debug.Warning(ex.Message)
            ' Jumping out of the Catch ends the exception after it is logged, so callers see only
            ' a No result.
            GoTo Abort

        End Try

        ' Keeps normal flow from falling into the rollback label. Every path in the Try already
        ' returns or jumps to Abort.
        Exit Function

' Every failure path lands here: a False from a step, or an exception caught below. All
' uncommitted changes are rolled back and No is returned, so the caller shows the failure message.
Abort:

        'Rollback database changes
        oAgora.Fenteno.ConnectionRollback(Connection.Object)

        'Return error
        Return Windows.Forms.DialogResult.No

    End Function

#End Region

End Class

Imports Agora.Needle

''' <summary>
''' The value lookups of the grid view: each asks for one value in frmLookup (a LookupControl
''' holding the style's controls) and hands it back when the user confirms with OK.
''' </summary>
Partial Public Class GridView

    ''' <summary>
    ''' Shows frmLookup with an instruction line and the given controls below it; True when OK was
    ''' accepted (frm_ProcessData checks the input first).
    ''' </summary>
    Private Function LookupShow(ByVal Style As LookupStyle, ByVal Title As String, ByVal Instruction As String, ByVal ParamArray Inputs() As Control) As Boolean
        ' The style is kept in the class field as well as being passed on, so other members of the
        ' class can read it while the dialog is open.
        _LookupStyle = Style
        ' The saved window size and position are keyed by the style name and the connection index.
        ' For example, InputText on connection 2 gives "wmGridViewLookupInputText2", so each style
        ' on each connection remembers its own layout.
        LookupWindowMetrics = New WindowMetricDetail("SYTAREL", "wmGridViewLookup" & Style.ToString & Connection.AlchemyConnectionIndex.ToString)
        frmLookup = New LookupControl
        Try
            frmLookup.Text = Title
            frmLookup.Label1.Text = Instruction
            lblInstruction = frmLookup.Label1
            ' The inputs are stacked from the top of Panel1, each at full panel width. Each input
            ' starts 4 pixels below the one before it. For example, inputs 20 and 17 high sit at
            ' tops 0 and 24.
            Dim Top As Integer = 0
            For Each Input As Control In Inputs
                Input.Left = 0
                Input.Top = Top
                Input.Width = frmLookup.Panel1.Width
                Input.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                ' For list and multiline styles the input fills the panel height left below its
                ' top and is anchored at the bottom too. The shown callers pass a single control
                ' for these styles, so that control fills the whole panel.
                If Style = LookupStyle.ListViewWithInstruction OrElse Style = LookupStyle.TextBoxMultiline Then
                    Input.Height = frmLookup.Panel1.Height - Top
                    Input.Anchor = Input.Anchor Or AnchorStyles.Bottom
                End If
                frmLookup.Panel1.Controls.Add(Input)
                Top += Input.Height + 4
            Next
            ' The saved metrics are applied after the controls are added and anchored, so the
            ' restored window size stretches them with it.
            SytarelMain.oNeedle.WindowMetrics.LoadToForm(frmLookup, LookupWindowMetrics)
            frmLookup.ShowDialog()
            ' The outcome comes from IsResultValid, not from ShowDialog's return value. The
            ' Finally block still disposes the dialog and clears frmLookup if anything inside
            ' throws.
            Return frmLookup.IsResultValid
        Finally
            frmLookup.Dispose()
            frmLookup = Nothing
        End Try
    End Function

    Private Function LookupTextBoxMultiline(ByVal CurrentValue As String, ByRef CellValue As String) As Boolean
        txtLookup = New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Text = CurrentValue}
        ' CellValue is written only after OK, so on cancel the caller's variable keeps the value
        ' it had.
        If Not LookupShow(LookupStyle.TextBoxMultiline, SytarelMain.oAgora.Translate("@BGT_COMMENTS"), "", txtLookup) Then Return False
        CellValue = txtLookup.Text
        Return True
    End Function

    Private Function LookupDate(ByVal CurrentValue As Date, ByRef CellValue As Date) As Boolean
        dtpLookup = New ucDateTimePicker
        dtpLookup.Value = CurrentValue
        chkShowTime = New CheckBox With {.Text = SytarelMain.oAgora.Translate("@SHOW_TIME")}
        ' The check box is stacked 4 pixels below the picker, but only the picker's Value is
        ' returned.
        If Not LookupShow(LookupStyle.DateTimePicker, SytarelMain.oAgora.Translate("@BGT_DUEDATE"), "", dtpLookup, chkShowTime) Then Return False
        CellValue = dtpLookup.Value
        Return True
    End Function

    ''' <summary>
    ''' The workbooks have several profiles: the user picks the profile whose workbooks change.
    ''' CellValue is the chosen profile's guid.
    ''' </summary>
    Private Function LookupProfile(ByVal Profiles As SortedList(Of String, VbmProfileItem), ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook), ByRef CellValue As String) As Boolean
        lvLookup = New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
        lvLookup.Columns.Add(SytarelMain.oAgora.Translate("@PROFILE"), 250)
        ' Rows follow the SortedList's key order. Each row's Tag carries the profile guid so it
        ' can be read back without a name lookup.
        For Each Profile As VbmProfileItem In Profiles.Values
            lvLookup.Items.Add(New ListViewItem(Profile.Name) With {.Tag = Profile.Guid})
        Next
        If Not LookupShow(LookupStyle.ListViewWithInstruction, SytarelMain.oAgora.Translate("@PROFILE"), SytarelMain.oAgora.Translate("@PROFILE_MULTIPLE"), lvLookup) Then Return False
        ' This reads the first selected row, so a row must be selected whenever OK is accepted.
        CellValue = CStr(lvLookup.SelectedItems(0).Tag)
        Return True
    End Function

    ''' <summary>
    ''' The user picks the field's value from its list of allowed values.
    ''' </summary>
    Private Function LookupUserDefinedFieldValue(ByVal Values As List(Of String), ByVal Udf As VbmUserDefinedField, ByVal CurrentValue As String, ByRef CellValue As String) As Boolean
        lvLookup = New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
        lvLookup.Columns.Add(Udf.UdfName, 250)
        For Each Value As String In Values
            ' The entry equal to CurrentValue starts selected. If nothing matches, no row is
            ' selected when the dialog opens.
            lvLookup.Items.Add(Value).Selected = (Value = CurrentValue)
        Next
        If Not LookupShow(LookupStyle.ListViewWithInstruction, Udf.UdfName, SytarelMain.oAgora.Translate("@ENTER_VAL_FOR", Udf.UdfName), lvLookup) Then Return False
        CellValue = lvLookup.SelectedItems(0).Text
        Return True
    End Function

    Private Function LookupInputText(ByVal Title As String, ByVal Instruction As String, ByVal CurrentValue As String, ByRef CellValue As String) As Boolean
        ' The text, numeric and date lookups differ only in the style passed, which also selects
        ' the saved window layout.
        Return LookupInput(LookupStyle.InputText, Title, Instruction, CurrentValue, CellValue)
    End Function

    Private Function LookupInputNumeric(ByVal Title As String, ByVal Instruction As String, ByVal CurrentValue As String, ByRef CellValue As String) As Boolean
        Return LookupInput(LookupStyle.InputNumeric, Title, Instruction, CurrentValue, CellValue)
    End Function

    ''' <summary>
    ''' The date can be typed or picked; the picker writes its date into the text box.
    ''' </summary>
    Private Function LookupInputDateTime(ByVal Title As String, ByVal Instruction As String, ByVal CurrentValue As String, ByRef CellValue As String) As Boolean
        ' The system picker goes below the text box. Only the text box's Text is returned, so the
        ' date comes back as a string.
        dtpLookupSystem = New System.Windows.Forms.DateTimePicker
        Return LookupInput(LookupStyle.InputDateTime, Title, Instruction, CurrentValue, CellValue, dtpLookupSystem)
    End Function

    Private Function LookupInput(ByVal Style As LookupStyle, ByVal Title As String, ByVal Instruction As String, ByVal CurrentValue As String, ByRef CellValue As String, ByVal ParamArray More() As Control) As Boolean
        ' The text box is always the first input, at top 0, and any extra controls follow in the
        ' order given. With no extras, More is an empty array and only the text box is shown.
        txtLookup = New TextBox With {.Text = CurrentValue}
        Dim Inputs As New List(Of Control) From {txtLookup}
        Inputs.AddRange(More)
        If Not LookupShow(Style, Title, Instruction, Inputs.ToArray) Then Return False
        CellValue = txtLookup.Text
        Return True
    End Function

End Class

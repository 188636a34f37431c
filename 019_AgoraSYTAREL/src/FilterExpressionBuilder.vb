' Edits one node of a filter expression tree in a dialog: either a leaf filter (field style,
' operator, value and prompt flag) or a logical node that joins a left and a right sub-expression.
' The constructor keeps the caller's expression and works on a clone. The combo, text and date
' handlers write into that clone, and Synchronise rebuilds the visible panel and the full RTF
' preview from it. Each side of a logical node is edited in a nested builder that shares the
' connection index and the copy buffer, so Copy in one builder can be pasted in another.
' IsInitialising stops the change handlers from writing back while the code fills or reselects
' controls, and Result hands back the clone only after OK passes validation.
Imports Agora.Needle
Imports Agora.Needle.IconManager

Public Class FilterExpressionBuilder
    ''' <summary>
    ''' Index into SytarelMain.ConnectionData, read on every Connection access and passed on to nested
    ''' builders.
    ''' </summary>
    ''' <summary>
    ''' Edits a copy of Expression; FilterCopy is what Copy left for Paste in another builder.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Expression As FilterExpression, ByVal FilterCopy As FilterExpression)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
        EditItemOriginal = Expression
        ' Edits go to a clone, so closing without OK leaves the caller's expression untouched;
        ' Result then returns EditItemOriginal.
        EditItem = CType(Expression.Clone, FilterExpression)
        ' The buffer is kept by reference here; Paste clones it before use, so pasting never
        ' shares the buffer object with EditItem.
        Me.FilterCopy = FilterCopy
    End Sub

    Dim _ConnectionIndex As Integer
    Private EditItemOriginal As FilterExpression
    Private EditItem As FilterExpression
    ''' <summary>
    ''' While True, the SelectedIndexChanged handlers and SynchroniseSplitters return at once, so
    ''' filling or reselecting controls from code does not write back into EditItem.
    ''' </summary>
    Private IsInitialising As Boolean
    ''' <summary>
    ''' Set only by a successful OK; Result uses it to choose between the edited clone and the
    ''' original.
    ''' </summary>
    Private IsProcessed As Boolean
    ''' <summary>
    ''' Public so a parent builder can read it back after a nested builder closes, carrying a Copy
    ''' made there up the chain.
    ''' </summary>
    Public FilterCopy As FilterExpression 'Copy between instances of Expression Builder

    Private _WindowMetrics As WindowMetricDetail
    Private ErrorProvider As System.Windows.Forms.ErrorProvider

    ''' <summary>
    ''' Looked up by index on every access instead of being cached, so each read uses the current
    ''' entry in SytarelMain.ConnectionData.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' The combos are filled while IsInitialising is True so their handlers do nothing yet.
    ''' Synchronise comes after them because it selects items by index and reads
    ''' cboFilterStyle.SelectedItem. SynchroniseSplitters comes after the flag is cleared, because
    ''' it exits while the flag is set.
    ''' </summary>
    Private Sub InitialiseForm()
        SytarelMain.oAgora.FormTranslate(Me)
        cmdAction.Text = SytarelMain.oAgora.Translate("@ACTION_APPLY &A")
        IsInitialising = True
        IsProcessed = False
        ' Starts from the minimum size; LoadToForm may then apply the stored window metrics on
        ' top.
        Me.Size = Me.MinimumSize
        InitialiseComboExpressionStyle()
        InitialiseComboFilterStyle()
        InitialiseComboLogicalOperator()
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        InitialisePopupAction()
        InitialiseErrorProvider()
        IsInitialising = False
        Synchronise()
        SynchroniseSplitters()
    End Sub

    ''' <summary>
    ''' Items are added in enum order. Synchronise selects by SelectedIndex = EditItem.Style.Value,
    ''' so item positions must match the enum values, starting at 0.
    ''' </summary>
    Private Sub InitialiseComboExpressionStyle()
        With cboExpressionStyle
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .DisplayMember = "Text"
            Dim _Style As New FilterExpressionStyle
            For Each i As Integer In [Enum].GetValues(GetType(FilterExpressionStyleValue))
                _Style.Value = i
                Dim _Expression As New ComboBoxItem(_Style.DisplayText)
                _Expression.Tag = _Style
                .Items.Add(_Expression)
            Next
            .SelectedIndex = 0
        End With
    End Sub

    Private Sub InitialiseComboFilterStyle()
        With cboFilterStyle
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            ' Fetched once before the loop; each entry becomes its own combo item further down.
            Dim _UserDefinedFields As List(Of VbmUserDefinedField) = Connection.Database.TableHandlers.UserDefinedFields.FindList()

            .DisplayMember = "Text"
            Dim _Style As New FilterExpressionFilterStyle
            For Each i As Integer In [Enum].GetValues(GetType(FilterExpressionFilterStyleValue))
                _Style.Value = i
                ' One item per user-defined field, with the field name in AdditionalValue. For
                ' example, fields A and B give "User Defined Field - A" and "User Defined Field -
                ' B", both with the UserDefinedField value.
                If _Style.Value = FilterExpressionFilterStyleValue.UserDefinedField Then
                    For _FieldIndex As Integer = 0 To _UserDefinedFields.Count - 1
                        _Style.AdditionalValue = _UserDefinedFields(_FieldIndex).UdfName
                        Dim _Expression As New ComboBoxItem("User Defined Field - " & _Style.AdditionalValue)
                        _Expression.Tag = _Style
                        .Items.Add(_Expression)
                    Next
                ElseIf _Style(Connection) Then
                    Dim _Expression As New ComboBoxItem(_Style.DisplayText(Connection))
                    _Expression.Tag = _Style
                    .Items.Add(_Expression)
                End If
            Next

            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the operator list for the data type of EditItem's current filter style; the
    ''' argument only decides which item ends up selected. _Index counts the items actually
    ''' appended, so the selection is a position in the filtered list. For example, if the wanted
    ''' operator is the third one appended, _Index is 3 and SelectedIndex becomes 2.
    ''' </summary>
    Private Sub SynchroniseComboFilterOperator(ByVal SelectedValue As FilterExpressionFilterStyleDataType)
        Dim _Selected As Boolean
        Dim _Index As Integer
        With cboFilterOperator
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .DisplayMember = "Text"
            Dim _Operator As New FilterExpressionFilterOperator
            For Each i As Integer In [Enum].GetValues(GetType(FilterExpressionFilterOperatorValue))
                Dim _Append As Boolean
                _Operator.Value = i
                Select Case EditItem.ExpressionFilter.Style.DataType
                    ' For strings, every operator except OnDate is offered.
                    Case FilterExpressionFilterStyleDataType.String
                        '----------------------------------------------------
                        _Append = (_Operator.Value <> FilterExpressionFilterOperatorValue.OnDate)
                        '----------------------------------------------------
                    Case FilterExpressionFilterStyleDataType.Boolean
                        '----------------------------------------------------
                        _Append = _
                        (_Operator.Value = FilterExpressionFilterOperatorValue.Equals) Or (_Operator.Value = FilterExpressionFilterOperatorValue.NotEqualTo)
                        '----------------------------------------------------
                    Case FilterExpressionFilterStyleDataType.DateTime
                        '----------------------------------------------------
                        Select Case _Operator.Value
                            ' Dates cannot use the text operators Contains and Like.
                            Case FilterExpressionFilterOperatorValue.Contains, FilterExpressionFilterOperatorValue.Like
                                _Append = False
                            Case FilterExpressionFilterOperatorValue.Equals, FilterExpressionFilterOperatorValue.NotEqualTo, _
                            FilterExpressionFilterOperatorValue.GreaterThan, FilterExpressionFilterOperatorValue.LessThan, _
                            FilterExpressionFilterOperatorValue.GreaterThanOrEqual, FilterExpressionFilterOperatorValue.LessThanOrEqual, _
                            FilterExpressionFilterOperatorValue.OnDate
                                _Append = True
                            ' An operator value not named above is logged and left out, so a new
                            ' operator must get a case here before it can appear for dates.
                            Case Else
                                SytarelMain.oAgora.Debug.Warning("Unhandled filter operator value (Date)", _Operator.Value.ToString())
                                _Append = False
                        End Select
                        '----------------------------------------------------
                End Select
                If _Append Then
                    Dim _Expression As New ComboBoxItem(_Operator.DisplayText)
                    _Expression.Tag = _Operator
                    .Items.Add(_Expression)
                    _Index += 1
                    If SelectedValue = _Operator.Value Then
                        .SelectedIndex = _Index - 1
                        _Selected = True
                    End If
                End If
            Next
        End With
        ' Falls back to the first item when the wanted operator was filtered out, for example
        ' Contains after the style changes to a date field.
        If Not _Selected Then cboFilterOperator.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Filled in enum order, because Synchronise selects the logical operator by SelectedIndex =
    ''' Operator.Value.
    ''' </summary>
    Private Sub InitialiseComboLogicalOperator()
        With cboLogicalOperator
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .DisplayMember = "Text"
            Dim _Operator As New FilterExpressionLogicalOperator
            For Each i As Integer In [Enum].GetValues(GetType(FilterExpressionLogicalOperatorValue))
                _Operator.Value = i
                Dim _Expression As New ComboBoxItem(_Operator.DisplayText)
                _Expression.Tag = _Operator
                .Items.Add(_Expression)
            Next
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the visible controls from EditItem and is called after every structural change
    ''' (style switch, paste, rotate, insert, delete, swap, nested edit). For a filter node it
    ''' selects the style, rebuilds the operator list, and chooses the date picker or the text box
    ''' by data type. For a logical node it renders both sides as RTF.
    ''' </summary>
    Private Sub Synchronise()
        Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Filters", IconStyle.Small)
        Text = SytarelMain.oAgora.Translate("@EXPR_BUILDER")
        ' If the index changes, cboExpressionStyle_SelectedIndexChanged writes the same value back
        ' and calls Synchronise again. On that second pass the index is already equal, so no
        ' further event fires.
        cboExpressionStyle.SelectedIndex = EditItem.Style.Value
        Select Case EditItem.Style.Value
            Case FilterExpressionStyleValue.Filter
                cboFilterStyle.ForeColor = System.Drawing.Color.Blue
                '----------------------------------------------------
                cboFilterOperator.ForeColor = System.Drawing.Color.OrangeRed
                cboFilterOperator.Font = New Font(cboFilterOperator.Font, FontStyle.Bold)
                '----------------------------------------------------
                txtFilterValue.ForeColor = System.Drawing.Color.Green
                dtpFilterValue.ForeColor = System.Drawing.Color.Green
                '----------------------------------------------------
                pnlFilter.Visible = True
                pnlLogical.Visible = False
                ' Reselecting the style can fire cboFilterStyle_SelectedIndexChanged, which stores
                ' the selected style and re-enters Synchronise. The repeat stops once the
                ' selection already matches.
                SynchroniseComboBoxFilterStyle()
                '----------------------------------------------------
                IsInitialising = True
                SynchroniseComboFilterOperator(EditItem.ExpressionFilter.Operator.Value)
                IsInitialising = False
                '----------------------------------------------------
                Select Case EditItem.ExpressionFilter.Style.DataType
                    Case FilterExpressionFilterStyleDataType.DateTime
                        dtpFilterValue.Visible = True
                        txtFilterValue.Visible = False
                        ' The stored value goes straight into the picker. When the style changes,
                        ' EnsureFilterValueIsValid has already replaced a value that would not
                        ' convert to a date.
                        dtpFilterValue.Value = EditItem.ExpressionFilter.Value
                        dtpFilterValue.ShowTime = (EditItem.ExpressionFilter.Operator.Value <> FilterExpressionFilterOperatorValue.OnDate)
                    Case Else
                        'Make sure that the expression is updated
                        If dtpFilterValue.Visible Then EditItem.ExpressionFilter.Value = txtFilterValue.Text
                        dtpFilterValue.Visible = False
                        txtFilterValue.Visible = True
                        ' Setting Text fires txtFilterValue_TextChanged, which has no
                        ' IsInitialising guard; it writes the value back and refreshes the
                        ' preview.
                        txtFilterValue.Text = EditItem.ExpressionFilter.Value
                End Select
                chkIsPrompt.Visible = True
                chkIsPrompt.Checked = EditItem.ExpressionFilter.IsPromptUser
            Case FilterExpressionStyleValue.Logical
                cboLogicalOperator.ForeColor = System.Drawing.Color.OrangeRed
                cboLogicalOperator.Font = New Font(cboLogicalOperator.Font, FontStyle.Bold)
                '----------------------------------------------------
                pnlFilter.Visible = False
                pnlLogical.Visible = True
                rtfLogicalExpressionLeft.Rtf = EditItem.ExpressionLogical.ExpressionLeft.DisplayTextRtf(New FilterExpressionColours(System.Drawing.Color.Blue))
                '----------------------------------------------------
                cboLogicalOperator.SelectedIndex = EditItem.ExpressionLogical.Operator.Value
                '----------------------------------------------------
                rtfLogicalExpressionRight.Rtf = EditItem.ExpressionLogical.ExpressionRight.DisplayTextRtf(New FilterExpressionColours(System.Drawing.Color.Green))
                chkIsPrompt.Visible = False
                ' Clearing the box fires chkIsPrompt_CheckedChanged, which stores False in
                ' EditItem.ExpressionFilter.IsPromptUser even while a logical node is shown.
                chkIsPrompt.Checked = False
                '----------------------------------------------------
        End Select
        ' The preview is redrawn last, after every control above has been updated.
        SynchroniseExpressionFull()
    End Sub

    ''' <summary>
    ''' Selects the combo item that matches EditItem's filter style. Several user-defined-field
    ''' items share one Value, so for those the field name in AdditionalValue must also match. When
    ''' nothing matches, the current selection stays.
    ''' </summary>
    Private Sub SynchroniseComboBoxFilterStyle()
        Dim _Filter As New FilterExpressionFilterStyle
        Dim _SystemDataType As FilterExpressionFilterStyleValue = EditItem.ExpressionFilter.Style.Value
        Dim _EditStyle As FilterExpressionFilterStyle = EditItem.ExpressionFilter.Style

        For i As Integer = 0 To cboFilterStyle.Items.Count - 1
            _Filter = DirectCast(DirectCast(cboFilterStyle.Items(i), ComboBoxItem).Tag, FilterExpressionFilterStyle)
            If _Filter.Value = _EditStyle.Value Then
                If _Filter.Value = FilterExpressionFilterStyleValue.UserDefinedField Then
                    If _Filter.AdditionalValue = _EditStyle.AdditionalValue Then
                        cboFilterStyle.SelectedIndex = i : Exit Sub
                    End If
                Else
                    cboFilterStyle.SelectedIndex = i : Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Renders the whole expression into rtbExpression. It reads cboFilterStyle.SelectedItem, so it
    ''' depends on InitialiseComboFilterStyle having selected an item.
    ''' </summary>
    Private Sub SynchroniseExpressionFull()
        Dim _Filter As FilterExpressionFilterStyle = DirectCast(DirectCast(cboFilterStyle.SelectedItem, ComboBoxItem).Tag, FilterExpressionFilterStyle)
        ' Only user-defined-field styles are copied from the combo, because their field name lives
        ' in the item's AdditionalValue and must follow the selected item.
        If _Filter.Value = FilterExpressionFilterStyleValue.UserDefinedField Then
            EditItem.ExpressionFilter.Style = _Filter
        End If
        rtbExpression.Rtf = EditItem.DisplayTextRtf(New FilterExpressionColours)
    End Sub

    Private Sub cboExpressionStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboExpressionStyle.SelectedIndexChanged
        If IsInitialising Then Exit Sub
        ' Switches the node kind. Splitters are placed for the new kind before Synchronise shows
        ' the matching panel.
        EditItem.Style.Value = DirectCast(DirectCast(cboExpressionStyle.SelectedItem, ComboBoxItem).Tag, FilterExpressionStyle).Value
        SynchroniseSplitters()
        Synchronise()
    End Sub

    Private Sub cboLogicalOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLogicalOperator.SelectedIndexChanged
        If IsInitialising Then Exit Sub
        EditItem.ExpressionLogical.Operator = DirectCast(DirectCast(cboLogicalOperator.SelectedItem, ComboBoxItem).Tag, FilterExpressionLogicalOperator)
        SynchroniseExpressionFull()
    End Sub

    Private Sub cboFilterOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilterOperator.SelectedIndexChanged
        If IsInitialising Then Exit Sub
        Dim _Operator As FilterExpressionFilterOperator = DirectCast(DirectCast(cboFilterOperator.SelectedItem, ComboBoxItem).Tag, FilterExpressionFilterOperator)
        EditItem.ExpressionFilter.Operator = _Operator
        ' OnDate compares whole days, so the picker hides the time part; every other operator
        ' shows it.
        dtpFilterValue.ShowTime = (_Operator.Value <> FilterExpressionFilterOperatorValue.OnDate)
        SynchroniseExpressionFull()
    End Sub

    Private Sub cboFilterStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilterStyle.SelectedIndexChanged
        If IsInitialising Then Exit Sub
        ' After a style change the stored value is first coerced to the new data type, then
        ' Synchronise picks the date picker or the text box.
        EditItem.ExpressionFilter.Style = DirectCast(DirectCast(cboFilterStyle.SelectedItem, ComboBoxItem).Tag, FilterExpressionFilterStyle)
        EnsureFilterValueIsValid()
        Synchronise()
    End Sub

    ''' <summary>
    ''' Runs even during initialisation, so text set by Synchronise is also written back and
    ''' previewed.
    ''' </summary>
    Private Sub txtFilterValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilterValue.TextChanged
        EditItem.ExpressionFilter.Value = txtFilterValue.Text
        SynchroniseExpressionFull()
    End Sub

    Private Sub dtpFilterValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpFilterValue.Validating
        ValidateFilterValueDate()
    End Sub

    Private Sub dtpFilterValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFilterValue.ValueChanged
        If IsInitialising Then Exit Sub
        ' ValueChanged can fire from InitializeComponent in the constructor, before EditItem is
        ' assigned.
        If EditItem Is Nothing Then Exit Sub
        EditItem.ExpressionFilter.Value = dtpFilterValue.Value
        SynchroniseExpressionFull()
    End Sub

    Private Sub chkIsPrompt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIsPrompt.CheckedChanged
        EditItem.ExpressionFilter.IsPromptUser = chkIsPrompt.Checked
    End Sub

    ''' <summary>
    ''' ValidateForm sets the error provider's messages, and ValidateFormForContinue then decides
    ''' from them. Only after that are IsProcessed and the window metrics saved. Cancel skips both,
    ''' so Result returns the original.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ValidateForm()
        If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Controls, ErrorProvider, SytarelMain.ProjectDisplayName, False, True) Then Exit Sub
        IsProcessed = True
        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Public Function Result() As FilterExpression
        If IsProcessed Then Return EditItem Else Return EditItemOriginal
    End Function

    Private Sub cmdAssistLogicalExpressionLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistLogicalExpressionLeft.Click
        LookupExpression(EditItem.ExpressionLogical.ExpressionLeft)
    End Sub

    Private Sub cmdAssistLogicalExpressionRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistLogicalExpressionRight.Click
        LookupExpression(EditItem.ExpressionLogical.ExpressionRight)
    End Sub

    ''' <summary>
    ''' The sides are passed as properties ByRef, so VB writes the final Expression value back to
    ''' that property when this method returns. The nested builder shares the connection index and
    ''' the copy buffer.
    ''' </summary>
    Private Sub LookupExpression(ByRef Expression As FilterExpression)
        Expression.ExpressionLogical.InitialiseExpressions()
        Dim _Builder As New FilterExpressionBuilder(_ConnectionIndex, Expression, FilterCopy)
        ' Opens offset 16 pixels right and down, at this dialog's size, so nested levels cascade.
        _Builder.Location = New Point(Me.Location.X + 16, Me.Location.Y + 16)
        _Builder.Size = Me.Size
        _Builder.ShowDialog()
        ' If the nested dialog was cancelled, Result returns the object passed in, so the side is
        ' unchanged.
        Expression = _Builder.Result
        Synchronise()
        ' A Copy made in the nested builder becomes available for Paste here.
        FilterCopy = _Builder.FilterCopy
        _Builder.Dispose()
    End Sub

    ''' <summary>
    ''' Tests whether the stored value converts to the new data type by assigning it to a typed
    ''' local. A date that fails to convert is replaced with the connection's current date time. Any
    ''' other failure clears the text box, and its TextChanged handler then stores an empty string.
    ''' For example, "abc" switched to a date field becomes Connection.GetDateTime.
    ''' </summary>
    Private Sub EnsureFilterValueIsValid()
        Try
            Select Case EditItem.ExpressionFilter.Style.DataType
                Case FilterExpressionFilterStyleDataType.Boolean
                    Dim _Boolean As Boolean = EditItem.ExpressionFilter.Value
                Case FilterExpressionFilterStyleDataType.DateTime
                    Dim _Datetime As Date
                    Try
                        _Datetime = EditItem.ExpressionFilter.Value
                    Catch ex As Exception
                        EditItem.ExpressionFilter.Value = Connection.GetDateTime
                    End Try
                Case Else
                    Dim _Text As String = EditItem.ExpressionFilter.Value
            End Select
        Catch ex As Exception
            txtFilterValue.Text = ""
        End Try
    End Sub

    Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAction.Click
        ' Enabled states are refreshed from EditItem just before the menu opens. The menu appears
        ' near the button's right edge, 4 pixels below its vertical centre.
        EnablePopupItems()
        _ParentBarContextMenu.Show(cmdAction, New Point(cmdAction.Width - 12, cmdAction.Height \ 2 + 4))
    End Sub

    Private _ParentBarContextMenu As ContextMenuStrip
    Private _ParentBarContextMenuImages As ImageList

    ''' <summary>
    ''' Each item's icon is appended to the image list, and its ImageIndex is the count minus one,
    ''' so images match items in the order they are added. The Name values are the keys that
    ''' EnablePopupItems uses to look items up.
    ''' </summary>
    Private Sub InitialisePopupAction()
        Dim _Item As New ToolStripMenuItem
        _ParentBarContextMenu = New ContextMenuStrip
        _ParentBarContextMenu.ImageList = _ParentBarContextMenuImages

        'Copy
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@COPY&")
            .Name = "Copy"
            AddHandler .Click, AddressOf BarItemClickCopy
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Copy", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)

        'Paste
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@PASTE&")
            .Name = "Paste"
            AddHandler .Click, AddressOf BarItemClickPaste
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Paste", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)

        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)

        'Swap
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@SWAP &S")
            .Name = "Swap"
            AddHandler .Click, AddressOf BarItemClickSwap
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Swap", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)

        'Insert
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@INSERT&")
            .Name = "Insert"
            AddHandler .Click, AddressOf BarItemClickInsert
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Insert New Filter", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)

        'Delete
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@DELETE&")
            .Name = "Delete"
            AddHandler .Click, AddressOf BarItemClickDelete
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Delete", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)

        'Rotate
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@ROTATE &R")
            .Name = "Rotate"
            AddHandler .Click, AddressOf BarItemClickRotate
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Rotate", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)

        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)

        'Help
        _Item = New ToolStripMenuItem
        With _Item
            .Text = SytarelMain.oAgora.Translate("@HELP&")
            .Name = "Help"
            AddHandler .Click, AddressOf BarItemClickHelp
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Help", IconStyle.Normal))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(_Item)
    End Sub

    Private Sub BarItemClickHelp(ByVal sender As Object, ByVal e As System.EventArgs)
        SytarelMain.oAgora.HelpDisplay("SYTAREL:FilterManager")
    End Sub

    Private Sub BarItemClickRotate(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _FilterExpression As FilterExpression
        _FilterExpression = EditItem.LookupRotate()
        ' A Nothing result leaves EditItem as it is; otherwise the returned expression replaces it
        ' and the form is rebuilt.
        If _FilterExpression Is Nothing Then Exit Sub
        EditItem = _FilterExpression
        Synchronise()
    End Sub

    Private Sub BarItemClickInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _FilterExpression As FilterExpression
        _FilterExpression = EditItem.LookupInsert()
        If _FilterExpression Is Nothing Then Exit Sub
        EditItem = _FilterExpression
        Synchronise()
    End Sub

    Private Sub BarItemClickDelete(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _FilterExpression As FilterExpression
        _FilterExpression = EditItem.LookupDelete()
        If _FilterExpression Is Nothing Then Exit Sub
        EditItem = _FilterExpression
        Synchronise()
    End Sub

    Private Sub BarItemClickSwap(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Swap changes EditItem in place, so only the controls need rebuilding.
        EditItem.Swap()
        Synchronise()
    End Sub

    Private Sub BarItemClickCopy(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A clone is stored, so later edits to EditItem do not change the buffer.
        FilterCopy = EditItem.Clone
    End Sub

    Private Sub BarItemClickPaste(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Cloned again so the same buffer can be pasted more than once. The Paste item is enabled
        ' only when FilterCopy is set.
        EditItem = DirectCast(FilterCopy.Clone, FilterExpression)
        Synchronise()
        SynchroniseSplitters()
    End Sub

    ''' <summary>
    ''' Copy is always allowed. Paste needs a buffer, and the other actions ask EditItem whether
    ''' they apply to its current shape.
    ''' </summary>
    Private Sub EnablePopupItems()
        With DirectCast(_ParentBarContextMenu.Items("Copy"), ToolStripMenuItem)
            .Enabled = True
        End With
        With DirectCast(_ParentBarContextMenu.Items("Paste"), ToolStripMenuItem)
            .Enabled = (FilterCopy IsNot Nothing)
        End With
        With DirectCast(_ParentBarContextMenu.Items("Rotate"), ToolStripMenuItem)
            .Enabled = EditItem.IsRotateAllowed
        End With
        With DirectCast(_ParentBarContextMenu.Items("Delete"), ToolStripMenuItem)
            .Enabled = EditItem.IsDeleteAllowed
        End With
        With DirectCast(_ParentBarContextMenu.Items("Insert"), ToolStripMenuItem)
            .Enabled = EditItem.IsInsertAllowed
        End With
        With DirectCast(_ParentBarContextMenu.Items("Swap"), ToolStripMenuItem)
            .Enabled = EditItem.IsSwapAllowed
        End With
    End Sub


    ''' <summary>
    ''' Places the splitters from the current size; it does nothing during initialisation. For a
    ''' filter node with Height 400, the top split is 400 - 136 = 264. For a logical node with
    ''' Height 400, it is 147.2, which becomes 147. A pnlLogical width of 600 puts the left splitter
    ''' at (600 - 159) \ 2 = 220, centring the operator panel.
    ''' </summary>
    Private Sub SynchroniseSplitters()
        If IsInitialising Then Exit Sub
        Select Case EditItem.Style.Value
            Case FilterExpressionStyleValue.Filter
                'Top
                splTop.SplitPosition = Me.Height - 136
            Case FilterExpressionStyleValue.Logical
                'Top
                splTop.SplitPosition = Me.Height * 0.368
                'Middle
                pnlMiddle.Width = 159
                'Left/right
                splVerticalLeft.SplitPosition = (pnlLogical.Width - pnlMiddle.Width) \ 2
                pnlMiddle.Width = 159
        End Select
    End Sub

    ''' <summary>
    ''' Recomputes the splitter positions from the current height and panel width.
    ''' </summary>
    Private Sub FilterExpressionBuilder_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        SynchroniseSplitters()
    End Sub

    Private Sub txtFilterValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFilterValue.Validating
        ValidateFilterValue()
    End Sub

    ''' <summary>
    ''' Picks the check for the filter's data type; the results land on lblFilterValue through the
    ''' error provider that cmdOk_Click then inspects.
    ''' </summary>
    Private Sub ValidateForm()
        Select Case EditItem.ExpressionFilter.Style.DataType
            Case FilterExpressionFilterStyleDataType.String, FilterExpressionFilterStyleDataType.Boolean
                ValidateFilterValue()
            Case FilterExpressionFilterStyleDataType.DateTime
                ValidateFilterValueDate()
            Case Else
                SytarelMain.oAgora.Debug.Warning("Unhandled data type", EditItem.ExpressionFilter.Style.DataType.ToString())
        End Select
    End Sub

    ''' <summary>
    ''' Boolean text must convert with VB rules: "True", "false" or "1" pass and "yes" fails. Every
    ''' other data type passes, and the empty message clears any earlier error.
    ''' </summary>
    Private Sub ValidateFilterValue()
        If EditItem.ExpressionFilter.Style.DataType = FilterExpressionFilterStyleDataType.Boolean Then
            Try
                Dim _Bool As Boolean = txtFilterValue.Text
            Catch
                ErrorProvider.SetError(lblFilterValue, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@VALUE", txtFilterValue.Text}))
                Exit Sub
            End Try
        End If
        ErrorProvider.SetError(lblFilterValue, "")
    End Sub

    Private Sub ValidateFilterValueDate()
        ' A picker value equal to its NoDateValue counts as missing, which gives the
        ' mandatory-field message.
        If dtpFilterValue.Value = dtpFilterValue.NoDateValue Then
            ErrorProvider.SetError(lblFilterValue, SytarelMain.oAgora.Translate("@MANDATORY_FLD", New String() {lblFilterValue.Text}))
            Exit Sub
        End If
        ErrorProvider.SetError(lblFilterValue, "")
    End Sub

    Private Sub InitialiseErrorProvider()
        With ErrorProvider
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            ' The icon sits at the label's right edge, and the negative padding pulls it 12 pixels
            ' back over the label.
            .SetIconAlignment(lblFilterValue, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(lblFilterValue, -12)
        End With
    End Sub
End Class

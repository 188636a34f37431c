' A modal lookup dialog lists candidate codes from a csDtoLookup and writes the user's choice back
' into Lookup.Value and Lookup.SelectionList. The caller must set Lookup, Query and _Agora before
' showing it. Load sets the layout from the lookup's Category and SelectionMode and then calls
' DisplayData, which rebuilds the ListView for that category and preselects matching rows. OK and
' double-click copy the selection back to the lookup, and Cancelled stays True unless OK
' completes. Refresh and Clear re-query fixed lists through the gateway, while Copy and Find turn
' each row into tab-separated text.
Imports Agora
Imports Agora.Engine
Imports Agora.Gateway
Imports Agora.Common.Base


Public Class GeneralLookupForm
    ''' <summary>
    ''' Shared input and output: Value(0) and Value(1) are the from and to codes, Category and
    ''' SelectionMode drive the layout, and Details holds the rows to show. Load dereferences it, so
    ''' it must be set before the form opens.
    ''' </summary>
    Public Lookup As csDtoLookup
    ''' <summary>
    ''' Passed unchanged to FieldLookupGet when a fixed list is refreshed or cleared.
    ''' </summary>
    Public Query As csDtoQueryItem
    ''' <summary>
    ''' Supplies culture translation, error display and the query gateway used by this form.
    ''' </summary>
    Public _Agora As Gateway.csAgora

    ''' <summary>
    ''' Set True on load and on Cancel and set False only at the end of a completed OK, so closing
    ''' the window any other way reads as cancelled.
    ''' </summary>
    Public Cancelled As Boolean
    ''' <summary>
    ''' Remembered between Find clicks so the input box offers the last search text.
    ''' </summary>
    Private _FindText As String = ""

    Private Sub cmCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        Try
            Me.Cancelled = True
            Me.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' In single-select mode, or for group codes, the Tag of the first selected row becomes both
    ''' ends of the value. If nothing is selected, SelectedItems(0) throws, the form beeps and stays
    ''' open. Otherwise the range is read from the two text boxes.
    ''' </summary>
    Private Sub cmOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOK.Click
        Try
            If LvLookup.MultiSelect = False Or Me.Lookup.Category = csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_GROUP_CODES Then
                Dim myValue As String
                Try
                    myValue = LvLookup.SelectedItems(0).Tag
                    Me.Lookup.Value(0) = myValue
                    Me.Lookup.Value(1) = myValue
                Catch ex As Exception
                    Beep()
                    Exit Sub
                End Try
            Else
                Me.Lookup.Value(0) = Me.TxCodeFrom.Text
                Me.Lookup.Value(1) = Me.TxCodeTo.Text
            End If
            'product multi select
            Try
                ' Collapses runs of adjacent selected rows into ranges. For example, with rows A,
                ' B and C selected, D unselected and E selected, the list gets (A,C) and (E,E).
                ' Each unselected row resets isStart so the next selected row opens a new range.
                Dim isStart As Boolean = True
                Dim mySelItem As csDtoLookupSelectionItem = Nothing
                Me.Lookup.SelectionList = New csDtoLookupSelectionList
                For Each myLi As ListViewItem In LvLookup.Items
                    If myLi.Selected = True Then
                        If isStart = False Then
                            ' A row continuing a run only moves the end of the current range
                            ' forward.
                            mySelItem.Value(1) = myLi.Tag
                        Else
                            mySelItem = Me.Lookup.SelectionList.Add
                            mySelItem.Value(0) = myLi.Tag
                            mySelItem.Value(1) = myLi.Tag
                        End If
                        isStart = False
                    Else
                        isStart = True
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Reached even if building the selection list failed, because that failure is
            ' swallowed above.
            Me.Cancelled = False
            Me.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Shows or hides every toolbar item together. Load hides them first, then shows them again and
    ''' hides individual buttons per category.
    ''' </summary>
    Private Sub ToolbarShow(ByVal Value As Boolean)
        Try
            Dim myButton As ToolStripItem
            For Each myButton In Me.tbOptions.Items
                myButton.Visible = Value
            Next
        Catch
        End Try
    End Sub

    Private Sub fmGeneralLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Defaults to cancelled so that closing the window without OK returns no choice.
            Me.Cancelled = True
            Try
                ' A translation failure is ignored so the form still opens untranslated.
                Me._Agora.Culture.TransWindowsForm(Me)
            Catch ex As Exception
            End Try
            Me.Text = Me.Lookup.Title
            ' Default layout with both range boxes shown; the Select below overrides it per
            ' category and selection mode.
            Me.gpSelection.Visible = False
            Me.ToolbarShow(False)
            Me.TxCodeTo.Visible = True
            Me.LbCodeTo.Visible = True
            Me.gpSelection.Visible = True
            Select Case Me.Lookup.Category
                ' Group codes allow only a single row and no range boxes, and they hide Refresh
                ' and Clear because those buttons only act on fixed lists.
                Case csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_GROUP_CODES
                    Me.LvLookup.MultiSelect = False
                    Me.gpSelection.Visible = False
                    Me.ToolbarShow(True)
                    Me.ToolViewRefresh.Visible = False
                    Me.ToolEditClear.Visible = False
                Case Else
                    Me.ToolbarShow(True)
                    Select Case Me.Lookup.SelectionMode
                        ' Single mode keeps only the From box, relabelled with the translated
                        ' value caption.
                        Case csDtoLookup.LS_LOOKUP_SELECT_MODE.CLS_LOOKUP_SELECT_SINGLE
                            Me.LvLookup.MultiSelect = False
                            Me.gpSelection.Visible = True
                            Me.LbCodeFrom.Text = _Agora.Culture.TransMes("@VALUE")
                            Me.TxCodeTo.Visible = False
                            Me.LbCodeTo.Visible = False
                        Case csDtoLookup.LS_LOOKUP_SELECT_MODE.CLS_LOOKUP_SELECT_MULTI
                            Me.LvLookup.MultiSelect = True
                            Me.gpSelection.Visible = True
                        ' List mode hides the range boxes, so the result comes mainly from
                        ' SelectionList built in OK.
                        Case csDtoLookup.LS_LOOKUP_SELECT_MODE.CLS_LOOKUP_SELECT_LIST
                            Me.LvLookup.MultiSelect = True
                            Me.gpSelection.Visible = False
                    End Select
            End Select
            'display values
            Me.DisplayData()
        Catch ex As Exception
            ' Reports the failing method by its full type and method name.
            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the list from Lookup.Details. The layout and the match rule used for preselection
    ''' depend on the category. ListView.Clear removes both items and columns, so every call starts
    ''' from an empty control.
    ''' </summary>
    Private Sub DisplayData()
        Try
            Me.LvLookup.Clear()
            Select Case Me.Lookup.Category
                Case csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_GROUP_CODES
                    Dim myList As csDtoLookupFixedList
                    myList = Me.Lookup.Details
                    Dim lvItem As ListViewItem
                    Dim c_colIndex As Integer
                    Dim i_colIndex As Integer
                    ' With no column definitions, one wide column keeps the first value readable.
                    If myList.Columns Is Nothing = True Then
                        Me.LvLookup.Columns.Add(" ", 1000, HorizontalAlignment.Left)
                    Else
                        For c_colIndex = 0 To myList.Columns.Item.Length - 1
                            Dim myColumn As csDtoLookupColumnItem
                            myColumn = myList.Columns.Item(c_colIndex)
                            ' Widths are scaled down by 14 and rounded; for example, a width of
                            ' 1400 gives a 100-pixel column.
                            Me.LvLookup.Columns.Add(myColumn.Description, CInt(myColumn.Width / 14), HorizontalAlignment.Left)
                            myColumn = Nothing
                        Next
                    End If
                    If myList.Item Is Nothing = False Then
                        For c_colIndex = 0 To myList.Item.Length - 1
                            Dim myItem As csDtoLookupFixedListItem
                            myItem = myList.Item(c_colIndex)
                            lvItem = Me.LvLookup.Items.Add(myItem.Value(0))
                            ' Tag keeps the FilterCode, which OK returns, while the visible text
                            ' is the first value.
                            lvItem.Tag = myItem.FilterCode
                            For i_colIndex = 1 To myItem.Value.Length - 1
                                lvItem.SubItems.Add(myItem.Value(i_colIndex))
                            Next
                            ' A blank lookup value preselects nothing. Otherwise matching ignores
                            ' case and tests the FilterCode, then the first, second and third
                            ' display values, so "ab" selects a row whose FilterCode is "AB".
                            If Trim(Me.Lookup.Value(0)) <> "" Then
                                If Me.Lookup.Value(0).ToUpper = myItem.FilterCode.ToUpper Then
                                    lvItem.Selected = True
                                ElseIf Me.Lookup.Value(0).ToUpper = myItem.Value(0).ToUpper Then
                                    lvItem.Selected = True
                                Else
                                    ' The length guards stop the second and third values being
                                    ' read from rows that have fewer columns.
                                    If myItem.Value.Length - 1 >= 1 Then
                                        If Me.Lookup.Value(0).ToUpper = myItem.Value(1).ToUpper Then
                                            lvItem.Selected = True
                                        End If
                                    End If
                                    If myItem.Value.Length - 1 >= 2 Then
                                        If Me.Lookup.Value(0).ToUpper = myItem.Value(2).ToUpper Then
                                            lvItem.Selected = True
                                        End If
                                    End If
                                End If
                            End If
                            myItem = Nothing
                        Next
                    End If
                Case csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_DYNAMIC, _
                     csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_STOCK_ITEMS, _
                     csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_GL_ACCOUNTS, _
                     csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_PURCHASE_ORDER, _
                     csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_INVENTORY_STOCK_LOCATION
                    Dim myList As csDtoLookupDynamicList
                    myList = Me.Lookup.Details
                    Dim lvItem As ListViewItem
                    Dim c_colIndex As Integer
                    Dim i_colIndex As Integer
                    If myList.Columns Is Nothing = True Then
                        Me.LvLookup.Columns.Add(" ", 1000, HorizontalAlignment.Left)
                    Else
                        For c_colIndex = 0 To myList.Columns.Item.Length - 1
                            Dim myColumn As csDtoLookupColumnItem
                            myColumn = myList.Columns.Item(c_colIndex)
                            Me.LvLookup.Columns.Add(myColumn.Description, CInt(myColumn.Width / 14), HorizontalAlignment.Left)
                            myColumn = Nothing
                        Next
                    End If
                    If myList.Item Is Nothing = False Then
                        For c_colIndex = 0 To myList.Item.Length - 1
                            Dim myItem As csDtoLookupDynamicListItem
                            myItem = myList.Item(c_colIndex)
                            lvItem = Me.LvLookup.Items.Add(myItem.Value(0))
                            lvItem.Tag = myItem.FilterCode
                            For i_colIndex = 1 To myItem.Value.Length - 1
                                lvItem.SubItems.Add(myItem.Value(i_colIndex))
                            Next
                            ' Dynamic lists use an exact, case-sensitive match on the first
                            ' display value only, not on FilterCode.
                            If myItem.Value(0) = Me.Lookup.Value(0) Then
                                lvItem.Selected = True
                            End If
                            myItem = Nothing
                        Next
                    End If
                Case csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_PERIODS
                    Dim myList As csDtoLookupPeriodList
                    myList = Me.Lookup.Details
                    Me.LvLookup.Columns.Add(Me._Agora.Culture.TransMes("@PERIODS"), 100, HorizontalAlignment.Left)
                    Me.LvLookup.Columns.Add(Me._Agora.Culture.TransMes("@DESCRIPTION"), 200, HorizontalAlignment.Left)
                    ' Calendar types come first, each tagged with its code, and periods follow
                    ' them in the same list.
                    For i As Integer = 0 To myList.CalTypes.Item.Length - 1
                        Dim myItem As csDtoLookupPeriodCalTypeItem
                        myItem = myList.CalTypes.Item(i)
                        Dim myLVItem As ListViewItem = Me.LvLookup.Items.Add(myItem.Code)
                        myLVItem.Tag = myItem.Code
                        myLVItem.SubItems.Add(myItem.Description)
                        myItem = Nothing
                    Next
                    If myList.ValueList.Item Is Nothing = False Then
                        ' Walks the period array from its last element down, so periods appear in
                        ' reverse array order.
                        For ii As Integer = myList.ValueList.Item.Length - 1 To 0 Step -1
                            Dim myPeriod As csDtoLookupPeriodValueItem = myList.ValueList.Item(ii)
                            Dim lvi As ListViewItem = Me.LvLookup.Items.Add(myPeriod.PeriodDisplay)
                            lvi.Tag = myPeriod.Period
                            ' The current period is selected, scrolled into view and labelled with
                            ' a translated marker in the second column.
                            If myPeriod.Period = myList.Current.CurrentPeriod Then
                                lvi.Selected = True
                                lvi.EnsureVisible()
                                lvi.SubItems.Add(Me._Agora.Culture.TransMes("@PERIOD_CURRENT"))
                            End If
                            myPeriod = Nothing
                        Next
                    End If

            End Select
            ' Trailing spaces are trimmed so the boxes show codes without padding.
            Me.TxCodeFrom.Text = Microsoft.VisualBasic.RTrim(Me.Lookup.Value(0))
            Me.TxCodeTo.Text = Microsoft.VisualBasic.RTrim(Me.Lookup.Value(1))
            ' When nothing was preselected, the first row is selected so that OK has a row to
            ' read; a nonzero Count acts as True.
            If Me.LvLookup.SelectedItems.Count = 0 Then
                If Me.LvLookup.Items.Count Then
                    Me.LvLookup.Items(0).Selected = True
                End If
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For group and layout codes, and whenever the range box or the To box is hidden, double-click
    ''' acts like OK. In range mode it instead widens or moves the range in the text boxes.
    ''' </summary>
    Private Sub LvLookup_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvLookup.DoubleClick
        Try
            Select Case Me.Lookup.Category
                Case Engine.csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_GROUP_CODES, _
                    Engine.csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_LAYOUT_CODES
                    Me.cmOK_Click(Nothing, Nothing)
                    Me.Close()
            End Select
            If Me.gpSelection.Visible = False Then
                Me.cmOK_Click(Nothing, Nothing)
                Me.Close()
            Else
                If Me.TxCodeTo.Visible = False Then
                    Me.cmOK_Click(Nothing, Nothing)
                    Me.Close()
                Else
                    Dim myValue As String = Me.LvLookup.SelectedItems(0).Tag
                    ' The "<ALL>" row sets both ends to "<ALL>".
                    If myValue = "<ALL>" Then
                        Me.TxCodeFrom.Text = myValue
                        Me.TxCodeTo.Text = myValue
                    Else
                        ' This uses plain string comparison. Starting from From "B" and To "D":
                        ' clicking "A" sets both ends to A, clicking "C" sets From to C, clicking
                        ' "E" sets To to E, and clicking "D" falls through to the last branch and
                        ' sets From to D. Empty boxes or a From of "<ALL>" set both ends to the
                        ' clicked value.
                        If Me.TxCodeFrom.Text = "" And Me.TxCodeTo.Text = "" Or Me.TxCodeTo.Visible = False Then
                            Me.TxCodeFrom.Text = myValue
                            Me.TxCodeTo.Text = myValue
                        ElseIf Me.TxCodeFrom.Text = "<ALL>" Then
                            Me.TxCodeFrom.Text = myValue
                            Me.TxCodeTo.Text = myValue
                        ElseIf myValue < Me.TxCodeFrom.Text Then
                            Me.TxCodeFrom.Text = myValue
                            Me.TxCodeTo.Text = myValue
                        ElseIf myValue < Me.TxCodeTo.Text Then
                            Me.TxCodeFrom.Text = myValue
                        ElseIf myValue > Me.TxCodeTo.Text Then
                            Me.TxCodeTo.Text = myValue
                        Else
                            Me.TxCodeFrom.Text = myValue
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' For fixed lists, clearing blanks the lookup values and re-runs the field lookup through the
    ''' gateway. Other categories only blank the text boxes.
    ''' </summary>
    Private Sub ToolEditClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolEditClear.Click
        Try
            Select Case Me.Lookup.Category
                Case csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_FIXED_LIST
                    Me.Lookup.Value(0) = ""
                    Me.Lookup.Value(1) = ""
                    ' If the call returns feedback items, each message is shown and the list is
                    ' left as it was. With no feedback, DisplayData rebuilds the list from Lookup.
                    Dim wResult As csDtoQueryFeedBackList = Me._Agora.Fenteno.Query.FieldLookupGet(Me.Query, Me.Lookup.CodePath, Me.Lookup)
                    If wResult.Item Is Nothing = False Then
                        For i As Integer = 0 To wResult.Item.Length - 1
                            MsgBox(wResult.Item(i).UserMessage)
                        Next
                    Else
                        Me.DisplayData()
                    End If
                Case Else
                    Me.TxCodeFrom.Text = ""
                    Me.TxCodeTo.Text = ""
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only fixed lists react. The box values are pushed into the lookup as the filter, with To
    ''' left blank when its box is hidden, and then the lookup is re-run.
    ''' </summary>
    Private Sub ToolViewRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolViewRefresh.Click
        Try
            Select Case Me.Lookup.Category
                Case csDtoLookup.LS_LOOKUP_CATEGORY.CLS_LOOKUP_FIXED_LIST
                    Me.Lookup.Value(0) = Me.TxCodeFrom.Text
                    Me.Lookup.Value(1) = ""
                    If Me.TxCodeTo.Visible = True Then
                        Me.Lookup.Value(1) = Me.TxCodeTo.Text
                    End If
                    Dim wResult As csDtoQueryFeedBackList = Me._Agora.Fenteno.Query.FieldLookupGet(Me.Query, Me.Lookup.CodePath, Me.Lookup)
                    If wResult.Item Is Nothing = False Then
                        For i As Integer = 0 To wResult.Item.Length - 1
                            MsgBox(wResult.Item(i).UserMessage)
                        Next
                    Else
                        Me.DisplayData()
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Puts every row on the clipboard as tab-separated columns with CR LF line ends. SubItems
    ''' includes the row's own text as its first entry, so the first column is not repeated.
    ''' </summary>
    Private Sub ToolCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolCopy.Click
        Try
            My.Computer.Clipboard.Clear()
            Dim myString As String = ""
            For Each Item As ListViewItem In LvLookup.Items
                If Item.SubItems Is Nothing = True Then
                    myString += Item.Text & vbNewLine
                Else
                    For Each ColItem As ListViewItem.ListViewSubItem In Item.SubItems
                        myString += ColItem.Text & vbTab
                    Next
                    ' The Mid statement overwrites the last character, which is the trailing tab,
                    ' with CR; for example, "A<tab>B<tab>" becomes "A<tab>B<CR>" before LF is
                    ' appended.
                    Mid(myString, myString.Length) = vbCr
                    myString += vbLf
                End If
            Next
            My.Computer.Clipboard.SetText(myString, TextDataFormat.UnicodeText)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Finds the next row whose joined column text contains the search text, ignoring case. With no
    ''' selection it searches from the top. With a selection it searches only rows after the first
    ''' row whose text equals the selected row's text. An empty entry or a cancelled box ends the
    ''' search silently.
    ''' </summary>
    Private Sub ToolEditFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolEditFind.Click
        Try
            Dim mySearch As String = ""

            'step 1 - find the first item
            If Me.LvLookup.SelectedItems.Count = 0 Then
                mySearch = InputBox(Me._Agora.Culture.TransMes("@FIND& &-"), Me._Agora.Culture.TransMes("@FIND& &-"), Me._FindText)
                If mySearch = "" Then
                    Exit Sub
                Else
                    Me._FindText = mySearch
                End If
                For Each Item As ListViewItem In LvLookup.Items
                    mySearch = ""
                    If Item.SubItems Is Nothing = True Then
                        mySearch += Item.Text & vbNewLine
                    Else
                        For Each ColItem As ListViewItem.ListViewSubItem In Item.SubItems
                            mySearch += ColItem.Text & vbTab
                        Next
                        Mid(mySearch, mySearch.Length) = vbCr
                        mySearch += vbLf
                    End If
                    ' InStr returns 0 when the text is absent and a position of 1 or more when it
                    ' is found, and any nonzero value counts as True.
                    If InStr(mySearch.ToUpper, Me._FindText.ToUpper) Then
                        LvLookup.SelectedItems.Clear()
                        Item.Selected = True
                        Item.EnsureVisible()
                        Exit Sub
                    End If
                Next
            Else
                mySearch = InputBox(Me._Agora.Culture.TransMes("@FIND_NEXT"), Me._Agora.Culture.TransMes("@FIND& &-"), Me._FindText)
                If mySearch = "" Then
                    Exit Sub
                Else
                    Me._FindText = mySearch
                End If
                Dim isSelected As Boolean = False
                For Each Item As ListViewItem In LvLookup.Items
                    If isSelected = False Then
                        ' The start point is found by comparing text, so when several rows share
                        ' the same text the search resumes after the first of them.
                        If Item.Text = LvLookup.SelectedItems(0).Text Then
                            isSelected = True
                        End If
                    ElseIf isSelected = True Then
                        mySearch = ""
                        If Item.SubItems Is Nothing = True Then
                            mySearch += Item.Text & vbNewLine
                        Else
                            For Each ColItem As ListViewItem.ListViewSubItem In Item.SubItems
                                mySearch += ColItem.Text & vbTab
                            Next
                            Mid(mySearch, mySearch.Length) = vbCr
                            mySearch += vbLf
                        End If
                        If InStr(mySearch.ToUpper, Me._FindText.ToUpper) Then
                            LvLookup.SelectedItems.Clear()
                            Item.Selected = True
                            Item.EnsureVisible()
                            Exit Sub
                        End If
                    End If
                Next
            End If
            ' Reached when no row matched, including when the selected row was the last one.
            MsgBox(Me._Agora.Culture.TransMes("@NOT_FOUND"), MsgBoxStyle.Information)
        Catch
        End Try
    End Sub


End Class

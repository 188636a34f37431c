' Builds and drives the right-click menus for the filter grid and the output grid of the query
' definition control. The Initialise methods create each menu and give every item a Name, and that
' Name is the only link to the click handlers. The Synchronise methods then take the current cell
' range, enable, hide, check or relabel items, and store the range in each item's Tag. The two
' click handlers read the range back from the clicked item's Tag and dispatch on its Name.
' Synchronise must therefore run after Initialise and before the menu opens, and a renamed item
' must be renamed in the builder, the synchroniser and the handler alike.
Imports Agora.Common
Imports Agora.Engine
Imports System.ComponentModel
Imports Agora.Common.UI.Controls
Imports Agora.Common.UI
Imports System.Windows.Forms

Partial Public Class QueryDefinitionControl
  Inherits UserControl

#Region "Variables"

#End Region

#Region "Context Menu Events"

  ''' <summary>
  ''' Handle context menu events for filters.
  ''' </summary>
  Private Sub ContextMenuItemComparisonOperatorClick(ByVal sender As Object, ByVal e As EventArgs)
    ' Any failure, such as a sender or Tag of the wrong type, is caught below and logged as a
    ' warning instead of reaching the UI.
    Try
      Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
      ' The range was put in this sub-item's Tag by
      ' SynchroniseFilterContextMenuComparisonOperators; if that never ran, the cast gives Nothing
      ' and the next line fails into the Catch block.
      Dim selections As CommonDataGridViewCellRange = CType(menuItem.Tag, CommonDataGridViewCellRange)

      ' An empty selection changes nothing.
      If selections.RowCount = 0 Then
        Exit Try
      End If

      ' Filters are collected in grid order, so index x in this list is grid row FromRowIndex + x,
      ' which the display loop below relies on.
      Dim theFilters As New List(Of qdFilterItem)
      For row As Integer = selections.FromRowIndex To selections.ToRowIndex
        theFilters.Add(FilterItemGet(row))
      Next

      ' Nothing gives the enum's zero value; the Default item built from None has no Case below,
      ' so clicking it leaves the action at that zero value.
      Dim action As csDtoQuery.LS_QUERY_FILTER_ACTION = Nothing

      ' Each Case expression comes from the same mapping that named the sub-items, and the Cases
      ' are compared in order until one equals the clicked item's Name.
      Select Case menuItem.Name
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThan)                        ' >
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThan
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThanOrEqual)                 ' >=
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThanOrEqual
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.LessThan)                           ' <
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.LessThan
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.LessThanOrEqual)                    ' <=
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.LessThanOrEqual
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.Like)                               ' LIKE
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.Like
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.NotLike)                            ' NOT LIKE
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.NotLike
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL)
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL
        Case ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween)
          action = csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween
      End Select

      ' Every selected filter gets the same action, and each one is redrawn at its own grid row.
      For x As Integer = 0 To theFilters.Count - 1
        theFilters(x).Action = action

        FilterDisplay(theFilters(x), selections.FromRowIndex + x)
      Next

    Catch ex As Exception
      ' Only the message is logged; if a later row fails, rows already changed in the loop keep
      ' their new action.
      _agora.Debug.Warning(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Dispatches the plain filter and output items by Name; a Name with no Case, such as the
  ''' template, key, navigate parent, UDO and combinations items, falls through and does nothing.
  ''' </summary>
  Private Sub ContextMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
    Try
      Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
      Dim selections As CommonDataGridViewCellRange = CType(menuItem.Tag, CommonDataGridViewCellRange)

      Select Case menuItem.Name
          ' Filters.
        Case "filterLookup"
          ' Lookup acts on the first selected row only; SynchroniseFilterContextMenu enables it
          ' just for a single-row selection.
          FilterLookup(selections.FromRowIndex)

        Case "filterDelete"
          FilterDelete(selections)

          ' Outputs.
        Case "outputNavigateTop"
          NavigateTop(selections)

        Case "outputNavigateUp"
          NavigateUp(selections)

        Case "outputNavigateDown"
          NavigateDown(selections)

        Case "outputNavigateBottom"
          NavigateBottom(selections)

        Case "outputDelete"
          OutputDelete(selections)

        Case "outputShowHideColumns"
          ' Show/hide columns ignores the range, so it still works after
          ' SynchroniseOutputContextMenu was given Nothing and set no Tag.
          LookupColumnVisibility()

      End Select

    Catch ex As Exception
      _agora.Debug.Warning(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Builds the filter menu: lookup, a comparison operator parent with one checkable sub-item per
  ''' supported action, delete, and a template parent with open and save. Enabled, visible and
  ''' checked states are left to SynchroniseFilterContextMenu.
  ''' </summary>
  Private Sub InitialiseFilterContextMenu()
    ' Clearing first means a repeat call rebuilds the menu instead of appending duplicate items.
    _cmsFilter.Items.Clear()

    Dim mainMenuItem As ToolStripMenuItem
    Dim subMenuItem As ToolStripMenuItem

    ' Main Menu.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "filterLookup"
    mainMenuItem.Text = Translate("@LOOKUP")
    mainMenuItem.Image = _icons("lookup").ToBitmap
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsFilter.Items.Add(mainMenuItem)

    ' Main menu.
    Dim mainMenuItemOptionsComparisonOperator As ToolStripMenuItem
    ' The parent has no Click handler; only its sub-items act, each taking the range from its own
    ' Tag.
    mainMenuItemOptionsComparisonOperator = New ToolStripMenuItem
    mainMenuItemOptionsComparisonOperator.Name = "filterOptionsComparisonOperator"
    mainMenuItemOptionsComparisonOperator.Text = Translate("@FILTER_COMP_OP")
    _cmsFilter.Items.Add(mainMenuItemOptionsComparisonOperator)

    ' Sub menu.
    subMenuItem = New ToolStripMenuItem
    ' Sub-item names come from ConvertFilterActionToMenuItemName so the click handler and the
    ' checked-state logic find them by the same strings; the order added here is the order shown.
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.None)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.None)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThan)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThan)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThanOrEqual)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThanOrEqual)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.LessThan)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.LessThan)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.LessThanOrEqual)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.LessThanOrEqual)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.Like)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.Like)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.NotLike)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.NotLike)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    ' NotBetween is the action the synchroniser disables whenever a single-value field is
    ' selected.
    subMenuItem.Name = ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween)
    subMenuItem.Text = ConvertFilterActionToText(csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween)
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemComparisonOperatorClick
    mainMenuItemOptionsComparisonOperator.DropDownItems.Add(subMenuItem)

    ' Delete.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "filterDelete"
    mainMenuItem.Text = Translate("@DELETE")
    mainMenuItem.Image = _icons("delete").ToBitmap
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsFilter.Items.Add(mainMenuItem)

    ' Template.
    mainMenuItem = New ToolStripMenuItem
    ' Template items are wired to the general handler but have no Case there, and
    ' SynchroniseFilterContextMenu keeps the parent hidden.
    mainMenuItem.Name = "filterTemplate"
    mainMenuItem.Text = Translate("@TEMPLATE")
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsFilter.Items.Add(mainMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = "filterTemplateOpen"
    subMenuItem.Text = Translate("@OPEN")
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemClick
    mainMenuItem.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = "filterTemplateSave"
    subMenuItem.Text = Translate("@SAVE")
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemClick
    mainMenuItem.DropDownItems.Add(subMenuItem)

  End Sub

  ''' <summary>
  ''' Builds the output menu: key display, delete, a navigate parent with top, up, down and bottom,
  ''' then UDO, combinations and show/hide columns, split by two named separators that the
  ''' synchroniser looks up by Name.
  ''' </summary>
  Private Sub InitialiseOutputContextMenu()
    _cmsOutput.Items.Clear()

    Dim mainMenuItem As ToolStripMenuItem
    Dim subMenuItem As ToolStripMenuItem

    ' Key.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "outputKeyDisplay"
    ' Placeholder text; SynchroniseOutputContextMenu replaces it with the CodePath of the first
    ' selected output row.
    mainMenuItem.Text = "{key}"
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsOutput.Items.Add(mainMenuItem)

    ' Delete.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "outputDelete"
    mainMenuItem.Text = Translate("@DELETE")
    mainMenuItem.Image = _icons("delete").ToBitmap
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsOutput.Items.Add(mainMenuItem)

    ' Navigate.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "outputNavigate"
    mainMenuItem.Text = Translate("@SQL_NAVIGATE")
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsOutput.Items.Add(mainMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = "outputNavigateTop"
    subMenuItem.Text = Translate("@TOP")
    subMenuItem.Image = _icons("navigateTop").ToBitmap
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemClick
    mainMenuItem.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = "outputNavigateUp"
    subMenuItem.Text = Translate("@UP")
    subMenuItem.Image = _icons("navigateUp").ToBitmap
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemClick
    mainMenuItem.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = "outputNavigateDown"
    subMenuItem.Text = Translate("@DOWN")
    subMenuItem.Image = _icons("navigateDown").ToBitmap
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemClick
    mainMenuItem.DropDownItems.Add(subMenuItem)

    subMenuItem = New ToolStripMenuItem
    subMenuItem.Name = "outputNavigateBottom"
    subMenuItem.Text = Translate("@BOTTOM")
    subMenuItem.Image = _icons("navigateBottom").ToBitmap
    AddHandler subMenuItem.Click, AddressOf ContextMenuItemClick
    mainMenuItem.DropDownItems.Add(subMenuItem)

    ' Separator.
    Dim separator As ToolStripSeparator
    separator = New ToolStripSeparator
    separator.Name = "separatorOutputNonSpecificItems"
    _cmsOutput.Items.Add(separator)

    ' UDO.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "outputUDO"
    mainMenuItem.Text = Translate("@USER_DEF_OUTP")
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsOutput.Items.Add(mainMenuItem)

    ' Combinations.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "outputCombinations"
    mainMenuItem.Text = Translate("@COMBINATIONS")
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsOutput.Items.Add(mainMenuItem)

    ' Separator.
    separator = New ToolStripSeparator
    separator.Name = "separatorOutputShowHideColumns"
    _cmsOutput.Items.Add(separator)

    ' Show/Hide columns.
    mainMenuItem = New ToolStripMenuItem
    mainMenuItem.Name = "outputShowHideColumns"
    ' The ellipsis is appended after translation, so the translated text carries no trailing dots
    ' of its own.
    mainMenuItem.Text = Translate("@SHOWHIDE_COLS") & "..."
    AddHandler mainMenuItem.Click, AddressOf ContextMenuItemClick
    _cmsOutput.Items.Add(mainMenuItem)

  End Sub

  ''' <summary>
  ''' Sets enabled, visible, checked and Tag on the comparison operator parent and its sub-items for
  ''' the selected filter rows.
  ''' </summary>
  Private Sub SynchroniseFilterContextMenuComparisonOperators(ByVal selections As CommonDataGridViewCellRange)
    Dim mainMenuItem As ToolStripMenuItem = CType(_cmsFilter.Items.Item("filterOptionsComparisonOperator"), ToolStripMenuItem)
    ' The range goes on the parent here and on each sub-item further down, because the click
    ' handler reads it from the sub-item actually clicked.
    mainMenuItem.Tag = selections

    ' With no rows, the whole submenu stays visible but disabled, with Default shown checked.
    If selections.RowCount = 0 Then
      mainMenuItem.Enabled = False
      mainMenuItem.Visible = True

      For i As Integer = 0 To mainMenuItem.DropDownItems.Count - 1
        Dim menuItem As ToolStripMenuItem = CType(mainMenuItem.DropDownItems.Item(i), ToolStripMenuItem)
        menuItem.Enabled = False
        menuItem.Visible = True
        ' This literal is the name ConvertFilterActionToMenuItemName returns for None, BracketOpen
        ' and BracketClose.
        menuItem.Checked = mainMenuItem.DropDownItems.Item(i).Name = "filterOptionsComparisonOperatorNone"
      Next
      Exit Sub
    End If

    ' Get items.
    Dim theFilters As New List(Of qdFilterItem)
    For row As Integer = selections.FromRowIndex To selections.ToRowIndex
      theFilters.Add(FilterItemGet(row))
    Next

    ' action and defaultAction hold menu item names, not enum values, so they compare directly
    ' with each sub-item's Name.
    Dim action As String = ""
    Dim available As Boolean = False
    Dim availableActions As New List(Of String)
    ' Names in this list are disabled when a single-value field is involved; it holds only the
    ' NotBetween name.
    availableActions.Add(ConvertFilterActionToMenuItemName(csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween))
    ' This branch takes a selection of several rows; the empty case returned above, so
    ' theFilters(0) is relied on to exist.
    If theFilters.Count <> 1 Then
      ' Multiple items is more complicated.
      ' Default action is what appears first in the list. If its unique in all of the selected items then use it.
      Dim defaultAction As String = ConvertFilterActionToMenuItemName(theFilters(0).Action)
      Dim isSingleValue As Boolean = False
      For i As Integer = 0 To theFilters.Count - 1
        Select Case theFilters(i).Category
          Case FilterItemStyle.Normal, FilterItemStyle.Mandatory
            available = True
            action = ConvertFilterActionToMenuItemName(theFilters(i).Action)
            ' Sticky flag: one single-value filter anywhere in the selection restricts the
            ' operators offered for all of them.
            If Not isSingleValue Then
              ' Find out if any item is single value, make all invalid
              isSingleValue = theFilters(i).IsSingleValueField
            End If
          ' Any row outside Normal and Mandatory disables the whole submenu for this selection and
          ' stops the scan.
          Case Else
            available = False
            Exit For
        End Select
        ' Runs for each Normal or Mandatory row; it is skipped once Exit For has left the loop.
        If action <> defaultAction Then
          defaultAction = ""
        End If
      Next
      mainMenuItem.Enabled = available
      mainMenuItem.Visible = True
      ' Sub-items are refreshed only when available; otherwise they keep their previous state and
      ' Tag behind the disabled parent.
      If available Then
        For i As Integer = 0 To mainMenuItem.DropDownItems.Count - 1
          Dim menuItem As ToolStripMenuItem = CType(mainMenuItem.DropDownItems.Item(i), ToolStripMenuItem)
          If isSingleValue Then
            menuItem.Enabled = Not availableActions.Contains(menuItem.Name)
          Else
            menuItem.Enabled = True
          End If

          menuItem.Visible = True
          ' Checks the action shared by every selected row, or nothing when defaultAction was
          ' cleared.
          menuItem.Checked = menuItem.Name = defaultAction
          menuItem.Tag = selections
        Next
      End If
    Else
      ' Single row: only Normal and Mandatory filters get an operator; any other category leaves
      ' available False and the parent disabled.
      Select Case theFilters(0).Category
        Case FilterItemStyle.Normal, FilterItemStyle.Mandatory
          available = True
          action = ConvertFilterActionToMenuItemName(theFilters(0).Action)
      End Select
      mainMenuItem.Enabled = available
      mainMenuItem.Visible = True
      If available Then
        For i As Integer = 0 To mainMenuItem.DropDownItems.Count - 1
          Dim menuItem As ToolStripMenuItem = CType(mainMenuItem.DropDownItems.Item(i), ToolStripMenuItem)
          If theFilters(0).IsSingleValueField Then
            menuItem.Enabled = Not availableActions.Contains(menuItem.Name)
          Else
            menuItem.Enabled = True
          End If

          menuItem.Visible = True
          ' Example: a LessThan filter checks the LessThan item, while a BracketOpen filter maps
          ' to the None name and checks Default.
          menuItem.Checked = menuItem.Name = action
          menuItem.Tag = selections
        Next
      End If
    End If
  End Sub

  ''' <summary>
  ''' Maps an action to the Name of its sub-item; the builder, the click handler and the
  ''' checked-state logic all depend on these strings. Actions not listed return an empty string,
  ''' which equals no item's Name, so nothing gets checked.
  ''' </summary>
  Private Function ConvertFilterActionToMenuItemName(ByVal action As csDtoQuery.LS_QUERY_FILTER_ACTION) As String
    Select Case action
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.None,
           csDtoQuery.LS_QUERY_FILTER_ACTION.BracketClose,
           csDtoQuery.LS_QUERY_FILTER_ACTION.BracketOpen
        ' Brackets aren't relevant for multiple filters, set comparison operator as none.
        Return "filterOptionsComparisonOperatorNone"

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL
        Return "filterOptionsComparisonOperatorNotEqual"

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThan
        Return ("filterOptionsComparisonOperatorGreaterThan")

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThanOrEqual
        Return ("filterOptionsComparisonOperatorGreaterThanOrEqual")

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.LessThan
        Return ("filterOptionsComparisonOperatorLessThan")

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.LessThanOrEqual
        Return ("filterOptionsComparisonOperatorLessThanOrEqual")

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.Like
        Return ("filterOptionsComparisonOperatorLike")

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.NotLike
        Return ("filterOptionsComparisonOperatorNotLike")

      Case csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween
        Return "filterOptionsComparisonOperatorNotBetween"

      Case Else
        Return ""
    End Select
  End Function

  ''' <summary>
  ''' Gives the translated caption for each action's sub-item; None and both brackets share the
  ''' Default caption, and unlisted actions leave the Select and get an empty caption.
  ''' </summary>
  Private Function ConvertFilterActionToText(ByVal action As csDtoQuery.LS_QUERY_FILTER_ACTION) As String
    Select Case action
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.None,
           csDtoQuery.LS_QUERY_FILTER_ACTION.BracketClose,
           csDtoQuery.LS_QUERY_FILTER_ACTION.BracketOpen
        Return Translate("@DEFAULT")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL
        Return Translate("@BGT_OPNE")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThan            ' >
        Return Translate("@BGT_OPGT")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.GreaterThanOrEqual     ' >=
        Return Translate("@BGT_OPGE")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.LessThan               ' <
        Return Translate("@BGT_OPLT")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.LessThanOrEqual        ' <=
        Return Translate("@BGT_OPLE")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.Like
        Return Translate("@BGT_OPLIKE")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.NotLike
        Return Translate("@BGT_OPLIKENOT")
      Case csDtoQuery.LS_QUERY_FILTER_ACTION.NotBetween
        Return Translate("@IS_BETWNOT")
    End Select
    Return ""
  End Function

  ''' <summary>
  ''' Refreshes the whole filter menu for the selected rows before it opens, storing the range in
  ''' each top-level item's Tag.
  ''' </summary>
  Private Sub SynchroniseFilterContextMenu(ByVal selections As CommonDataGridViewCellRange)
    ' Lookup.
    Dim itemMain As ToolStripItem = _cmsFilter.Items.Item("filterLookup")
    ' Lookup needs exactly one row because its handler uses only FromRowIndex.
    itemMain.Enabled = (selections.RowCount = 1)
    itemMain.Visible = True
    itemMain.Tag = selections

    ' Comparison Operator.
    SynchroniseFilterContextMenuComparisonOperators(selections)

    ' Delete.
    itemMain = _cmsFilter.Items.Item("filterDelete")

    ' Delete is offered when at least one selected row is Normal; Mandatory rows alone leave it
    ' disabled. Example: rows Mandatory then Normal enable it at the second row and stop the scan.
    Dim available As Boolean = False
    For i As Integer = selections.FromRowIndex To selections.ToRowIndex
      If FilterItemGet(i).Category = FilterItemStyle.Normal Then
        available = True
        Exit For
      End If
    Next
    itemMain.Enabled = available
    itemMain.Visible = True
    itemMain.Tag = selections

    ' Template.
    itemMain = _cmsFilter.Items.Item("filterTemplate")
    ' The template items are hidden and disabled on every call.
    itemMain.Enabled = False
    itemMain.Visible = False
    itemMain.Tag = selections
  End Sub

  ''' <summary>
  ''' Refreshes the output menu; Nothing means there is no selected output block, and any other
  ''' value is the selected block of rows.
  ''' </summary>
  Private Sub SynchroniseOutputContextMenu(ByVal selections As CommonDataGridViewCellRange)
    If selections Is Nothing Then
      ' Without a selection, row-specific items are hidden, UDO, combinations and their separator
      ' stay visible but disabled, only show/hide columns can be used, and no Tag is set.
      For Each itemMain As ToolStripItem In _cmsOutput.Items
        Select Case itemMain.Name
          Case "outputUDO",
               "outputCombinations",
               "separatorOutputShowHideColumns"
            itemMain.Enabled = False
            itemMain.Visible = True
          Case "outputShowHideColumns"
            itemMain.Enabled = True
            itemMain.Visible = True
          Case Else
            itemMain.Visible = False
        End Select
      Next
    Else

      ' Each item is set Visible again in this branch because an earlier call with Nothing may
      ' have hidden it.
      Dim itemMain As ToolStripItem = _cmsOutput.Items.Item("outputKeyDisplay")
      itemMain.Enabled = False
      itemMain.Visible = True
      ' Shows the CodePath of the first selected row; the item is disabled, so it acts as a label,
      ' not a command.
      itemMain.Text = OutputItemGet(selections.FromRowIndex).CodePath
      itemMain.Tag = selections

      itemMain = _cmsOutput.Items.Item("outputDelete")
      itemMain.Enabled = True
      itemMain.Visible = True
      itemMain.Tag = selections

      ' mainMenuItem and itemMain both point at the navigate parent; the typed reference is needed
      ' to reach DropDownItems.
      Dim mainMenuItem As ToolStripMenuItem = CType(_cmsOutput.Items.Item("outputNavigate"), ToolStripMenuItem)

      itemMain = _cmsOutput.Items.Item("outputNavigate")
      itemMain.Enabled = True
      itemMain.Visible = True
      itemMain.Tag = selections

      Dim subMenu As ToolStripItem = mainMenuItem.DropDownItems("outputNavigateTop")
      ' Top and Up are disabled when the block already starts at row 0.
      subMenu.Enabled = (selections.FromRowIndex <> 0)
      subMenu.Visible = True
      subMenu.Tag = selections

      subMenu = mainMenuItem.DropDownItems("outputNavigateUp")
      subMenu.Enabled = (selections.FromRowIndex <> 0)
      subMenu.Visible = True
      subMenu.Tag = selections

      subMenu = mainMenuItem.DropDownItems("outputNavigateDown")
      ' Down and Bottom are disabled when the block already ends at the grid's last row. Example:
      ' with 5 rows and rows 3 to 4 selected, ToRowIndex 4 equals RowCount - 1, so only Top and Up
      ' stay enabled.
      subMenu.Enabled = (selections.ToRowIndex <> Me.dgvOutput.RowCount - 1)
      subMenu.Visible = True
      subMenu.Tag = selections

      subMenu = mainMenuItem.DropDownItems("outputNavigateBottom")
      subMenu.Enabled = (selections.ToRowIndex <> Me.dgvOutput.RowCount - 1)
      subMenu.Visible = True
      subMenu.Tag = selections

      itemMain = _cmsOutput.Items.Item("separatorOutputNonSpecificItems")
      itemMain.Enabled = False
      itemMain.Visible = True

      ' UDO and combinations are shown disabled in both branches.
      itemMain = _cmsOutput.Items.Item("outputUDO")
      itemMain.Enabled = False
      itemMain.Visible = True
      itemMain.Tag = selections

      itemMain = _cmsOutput.Items.Item("outputCombinations")
      itemMain.Enabled = False
      itemMain.Visible = True
      itemMain.Tag = selections

      itemMain = _cmsOutput.Items.Item("separatorOutputShowHideColumns")
      itemMain.Enabled = False
      itemMain.Visible = True

      itemMain = _cmsOutput.Items.Item("outputShowHideColumns")
      itemMain.Enabled = True
      itemMain.Visible = True
      itemMain.Tag = selections

    End If
  End Sub


#End Region

End Class

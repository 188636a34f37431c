' Implements a lookup dialog that lists the possible values of a field picked in a tree and writes
' a filter expression on that field into the shared SQL editor. The constructor keeps the shared
' clsCommon and the picked TreeNode. The Load handler builds a scratch query from the current
' filter and the mandatory filters, checks the field's filter mode, and calls LoadLookupValues,
' which fetches the lookup and hands it to DisplayLookup to fill either the tree or the list. On
' OK or a double-click, cmdOK_Click turns the selection into an =, IN or BETWEEN clause quoted by
' SqlLiteral, passes it to pUserCtrlSQLEditor.EditCtrlSetText and disposes the form, as most
' failure paths also do.
Imports Agora.Fenteno.SQL.common
Imports Agora.Engine

Public Class frmLookup

    ''' <summary>
    ''' Shared context. Lookup services, culture texts, debug reporting, the current query and the
    ''' SQL editor are all reached through it.
    ''' </summary>
    Dim clsCommon As clsCommon
    ''' <summary>
    ''' Tree node the caller picked. Its Tag must hold a clsNodeProperties describing the field
    ''' being filtered.
    ''' </summary>
    Dim selectedTNode As TreeNode
    ''' <summary>
    ''' Properties of the picked field. Its CodePath becomes the bracketed column name in every
    ''' filter clause built by cmdOK_Click.
    ''' </summary>
    Private SelectedFieldItem As clsNodeProperties = New clsNodeProperties
    ''' <summary>
    ''' Scratch query built in frmLookup_Load and read by LoadLookupValues. It is set to Nothing
    ''' once the values are loaded.
    ''' </summary>
    Private QueryTmp As New csDtoQueryItem
    Public Cancelled As Boolean = True
    Public ProductCode As String = ""
    Public ProductDescription As String = ""

    ''' <summary>
    ''' Both arguments are typed Object and cast here, so a classobj that is not a clsCommon, or a
    ''' TnodeObj that is not a TreeNode, throws an InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal classobj As Object, ByVal TnodeObj As Object)

        MyBase.New()

        Me.clsCommon = CType(classobj, clsCommon)
        Me.selectedTNode = CType(TnodeObj, TreeNode)
        ' With no node there is no field to look up, so the form is disposed before
        ' InitializeComponent and never builds its controls.
        If Me.selectedTNode Is Nothing Then
            Dispose()
            Exit Sub
        End If
        Me.SelectedFieldItem = CType(Me.selectedTNode.Tag, clsNodeProperties)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmCancel_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles cmCancel.Click

        Try
            ' Lets pending messages run before the form closes.
            Application.DoEvents()
            Me.Close()

        Catch ex As Exception
            ' Err.Description carries the message of the caught exception.
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub
    ''' <summary>
    ''' Fills the visible control from Lookup according to its Category. Hierarchy categories use
    ''' TreeLookupList and hide lvLookupList. Dynamic, period, field, none and balance categories
    ''' use lvLookupList and hide the tree. Each hierarchy node's Tag gets a HierarchyProperties
    ''' that copies the item's codes and the picked field's CodePath and categories, so later
    ''' expansion and selection can work from the node alone.
    ''' </summary>
    Private Sub DisplayLookup(ByRef Lookup As csDtoLookup)
        Dim li As ListViewItem
        Dim ti As TreeNode
        Dim tia As TreeNode
        Dim tib As TreeNode
        Dim i As Integer
        Dim j As Integer
        Dim clsTAG As clsNodeProperties = New clsNodeProperties
        Dim hp As HierarchyProperties
        Dim hpa As HierarchyProperties
        Dim hpb As HierarchyProperties
        Dim lookupListh As csDtoLookupHierarchyList
        Dim lookupList As csDtoLookupDynamicList
        Dim lookupListFixed As csDtoLookupFixedList
        Dim iDepth As Short
        ' Holds the last node added at each depth, 0 to 20, while a flat list with depths is
        ' rebuilt as a tree.
        Dim hDepth(20) As TreeNode
        Dim lookupListPeriod As csDtoLookupPeriodList
        Dim PeriodDisplay As String = ""

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        'Populate Elements

        Try
            Me.Text = Lookup.Title
            Select Case Lookup.Category
                ' Every item becomes a root node. Its children are loaded only when the node is
                ' expanded, through tvLookupList_BeforeExpand.
                Case LS_LOOKUP_CATEGORY.LOOKUP_CATEGORY_HIERARCHY_AUTOEXPAND_DOMAIN
                    TreeLookupList.Visible = True
                    lvLookupList.Visible = False
                    lookupListh = CType(Lookup.Details, csDtoLookupHierarchyList)
                    clsTAG = CType(Me.selectedTNode.Tag, clsNodeProperties)
                    For i = 0 To UBound(lookupListh.Item)
                        System.Windows.Forms.Application.DoEvents()
                        With lookupListh.Item(i)
                            ti = New TreeNode
                            hp = New HierarchyProperties
                            tia = New TreeNode
                            ' The ".." node is a placeholder child. It gives the root an expand
                            ' button before any real children exist.
                            ti.Text = ".."

                            With lookupListh.Item(i)
                                tib = Me.TreeLookupList.Nodes.Add(.Value(0))
                                hp.ParentCode = .ParentCode
                                hp.ChildCode = .ChildCode
                                hp.FilterCode = .FilterCode
                                hp.SelectedCodePath = clsTAG.CodePath
                                hp.Value0 = .Value(0)
                                hp.Value1 = .Value(1)
                                hp.ParentID = .ParentID
                                hp.Category = clsTAG.Category
                                hp.LookupCategory = clsTAG.LookupCategory
                                tib.Tag = hp
                                'To avoid Account in <All> then has child
                                If Not .Value(0) = "<ALL>" Then
                                    tib.Nodes.AddRange(New TreeNode() {ti})
                                End If
                            End With
                        End With
                    Next i

                ' Items arrive in order with a Depth, and each item must come after its parent.
                ' Example: depths 0,1,1,2,0 give root R1, two children of R1, a grandchild under
                ' the second child, then a new root R2. Depth must stay within 0 to 20, the bounds
                ' of hDepth.
                Case LS_LOOKUP_CATEGORY.LOOKUP_CATEGORY_HIERARCHY_NONE_EXPAND_DOMAIN
                    TreeLookupList.Visible = True
                    lvLookupList.Visible = False
                    lookupListh = CType(Lookup.Details, csDtoLookupHierarchyList)
                    clsTAG = CType(Me.selectedTNode.Tag, clsNodeProperties)

                    For i = 0 To UBound(lookupListh.Item)
                        iDepth = lookupListh.Item(i).Depth
                        Select Case iDepth
                            Case 0
                                tia = New TreeNode
                                hpa = New HierarchyProperties
                                tib = New TreeNode

                                With lookupListh.Item(i)
                                    ti = New TreeNode

                                    hpa.ParentCode = .ParentCode
                                    hpa.ChildCode = .ChildCode
                                    hpa.FilterCode = .FilterCode
                                    hpa.SelectedCodePath = clsTAG.CodePath
                                    hpa.Value0 = .Value(0)
                                    hpa.Value1 = .Value(1)
                                    hpa.ParentID = .ParentID
                                    hpa.Category = clsTAG.Category
                                    hpa.LookupCategory = clsTAG.LookupCategory
                                    ti.Tag = hpa
                                    ti.Text = .Value(0)
                                    Me.TreeLookupList.Nodes.AddRange(New TreeNode() {ti})
                                    ' Records this root as the parent for the following depth-1
                                    ' items.
                                    hDepth(iDepth) = ti
                                End With
                            Case Else
                                tia = New TreeNode
                                hpa = New HierarchyProperties
                                tib = New TreeNode
                                tia.Text = ".."

                                With lookupListh.Item(i)
                                    ti = New TreeNode

                                    hpa.ParentCode = .ParentCode
                                    hpa.ChildCode = .ChildCode
                                    hpa.FilterCode = .FilterCode
                                    hpa.SelectedCodePath = clsTAG.CodePath
                                    hpa.Value0 = .Value(0)
                                    hpa.Value1 = .Value(1)
                                    hpa.ParentID = .ParentID
                                    hpa.Category = clsTAG.Category
                                    hpa.LookupCategory = clsTAG.LookupCategory
                                    ti.Tag = hpa
                                    ti.Text = .Value(0)
                                    ' Attaches the node to the most recent node one level up.
                                    ' hDepth(iDepth - 1) must already be set, so a depth can only
                                    ' be reached after its parent level.
                                    hDepth(iDepth - 1).Nodes.AddRange(New TreeNode() {ti})
                                    ' Replaces the previous node at this depth, so later deeper
                                    ' items hang under this one.
                                    hDepth(iDepth) = ti
                                End With
                        End Select
                    Next

                ' The details are read as a csDtoLookupFixedList. Column widths are divided by 14,
                ' so a width of 1400 gives a 100-pixel column.
                Case LS_LOOKUP_CATEGORY.LOOKUP_CATEGORY_DYNAMIC_DOMAIN
                    lvLookupList.Visible = True
                    TreeLookupList.Visible = False
                    lookupListFixed = CType(Lookup.Details, csDtoLookupFixedList)
                    For i = 0 To UBound(lookupListFixed.Columns.Item)
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        System.Windows.Forms.Application.DoEvents()
                        With lookupListFixed.Columns.Item(i)
                            lvLookupList.Columns.Add(.Description, CInt(.Width / 14), HorizontalAlignment.Left)
                        End With
                    Next
                    For i = 0 To UBound(lookupListFixed.Item)
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        System.Windows.Forms.Application.DoEvents()
                        With lookupListFixed.Item(i)
                            ' The first value becomes the row text and the remaining values become
                            ' subitems. The Tag keeps the FilterCode, which cmdOK_Click quotes
                            ' into the filter.
                            li = Me.lvLookupList.Items.Add(.Value(0))
                            li.Tag = .FilterCode
                            For j = 1 To UBound(.Value)
                                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                                System.Windows.Forms.Application.DoEvents()
                                li.SubItems.Add(.Value(j))
                            Next j
                        End With
                    Next i

                Case LS_LOOKUP_CATEGORY.LS_LO_PERIOD

                    lvLookupList.Visible = True
                    TreeLookupList.Visible = False
                    lookupListPeriod = CType(Lookup.Details, csDtoLookupPeriodList)

                    ' A single fixed column. Each row shows PeriodDisplay and keeps Period in its
                    ' Tag, so the filter uses Period rather than the shown text.
                    lvLookupList.Columns.Add("Period", 300, HorizontalAlignment.Left)
                    For i = 0 To UBound(lookupListPeriod.ValueList.Item)
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        System.Windows.Forms.Application.DoEvents()
                        With lookupListPeriod.ValueList.Item(i)
                            li = Me.lvLookupList.Items.Add(.PeriodDisplay)
                            li.Tag = .Period
                        End With
                    Next i

                ' Nothing is displayed for a date lookup.
                Case LS_LOOKUP_CATEGORY.LS_LO_DATE

                Case LS_LOOKUP_CATEGORY.LOOKUP_CATEGORY_FIELD, LS_LOOKUP_CATEGORY.LOOKUP_CATEGORY_NONE_DOMAIN, LS_LOOKUP_CATEGORY.LS_LO_BALANCE
                    lvLookupList.Visible = True
                    TreeLookupList.Visible = False
                    lookupList = CType(Lookup.Details, csDtoLookupDynamicList)
                    ' A Nothing Details means no values are available, so the user is told and the
                    ' form is disposed.
                    If lookupList Is Nothing Then
                        MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@LOOKUP_NO_AVAL"), MsgBoxStyle.Information, "Datalink SQL")
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        System.Windows.Forms.Application.DoEvents()
                        Me.Dispose()
                        Exit Sub
                    End If
                    ' Columns and rows are built the same way as for the dynamic domain above.
                    For i = 0 To UBound(lookupList.Columns.Item)
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        System.Windows.Forms.Application.DoEvents()
                        With lookupList.Columns.Item(i)
                            lvLookupList.Columns.Add(.Description, CInt(.Width / 14), HorizontalAlignment.Left)
                        End With
                    Next
                    For i = 0 To UBound(lookupList.Item)
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        System.Windows.Forms.Application.DoEvents()
                        With lookupList.Item(i)
                            li = Me.lvLookupList.Items.Add(.Value(0))
                            li.Tag = .FilterCode
                            For j = 1 To UBound(.Value)
                                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                                System.Windows.Forms.Application.DoEvents()
                                li.SubItems.Add(.Value(j))
                            Next j
                        End With
                    Next i
                ' Any other category is reported as having no lookup, and the form is disposed.
                Case Else
                    MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@LOOKUP_NO_AVAL"), MsgBoxStyle.Information, "Datalink SQL")
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    System.Windows.Forms.Application.DoEvents()
                    Me.Dispose()
            End Select
            Me.Cursor = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' Errors are reported with the full type and method name, and the application-wide
            ' wait cursor is turned off.
            Me.clsCommon.poAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()
        End Try
    End Sub
    ''' <summary>
    ''' ListView.Clear removes columns as well as items, so every load rebuilds its columns. Details
    ''' view is needed for those columns to appear.
    ''' </summary>
    Private Sub DisplayClear()
        Try
            Me.lvLookupList.Clear()
            Me.lvLookupList.View = System.Windows.Forms.View.Details
            Me.TreeLookupList.Nodes.Clear()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub
    ''' <summary>
    ''' Asks the engine for the lookup of the picked field, using the scratch query and the field's
    ''' CodePath, then displays the csDtoLookup that was passed in. The wait cursor stays on for the
    ''' whole call and is turned off on every path.
    ''' </summary>
    Private Sub LoadLookupValues()

        Dim qfblist As csDtoQueryFeedBackList
        Dim LookupTmp As csDtoLookup
        Dim QueryLookupTmp As New csDtoQueryItem
        Dim i As Integer

        Try

            LookupTmp = New csDtoLookup
            i = 0
            Call DisplayClear()
            System.Windows.Forms.Application.UseWaitCursor = True
            System.Windows.Forms.Application.DoEvents()
            qfblist = clsCommon.poAgora.Fenteno.Query.FieldLookupGet(Me.QueryTmp, Me.SelectedFieldItem.CodePath, LookupTmp)
            ' Any feedback item is treated as a failure: the user sees the no-lookup message and
            ' the form is disposed without displaying anything.
            If qfblist.Item IsNot Nothing Then
                MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@LOOKUP_NO_AVAL"), MsgBoxStyle.Information, "Datalink SQL")
                System.Windows.Forms.Application.UseWaitCursor = False
                System.Windows.Forms.Application.DoEvents()
                Me.Dispose()
                Exit Sub
            Else
                Call Me.DisplayLookup(LookupTmp)
                System.Windows.Forms.Application.UseWaitCursor = False
                System.Windows.Forms.Application.DoEvents()
            End If

        Catch ex As Exception
            Me.clsCommon.poAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()

        End Try
    End Sub
    ''' <summary>
    ''' Prepares the scratch query, checks the field, then loads the values. The form is disposed
    ''' instead of shown when there is no current query, when field details return feedback, or when
    ''' the field allows no filter.
    ''' </summary>
    Private Sub frmLookup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim LookupTmp As csDtoLookup
        Dim FBListTmp As csDtoQueryFeedBackList
        Dim FieldDef As csDtoFieldItem = Nothing
        Dim i As Integer
        Dim t As Integer = 0
        Dim qfblist As csDtoQueryFeedBackList
        Dim flist As csDtoFieldList = Nothing
        Dim ss As Object = Nothing

        Dim common As New Agora.CommonUI.GeneralLookup(Me.clsCommon.poAgora)

        Try
            ' Re-reads the field from the node, because the query below is built from its
            ' ProductCode and TableInternalCode.
            SelectedFieldItem = CType(selectedTNode.Tag, clsNodeProperties)
            QueryTmp = New csDtoQueryItem(CType(Me.clsCommon.pQueryMode, csDtoQuery.LS_QUERY_MODE), _
                SelectedFieldItem.ProductCode, SelectedFieldItem.TableInternalCode)

            If Me.clsCommon.pQuery Is Nothing Then
                Me.Dispose()
                Exit Sub
            End If

            ' Only the first filter of the current query, with its first value, is carried into
            ' the scratch query.
            If Me.clsCommon.pQuery.FilterList IsNot Nothing Then
                If Me.clsCommon.pQuery.FilterList.Item IsNot Nothing Then
                    Me.QueryTmp.FilterList.Add(Me.clsCommon.pQuery.FilterList.Item(0).CodePath, Me.clsCommon.pQuery.FilterList.Item(0).Value(0))
                End If
            End If

            ' Each mandatory filter is added with its first default value. An empty default
            ' becomes "<ALL>", so the lookup query always carries every mandatory filter.
            qfblist = clsCommon.poAgora.Fenteno.Query.MandatoryFiltersGet(Me.QueryTmp, False, flist)
            If qfblist IsNot Nothing Then
                If flist IsNot Nothing Then
                    If flist.Item IsNot Nothing Then
                        For t = 0 To UBound(flist.Item)
                            If Not flist.Item(t).DefaultValue(0) = "" Then
                                Me.QueryTmp.FilterList.Add(flist.Item(t).CodePath, flist.Item(t).DefaultValue(0))
                            Else
                                Me.QueryTmp.FilterList.Add(flist.Item(t).CodePath, "<ALL>")
                            End If
                        Next
                    End If
                End If
            End If

            FBListTmp = clsCommon.poAgora.Fenteno.Query.FieldDetailsGet(QueryTmp, SelectedFieldItem.CodePath, FieldDef)

            ' Feedback from FieldDetailsGet shows one message per item, and the form is then
            ' disposed.
            If FBListTmp.Item IsNot Nothing Then
                For i = 0 To UBound(FBListTmp.Item)
                    MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@LOOKUP_NO_AVAL"), MsgBoxStyle.Exclamation, "Datalink SQL")
                Next
                Me.Dispose()
                Exit Sub
            Else

                ' Disable Multiselect if Field Element SINGLESELECT
                If FieldDef.Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.LS_FIELD_FILTER_MODE_SINGLESE Then
                    Me.lvLookupList.MultiSelect = False
                ElseIf FieldDef.Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.LS_FIELD_FILTER_MODE_MULTISE Then
                    Me.lvLookupList.MultiSelect = True
                ElseIf FieldDef.Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.LS_FIELD_FILTER_MODE_NOFILTER Then
                    Me.Dispose()
                    Exit Sub
                End If

                ' Clears the label that tvLookupList_NodeMouseClick later fills with the clicked
                ' node's FilterCode.
                Me.lblFilterCode.Text = ""
                Call Me.LoadLookupValues()
                Me.QueryTmp = Nothing


                ' Translation runs after loading, so it covers the form's texts as they stand at
                ' this point.
                Me.clsCommon.poAgora.Culture.TransWindowsForm(Me)
            End If


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub
    ''' <summary>
    ''' A node is filled when it expands, unless its Category is
    ''' LOOKUP_CATEGORY_HIERARCHY_NONE_BALANCE. The work is left to clsCommon.PopulateLookupList,
    ''' which is given the node itself.
    ''' </summary>
    Private Sub tvLookupList_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeLookupList.BeforeExpand
        Dim hp As New HierarchyProperties
        Try

            hp = CType(e.Node.Tag, HierarchyProperties)
            If hp.Category = LS_LOOKUP_CATEGORY.LOOKUP_CATEGORY_HIERARCHY_NONE_BALANCE Then
                Exit Sub
            Else
                Me.clsCommon.PopulateLookupList(e.Node)
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub
    ''' <summary>
    ''' Shows the clicked node's FilterCode.
    ''' </summary>
    Private Sub tvLookupList_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeLookupList.NodeMouseClick
        Dim hp As New HierarchyProperties
        Try

            hp = CType(e.Node.Tag, HierarchyProperties)
            Me.lblFilterCode.Text = hp.FilterCode
            hp = Nothing

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub
    ''' <summary>
    ''' Handles the OK button and double-clicks on either view. A list selection is checked first.
    ''' For more than one selected row, the Index values are compared in collection order:
    ''' consecutive indices give BETWEEN, and any gap gives IN. Example: indices 3,4,5 give
    ''' contiguous, while 3,4,7 turn non-contiguous at 7 and stop checking. One row gives "=".
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles cmdOK.Click, lvLookupList.DoubleClick, TreeLookupList.DoubleClick

        Dim i As Integer = 0
        Dim FilterCode As String = ""
        Dim FilterCodeIN As String = ""
        Dim FilterCodeBETWEEN As String = ""
        Dim PreviousIndex As Integer = 0
        Dim SelectedMode As SelectedMode = SelectedMode.MODE_SINGLE
        Dim hp As HierarchyProperties

        Try

            ' Nothing selected in either view leaves the form open with a message.
            If Me.TreeLookupList.SelectedNode Is Nothing And Me.lvLookupList.SelectedItems.Count = 0 Then
                MsgBox(clsCommon.poAgora.Culture.TransMes("@ONE_MUST_GEN", clsCommon.poAgora.Culture.TransMes("@ITEM_FIELD")), MsgBoxStyle.Exclamation, "Datalink SQL")
                Exit Sub
            End If


            'Populate Elements
            If Me.lvLookupList.SelectedItems.Count <> 0 Then
                If Me.lvLookupList.SelectedItems.Count > 1 Then
                    For i = 0 To Me.lvLookupList.SelectedItems.Count - 1
                        If i = 0 Then
                            PreviousIndex = Me.lvLookupList.SelectedItems(i).Index
                        Else
                            If PreviousIndex + 1 = Me.lvLookupList.SelectedItems(i).Index Then
                                SelectedMode = SelectedMode.MODE_CONTIGUOUS
                            Else
                                SelectedMode = SelectedMode.MODE_NONCONTIGUOUS
                                Exit For
                            End If
                            PreviousIndex = Me.lvLookupList.SelectedItems(i).Index
                        End If
                    Next
                End If

                If SelectedMode = SelectedMode.MODE_SINGLE Then
                    ' Example: CodePath X and tag ABC give [X]='ABC'. There are no spaces around
                    ' "=", unlike the tree branch below.
                    FilterCode = _
                      FilterCode & "[" & SelectedFieldItem.CodePath & "]" & "=" & SqlLiteral(CStr(Me.lvLookupList.SelectedItems(0).Tag))

                    Me.clsCommon.pUserCtrlSQLEditor.EditCtrlSetText(FilterCode)
                    Dispose()
                ElseIf SelectedMode = SelectedMode.MODE_NONCONTIGUOUS Then
                    FilterCode = "[" & SelectedFieldItem.CodePath & "]" & " " & "IN ("
                    For i = 0 To Me.lvLookupList.SelectedItems.Count - 1
                        FilterCodeIN = FilterCodeIN & SqlLiteral(CStr(Me.lvLookupList.SelectedItems(i).Tag)) & ", "
                    Next
                    ' Trim drops the trailing space and Mid drops the last comma. Example: "'A',
                    ' 'B', " becomes "'A', 'B'", giving [X] IN ('A', 'B').
                    FilterCodeIN = Mid(Trim(FilterCodeIN), 1, Len(Trim(FilterCodeIN)) - 1)
                    FilterCode = FilterCode & FilterCodeIN & ")"

                    Me.clsCommon.pUserCtrlSQLEditor.EditCtrlSetText(FilterCode)
                    Dispose()
                ElseIf SelectedMode = SelectedMode.MODE_CONTIGUOUS Then
                    FilterCode = "[" & SelectedFieldItem.CodePath & "]" & " " & "BETWEEN "

                    ' The bounds are the tags of the first and last selected rows. Example: [X]
                    ' BETWEEN 'A' AND 'C'.
                    FilterCodeBETWEEN = SqlLiteral(CStr(Me.lvLookupList.SelectedItems(0).Tag))

                    FilterCodeIN = SqlLiteral(CStr(Me.lvLookupList.SelectedItems(Me.lvLookupList.SelectedItems.Count - 1).Tag))

                    FilterCode = FilterCode & FilterCodeBETWEEN & " " & "AND" & " " & FilterCodeIN

                    Me.clsCommon.pUserCtrlSQLEditor.EditCtrlSetText(FilterCode)
                    Dispose()
                End If

            End If

            ' A tree selection filters on the node's FilterCode from its HierarchyProperties,
            ' giving for example [X] = 'ABC'.
            If Not Me.TreeLookupList.SelectedNode Is Nothing Then
                hp = New HierarchyProperties
                hp = CType(Me.TreeLookupList.SelectedNode.Tag, HierarchyProperties)

                FilterCode = _
                  "[" & SelectedFieldItem.CodePath & "]" & " = " & SqlLiteral(hp.FilterCode)

                Me.clsCommon.pUserCtrlSQLEditor.EditCtrlSetText(FilterCode)
                hp = Nothing
                Dispose()
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' A code as a literal of the engine's SQL, whose grammar (FENTENO-SQL.cgt) knows no escape:
    ''' a code that holds a single quote goes between double quotes, O'Neil as "O'Neil".
    ''' </summary>
    Friend Shared Function SqlLiteral(ByVal Code As String) As String
        ' Only single quotes are checked, and an empty code gives ''.
        If InStr(Code, "'") <> 0 Then Return """" & Code & """"
        Return "'" & Code & "'"
    End Function

End Class

' Shows the values of one lookup as a tree and lets the user pick one filter code. On load, the
' tree is built in one of two ways: from depth-numbered rows, each attached to the last node one
' level up, or by matching each row's parent code and filter prefix against the tags of nodes
' already placed. In the matched mode, rows other than "<ALL>" get a "..." placeholder child,
' which BeforeExpand replaces by querying the gateway with the node's child code. Selecting a node
' fills a label, and OK copies the label's code into FilterValue and Lookup, then closes the form
' with Cancelled cleared.
Imports Agora.Common
Imports Agora.Common.UI
Imports Agora.Common.UI.Controls

Imports Agora.Engine
Imports Agora.Gateway

Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class HierarchyLookupForm
      Public Lookup As csDtoLookup
      Public Query As csDtoQueryItem
      Public _Agora As Gateway.csAgora
      Public FilterValue As String = ""
      ''' <summary>
      ''' Load sets this to True, and only a successful OK clears it, so closing the window any
      ''' other way counts as a cancel.
      ''' </summary>
      Public Cancelled As Boolean
      ''' <summary>
      ''' Searches the tree below ParentNode for the node this item belongs under and adds it there,
      ''' returning True once placed. The match is tested on ParentNode itself inside the loop over
      ''' its children, so a node with no children is never matched directly. If ParentNode does not
      ''' match, the search recurses into each child in turn and stops at the first success.
      ''' </summary>
      Private Function AddNode(ByRef Item As csDtoLookupHierarchyListItem, ByRef ParentNode As TreeNode) As Boolean
            For Each Node As TreeNode In ParentNode.Nodes
                  ' A node matches when the item's parent code equals the child code after the tab
                  ' in the node's tag and the item's filter code begins with the node's filter
                  ' code. For example, the tag "10" + tab + "A" accepts a ParentCode of "A" with a
                  ' FilterCode of "1020", because "1020" Like "10*".
                  If Item.ParentCode = GetParentValue(ParentNode.Tag) AndAlso _
                     Item.FilterCode Like GetFilterValue(ParentNode.Tag) & "*" Then

                        ' The lone placeholder is dropped before a real child is added, so it does
                        ' not linger beside real entries.
                        If ParentNode.Nodes.Count = 1 AndAlso ParentNode.Nodes(0).Text = "..." Then
                              ParentNode.Nodes.Clear()
                        End If

                        ParentNode.Expand()
                        ParentNode.EnsureVisible()
                        trSelection.SelectedNode = ParentNode

                        Dim NewNode As TreeNode = ParentNode.Nodes.Add(Item.Value(0) & "  " & Item.Value(1))
                        ' Tags hold "FilterCode<TAB>ChildCode". GetFilterValue, GetParentValue and
                        ' BeforeExpand all split on that tab.
                        NewNode.Tag = Item.FilterCode & vbTab & Item.ChildCode
                        NewNode.Expand()
                        ' "<ALL>" rows get no placeholder, so they show no expand button.
                        If Item.FilterCode <> "<ALL>" Then
                              NewNode.Nodes.Add("...")
                        End If
                        Return True
                  End If
                  If Not Node.Nodes Is Nothing Then
                        If AddNode(Item, Node) Then
                              Return True
                        End If
                  End If
            Next
            Return False
      End Function


      Private Sub fmHierarchyLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try
                  Dim Details As csDtoLookupHierarchyList
                  Dim i As Integer

                  ' The form starts as cancelled, and only OK flips this.
                  Cancelled = True

                  LbFilterValue.Text = ""
                  LbFilterValue.Tag = ""

                  ' A translation failure is ignored so the form still opens untranslated.
                  Try
                        _Agora.Culture.TransWindowsForm(Me)
                  Catch ex As Exception

                  End Try

                  Me.Text = Lookup.Title
                  trSelection.Nodes.Clear()
                  ' While the tree holds "Displaying", BeforeExpand returns at once, so the Expand
                  ' calls made during building trigger no gateway queries. The tag is reset after
                  ' the Try, even after an error.
                  trSelection.Tag = "Displaying"

                  Details = Lookup.Details


                  ' Hierarchy-code rows arrive in depth-first order. nodes(d) remembers the last
                  ' node placed at depth d, and each deeper row hangs under nodes(d - 1). For
                  ' depths 0, 1, 1, 0, 1, rows two and three go under row one and row five under
                  ' row four. The array covers depths 0 to 20.
                  If Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.LS_LOOKUP_DATATYPE_HIERARCHY_CODE Then
                        Dim nodes(20) As TreeNode
                        Dim FirstSelected As Boolean

                        FirstSelected = False

                        For i = 0 To Details.Item.Length - 1
                              With Details.Item(i)
                                    Dim Level As Integer = Details.Item(i).Depth
                                    Dim ShowValue As String = ""
                                    ' Separator rows show only their description and get an empty
                                    ' tag, which AfterSelect treats as not selectable.
                                    If Details.Item(i).Category = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY_SEPARATOR Then
                                          ShowValue = Details.Item(i).Value(1)
                                    Else
                                          ShowValue = Details.Item(i).Value(0) & " / " & Details.Item(i).Value(1)
                                    End If
                                    Select Case Details.Item(i).Depth
                                          Case 0
                                                nodes(Level) = trSelection.Nodes.Add(ShowValue)
                                          Case Else
                                                nodes(Level) = nodes(Level - 1).Nodes.Add(ShowValue)
                                    End Select
                                    If Details.Item(i).Category = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY_SEPARATOR Then
                                          nodes(Level).Tag = ""
                                    Else
                                          nodes(Level).Tag = Details.Item(i).FilterCode
                                          ' Only the first row whose filter code equals the
                                          ' current lookup value is expanded and selected; later
                                          ' equal rows are left alone.
                                          If Details.Item(i).FilterCode = Lookup.Value(0) AndAlso FirstSelected = False Then
                                                FirstSelected = True
                                                nodes(Level).Expand()
                                                nodes(Level).EnsureVisible()
                                                trSelection.SelectedNode = nodes(Level)
                                          End If
                                    End If

                              End With
                        Next
                        ' Exit Try skips the matched-mode pass below but still reaches the tag
                        ' reset after End Try.
                        Exit Try
                  End If


                  ' Matched mode: rows with no parent code become roots. Other rows first try each
                  ' top-level node directly and then its subtree through AddNode. Rows that find
                  ' no parent are added at the root in blue.
                  For i = 0 To Details.Item.Length - 1
                        With Details.Item(i)
                              If .ParentCode = "" Then
                                    Dim NewNode As TreeNode = trSelection.Nodes.Add(.Value(0) & "  " & .Value(1))
                                    NewNode.Tag = .FilterCode & vbTab & .ChildCode
                                    If .FilterCode <> "<ALL>" Then
                                          NewNode.Nodes.Add("...")
                                    End If
                              Else
                                    Dim AddedNode As Boolean = False
                                    For Each Node As TreeNode In trSelection.Nodes
                                          If .ParentCode = GetParentValue(Node.Tag) AndAlso _
                                             .FilterCode Like GetFilterValue(Node.Tag) & "*" Then

                                                If Node.Nodes.Count = 1 AndAlso Node.Nodes(0).Text = "..." Then
                                                      Node.Nodes.Clear()
                                                End If

                                                Node.Expand()
                                                Node.EnsureVisible()
                                                trSelection.SelectedNode = Node
                                                AddedNode = True

                                                Dim NewNode As TreeNode = Node.Nodes.Add(.Value(0) & "  " & .Value(1))
                                                NewNode.Tag = .FilterCode & vbTab & .ChildCode
                                                NewNode.Expand()
                                                If .FilterCode <> "<ALL>" Then
                                                      NewNode.Nodes.Add("...")
                                                End If
                                                Exit For
                                          End If
                                          ' Only when this top-level node is not itself the parent
                                          ' does the search descend into its subtree. The first
                                          ' successful placement ends the loop.
                                          If AddedNode = False AndAlso Not (Node.Nodes Is Nothing) AndAlso AddNode(Details.Item(i), Node) Then
                                                AddedNode = True
                                                Exit For
                                          End If

                                    Next
                                    If AddedNode = False Then
                                          Dim NewNode As TreeNode = trSelection.Nodes.Add(.Value(0) & "  " & .Value(1))
                                          NewNode.Tag = .FilterCode & vbTab & .ChildCode
                                          NewNode.ForeColor = Color.Blue
                                          If .FilterCode <> "<ALL>" Then
                                                NewNode.Nodes.Add("...")
                                          End If
                                    End If
                              End If
                        End With
                  Next
                  ' Selection lookups never load children on expand, because BeforeExpand exits
                  ' for them. The placeholders are therefore removed so no node offers an empty
                  ' expansion.
                  If Lookup.Category = csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_SELECTION Then
                        For Each ParentNode As TreeNode In trSelection.Nodes
                              If ParentNode.Text = "..." Then
                                    ParentNode.Remove()
                              Else
                                    If ParentNode.Nodes.Count >= 1 Then
                                          _RemoveDummyNodes(ParentNode)
                                    End If
                              End If
                        Next
                  End If

            Catch ex As Exception
                  ' On error the message is shown and the tree keeps whatever was built so far.
                  MsgBox(ex.Message)
            End Try
            trSelection.Tag = ""
      End Sub
      ''' <summary>
      ''' Removes "..." placeholder nodes under ParentNode, descending into children that have
      ''' children of their own.
      ''' </summary>
      Private Function _RemoveDummyNodes(ByRef ParentNode As TreeNode) As Boolean
            If ParentNode.Text = "..." Then
                  ParentNode.Remove()
                  Exit Function
            End If
            For Each Node As TreeNode In ParentNode.Nodes
                  If Node.Text = "..." Then
                        Node.Remove()
                  Else
                        If Node.Nodes.Count >= 1 Then
                              _RemoveDummyNodes(Node)
                        End If
                  End If
            Next

      End Function
      ''' <summary>
      ''' Returns the text before the first tab, or the whole tag when there is none. For example,
      ''' "1020" + tab + "B" gives "1020", and "1020" gives "1020".
      ''' </summary>
      Private Function GetFilterValue(ByVal Tag As String) As String
            Dim Offset As Integer = InStr(Tag, vbTab)
            If Offset = 0 Then Return Tag
            Return Mid(Tag, 1, Offset - 1)
      End Function
      ''' <summary>
      ''' Returns the text after the first tab, which is the node's child code, or "" when the tag
      ''' has no tab. For example, "1020" + tab + "B" gives "B".
      ''' </summary>
      Private Function GetParentValue(ByVal Tag As String) As String
            Dim Offset As Integer = InStr(Tag, vbTab)
            If Offset = 0 Then Return ""
            Return Mid(Tag, Offset + 1)
      End Function
      ''' <summary>
      ''' In hierarchy-code mode, the label shows the node text and keeps the filter code in its
      ''' Tag, while separators leave both empty. Otherwise both the text and the Tag hold the
      ''' filter code. OK is enabled only when the label text is not blank.
      ''' </summary>
      Private Sub trSelection_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trSelection.AfterSelect
            Try
                  LbFilterValue.Text = ""
                  LbFilterValue.Tag = ""
                  If Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.LS_LOOKUP_DATATYPE_HIERARCHY_CODE Then
                        If e.Node.Tag <> "" Then
                              LbFilterValue.Text = e.Node.Text
                              LbFilterValue.Tag = GetFilterValue(e.Node.Tag)
                        End If
                  Else
                        LbFilterValue.Text = GetFilterValue(e.Node.Tag)
                        LbFilterValue.Tag = GetFilterValue(e.Node.Tag)
                  End If
                  cmOK.Enabled = Not Trim(LbFilterValue.Text) = ""
            Catch ex As Exception
            End Try
      End Sub
      ''' <summary>
      ''' Loads a node's children from the gateway the first time it is expanded. OriginalTag is
      ''' kept so a failed load can put the node back as it was.
      ''' </summary>
      Private Sub trSelection_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trSelection.BeforeExpand
            Dim OriginalTag As Object = e.Node.Tag
            Try
                  Dim Offset As Integer
                  Dim Child As String
                  Dim FeedBack As csDtoQueryFeedBackList

                  If trSelection.Tag = "Displaying" Then Exit Sub
                  If Lookup.Category = csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_SELECTION Then Exit Sub
                  ' A tag with no tab has nothing to load. This covers nodes already loaded, whose
                  ' tag was stripped below, and hierarchy-code tags.
                  Offset = InStr(e.Node.Tag, vbTab)
                  If Offset = 0 Then Exit Sub
                  Child = Mid(e.Node.Tag, Offset + 1)
                  ' Stripping the child code from the tag marks the node as loaded, so later
                  ' expansions stop at the tab check.
                  e.Node.Tag = Mid(e.Node.Tag, 1, Offset - 1)
                  ' The child code travels to the query in the second lookup value; OK later
                  ' resets that value to "".
                  Lookup.Value(1) = Child
                  ' The returned rows are then read from Lookup.Details.
                  FeedBack = _Agora.Fenteno.Query.FieldLookupGet(Query, Lookup.CodePath, Lookup)
                  ' When the gateway reports feedback, each message is shown and the expansion
                  ' stops with the tag already stripped. Later expansions of this node therefore
                  ' do not query again.
                  If Not FeedBack.Item Is Nothing Then
                        Dim z As Integer
                        For z = 0 To UBound(FeedBack.Item)
                              MsgBox(FeedBack.Item(z).UserMessage & vbLf & FeedBack.Item(z).DeveloperMessage)
                        Next
                        Exit Sub
                  End If

                  Dim Details As csDtoLookupHierarchyList
                  Details = Lookup.Details

                  Dim i As Integer
                  ' The placeholder is cleared before the fetched rows are added.
                  e.Node.Nodes.Clear()
                  ' A node without children is left as a leaf.
                  If Details.Item Is Nothing Then Exit Sub
                  For i = 0 To Details.Item.Length - 1
                        With Details.Item(i)
                              If .FilterCode = "<ALL>" Then GoTo NextLoop


                              Dim NewNode As TreeNode = e.Node.Nodes.Add(.Value(0) & "  " & .Value(1))
                              NewNode.Tag = .FilterCode & vbTab & .ChildCode
                              If .FilterCode <> "<ALL>" Then
                                    NewNode.Nodes.Add("...")
                              End If
                        End With
NextLoop:
                  Next
                  e.Node.Expand()
            Catch ex As Exception
                  ' If the tag had already been stripped, the tag and placeholder are restored and
                  ' the expansion is cancelled, so the next expand retries the query.
                  If Not Object.Equals(e.Node.Tag, OriginalTag) Then
                        e.Node.Tag = OriginalTag
                        e.Node.Nodes.Clear()
                        e.Node.Nodes.Add("...")
                        e.Cancel = True
                  End If
                  MsgBox(ex.Message)
            End Try
      End Sub
      Private Sub cmCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCancel.Click
            Try
                  Cancelled = True
                  Me.Close()
            Catch ex As Exception
            End Try
      End Sub
      Private Sub cmOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmOK.Click
            Try
                  ' Both a visible label and a stored filter code are required, so separators and
                  ' empty selections are ignored.
                  If Trim(LbFilterValue.Text) = "" Or LbFilterValue.Tag = "" Then
                        Exit Sub
                  End If
                  Cancelled = False
                  FilterValue = LbFilterValue.Tag
                  ' The result is written into the lookup itself: the first value gets the code,
                  ' the child code is cleared, and a new selection list holds one item with the
                  ' code in both values.
                  Lookup.Value(0) = FilterValue
                  Lookup.Value(1) = ""
                  Lookup.SelectionList = New csDtoLookupSelectionList
                  Dim Item As csDtoLookupSelectionItem = Nothing
                  Item = Lookup.SelectionList.Add
                  Item.Value(0) = FilterValue
                  Item.Value(1) = FilterValue
                  Me.Close()
            Catch ex As Exception
            End Try
      End Sub

      ''' <summary>
      ''' A double-click acts as OK; with nothing selected, OK simply returns.
      ''' </summary>
      Private Sub trSelection_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trSelection.DoubleClick
            Try
                  cmOK_Click(Nothing, Nothing)
            Catch ex As Exception
            End Try
      End Sub
End Class

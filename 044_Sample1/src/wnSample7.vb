Namespace Sample1
Public Class wnSample7

    ''' <summary>
    ''' Shows the top level of the tree hierarchy of the chosen category (the nodes under parent 0).
    ''' </summary>
    Private Sub cmShowHierarchy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowHierarchy.Click
        trHierarchy.Nodes.Clear()
        AddChildren(trHierarchy.Nodes, 0)
    End Sub

    ''' <summary>
    ''' Loads a node's children when it is first expanded, in place of its "..." placeholder.
    ''' </summary>
    Private Sub trHierarchy_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trHierarchy.BeforeExpand
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing Then
            e.Node.Nodes.Clear()
            AddChildren(e.Node.Nodes, CInt(e.Node.Tag))
        End If
    End Sub

    Private Sub AddChildren(ByVal Nodes As TreeNodeCollection, ByVal ParentID As Integer)
        Dim List As Agora.WS.csDtoTreeHierarchyList
        Dim Node As TreeNode
        Dim Category As Integer
        Dim i As Integer

        Try
            Category = CInt(txCategory.Text)
            List = mdSample.Fenteno.TreeHierarchyFindChildren(mdSample.SessionID, Category, ParentID)
            If List Is Nothing OrElse List.Item Is Nothing Then Exit Sub
            For i = 0 To List.Item.Length - 1
                With List.Item(i)
                    Node = Nodes.Add(.Code & " / " & .Title)
                    Node.Tag = .NodeID
                    ' The placeholder only gives the node an expand button.
                    Node.Nodes.Add("...")
                End With
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
End Namespace

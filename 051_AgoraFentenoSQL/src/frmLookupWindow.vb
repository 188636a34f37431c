''' <summary>
''' Superfield window of clsCommon: either a Code/Description list of superfield values
''' (lvLookup; OK returns the picked code in SuperfieldCode) or a hierarchy tree (tvSuperfields,
''' expanded through clsCommon.DisplayHierarchyList; OK puts the picked value as a filter on the
''' shared query, which GetTableListNEW then shows on the product node).
''' </summary>
Public Class frmLookupWindow
    Inherits System.Windows.Forms.Form

    Private clsCommon As clsCommon
    Public SuperfieldCode As String = ""
    Friend WithEvents lvLookup As System.Windows.Forms.ListView
    Friend WithEvents tvSuperfields As System.Windows.Forms.TreeView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New(ByVal classobj As Object)
        MyBase.New()
        Me.clsCommon = CType(classobj, clsCommon)
        Me.lvLookup = New ListView
        Me.tvSuperfields = New TreeView
        Me.btnOK = New Button
        Me.btnCancel = New Button
        Me.lvLookup.SetBounds(12, 12, 500, 300)
        Me.lvLookup.FullRowSelect = True
        Me.lvLookup.MultiSelect = False
        Me.lvLookup.HideSelection = False
        Me.tvSuperfields.SetBounds(12, 12, 500, 300)
        Me.tvSuperfields.HideSelection = False
        Me.btnOK.SetBounds(356, 320, 75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.SetBounds(437, 320, 75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.CancelButton = Me.btnCancel
        Me.Controls.AddRange(New Control() {Me.lvLookup, Me.tvSuperfields, Me.btnOK, Me.btnCancel})
        Me.ClientSize = New Size(524, 355)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Datalink SQL"
    End Sub

    Private Sub tvSuperfields_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvSuperfields.BeforeExpand
        ' Only the ".." placeholder is replaced; a node expanded once keeps its children.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Text = ".." Then
            clsCommon.DisplayHierarchyList(e.Node)
        End If
    End Sub

    Private Sub lvLookup_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLookup.DoubleClick
        btnOK.PerformClick()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If lvLookup.Visible Then
            If lvLookup.SelectedItems.Count = 0 Then Exit Sub
            SuperfieldCode = lvLookup.SelectedItems(0).Text
        Else
            Dim node As TreeNode = tvSuperfields.SelectedNode
            If node Is Nothing Then Exit Sub
            Dim root As TreeNode = node
            Do While Not root.Parent Is Nothing
                root = root.Parent
            Loop
            ' The superfield's code path is on the top node; the value is the picked node's text.
            clsCommon.pQuery.FilterList.Add(CType(root.Tag, clsNodeProperties).CodePath, node.Text)
            SuperfieldCode = node.Text
        End If
        Me.DialogResult = DialogResult.OK
    End Sub
End Class

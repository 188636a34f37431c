' Implements the main explorer window: a tree view in a split container that mirrors the console
' tree items held by oConsole. Tree events are routed back into those items. Selection pushes
' content to the console, expansion asks the item to expand, and expand or collapse copies the
' state back. SynchroniseTree rebuilds the top-level nodes, and IsIgnoreTreeEvents lets callers
' silence every tree handler during programmatic changes. The splitter position is kept as a ratio
' of the form width and is read from client settings. FinishPrepare saves it on quit, while a
' close request is cancelled and handed to CommandQuit.
Option Strict On 
Option Explicit On 

Imports Agora.Engine
Imports System.Reflection
Imports System.ComponentModel
Imports System.Text
Imports Agora.Needle
Imports Agora.Console.Clipboard

Public Class frmExplorer

    Private _WindowMetrics As Agora.Needle.WindowMetricDetail
    ''' <summary>
    ''' Splitter distance as a fraction of the form width, kept between 0 and 1 and defaulting to
    ''' 0.37.
    ''' </summary>
    Private _SplitterRatio As Double
    ''' <summary>
    ''' Checked first by each tree event handler here; while True, those handlers return without
    ''' acting.
    ''' </summary>
    Public IsIgnoreTreeEvents As Boolean

    Public Sub Synchronise()
        SynchroniseTree()

    End Sub

    ''' <summary>
    ''' Each root item gets a fresh extender through ResetExtender before it is added. EndUpdate
    ''' sits in Finally, so drawing resumes even if one item throws, which leaves the tree only
    ''' partly filled.
    ''' </summary>
    Public Sub SynchroniseTree()

        Try

            ' Update State
            With tvTree
                TopMost = False

                Try
                    ' Reload the root node
                    .BeginUpdate()
                    .Nodes.Clear()


                    Dim oConsoleTreeItem As ConsoleTreeItem
                    For lIndex As Integer = 0 To oConsole.TreeNodeCount - 1
                        oConsoleTreeItem = oConsole.TreeNodeGet(lIndex)
                        oConsoleTreeItem.ResetExtender()
                        .Nodes.Add(oConsoleTreeItem.Extender)
                    Next

                Catch pException As System.Exception
                    oAgora.Debug.Warning("Unhandled Exception", pException.Message)

                Finally
                    .EndUpdate()
                End Try


            End With


        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Sub


    Private Sub frmExplorer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Finish returns False on every path, so the close is always cancelled and shutdown
            ' goes through CommandQuit instead.
            e.Cancel = Not Finish()
        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try
    End Sub

    Private Sub InitialiseForm()
        Try
            oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
            RestoreDefaultValues()


            Me.DoubleBuffered = True
            ' DoubleBuffered is protected on Control, so reflection reaches it. The property found
            ' is declared on Control, which lets it be applied to the tree view.
            Dim pi As PropertyInfo = Me.GetType().GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
            pi.SetValue(tvTree, True, Nothing)

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returning False on any error makes CommandQuit skip LsSystem.Finish, so the program does not
    ''' shut down with unsaved settings.
    ''' </summary>
    Friend Function FinishPrepare() As Boolean
        Try
            PersistDefaultValues()
            oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

            Return True
        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
            Return False
        End Try
    End Function

    Private Function Finish() As Boolean
        ' Refer frmExplorer_Closing
        Try
            Dim oCQ As New CommandQuit
            oCQ.Execute()
            Return False

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try
    End Function

    Private Sub tvTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTree.AfterSelect

        If IsIgnoreTreeEvents Then
            Return
        End If


        Try
            TopMost = False

            ' A selected node that is not a TreeNodeExtender makes the cast throw, and only a
            ' diagnostic is written.
            Dim pTreeNode As TreeNodeExtender = CType(tvTree.SelectedNode, TreeNodeExtender)
            If pTreeNode Is Nothing Then
                Return
            End If

            pTreeNode.UpdateConsole()
            Return

        Catch pException As System.Exception
            oNeedle.Debug.Diagnostic(pException.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Re-entrance guard for BeforeExpand: if the calls below raise it again, the nested call
    ''' returns at once, and Finally always clears the flag.
    ''' </summary>
    Private _IsExpanding As Boolean
    Private Sub tvTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTree.BeforeExpand
        ' https://connect.microsoft.com/VisualStudio/feedback/details/331074/treeviewcancelevent-of-treeview-beforeexpand-causes-infinit-loops

        If IsIgnoreTreeEvents Then
            Return
        End If

        Try
            TopMost = False

            If _IsExpanding Then
                Return
            End If

            Try
                Dim bIsExpand As Boolean
                _IsExpanding = True

                Dim oTreeNode As TreeNodeExtender = CType(e.Node, TreeNodeExtender)
                Dim sFullPath As String = e.Node.FullPath

                ' Get the Console Tree Item
                Dim oConsoleTreeItem As ConsoleTreeItem = oTreeNode.ConsoleTreeItemGet

                ' Expand all Child Nodes.
                If oConsoleTreeItem.ChildCount > 0 Then
                    If oConsoleTreeItem.Expand(bIsExpand, Nothing) Then


                        e.Cancel = False

                        If bIsExpand Then
                            Try
                                ' Lock and unlock bracket the node update so the tree is not
                                ' redrawn midway, and the unlock in Finally always releases it.
                                oNeedle.WindowManager.WindowLock(tvTree)

                                'Extend the treenode.
                                oTreeNode.Synchronise()

                                ' Extends the selected treenode.
                                oTreeNode.UpdateConsole()

                                Try
                                    ' A first-position node with an empty full path is not made
                                    ' the selection. Selection errors are swallowed so the
                                    ' expansion still completes.
                                    If oTreeNode.Index = 0 And oTreeNode.FullPath = "" Then
                                    Else
                                        oConsole.SetSelectedNode(oTreeNode)
                                    End If
                                Catch
                                End Try


                                ' Force activation of the Form.
                                oConsole.FormActivate()

                            Finally
                                oNeedle.WindowManager.WindowUnlock(tvTree)

                            End Try

                        End If

                    Else
                        e.Cancel = True
                    End If

                End If

                Return

            Finally
                _IsExpanding = False
            End Try

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
            ' Any failure while expanding cancels the expansion rather than showing a half-updated
            ' node.
            e.Cancel = True
        End Try

    End Sub

    Private Sub tvTree_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTree.AfterExpand
        If IsIgnoreTreeEvents Then
            Return
        End If

        Try
            SynchroniseIsExpand(e.Node)
            Return

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Sub

    Private Sub tvTree_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTree.AfterCollapse
        If IsIgnoreTreeEvents Then
            Return
        End If


        Try
            ' Extend the Node.
            SynchroniseIsExpand(e.Node)
            Return

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the tree view's expanded flag into the item after both expand and collapse, so the
    ''' item records what the user sees.
    ''' </summary>
    Private Sub SynchroniseIsExpand(ByVal Node As TreeNode)
        Try
            Dim oTreeNode As TreeNodeExtender = CType(Node, TreeNodeExtender)

            ' Ensure that collapse and expand are flagged
            Dim pCti As ConsoleTreeItem = oTreeNode.ConsoleTreeItemGet
            pCti.IsExpanded = oTreeNode.IsExpanded

            Return

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Sub

    Private Sub tvTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvTree.DoubleClick
        If IsIgnoreTreeEvents Then
            Return
        End If

        ' Get the Treenode
        Try

            Dim oMouseEventArgs As System.Windows.Forms.MouseEventArgs
            Dim oTreeNode As Windows.Forms.TreeNode
            Dim oConsoleTreeItem As ConsoleTreeItem

            ' Get MouseArgs
            oMouseEventArgs = CType(e, Windows.Forms.MouseEventArgs)

            oTreeNode = Me.tvTree.HitTest(oMouseEventArgs.X, oMouseEventArgs.Y).Node

            ' Refer Treeview.
            ' On a MouseClick on TreeNode.
            If Not oTreeNode Is Nothing Then

                'Get the Console Tree Item
                oConsoleTreeItem = CType(oTreeNode, TreeNodeExtender).ConsoleTreeItemGet

                ' Items that do not implement IDoubleClickable throw here, and that is only
                ' written as a diagnostic.
                CType(oConsoleTreeItem, IDoubleClickable).DoubleClick()

            End If

        Catch pException As System.Exception
            oNeedle.Debug.Diagnostic(pException.Message)
        End Try

    End Sub

    Private Sub tvTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTree.MouseDown
        If IsIgnoreTreeEvents Then
            Return
        End If

        ' A right-click on a node selects it first, which runs AfterSelect just as a left-click
        ' would.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim oTreeNode As Windows.Forms.TreeNode = tvTree.HitTest(e.X, e.Y).Node
            If Not oTreeNode Is Nothing Then
                tvTree.SelectedNode = oTreeNode
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' For example, a stored "0.5" gives 0.5, "1.2" is out of range and falls back to 0.37, and
    ''' unparseable text throws and is ignored, keeping 0.37. A 1000-pixel-wide form with 0.37 then
    ''' gets a splitter at 370.
    ''' </summary>
    Private Sub RestoreDefaultValues()

        ' Load Global Defaults
        Try
            Dim dDefault As Double = 0.37
            Me._SplitterRatio = dDefault

            Dim sDefaults As String = oAgora.Client.GetValue("VisionConsole", "wmConsoleManagerDefaults")
            If sDefaults <> "" Then
                Try
                    Me._SplitterRatio = CType(sDefaults, Double)
                    If Me._SplitterRatio > 1 Or Me._SplitterRatio < 0 Then
                        Me._SplitterRatio = dDefault
                    End If
                Catch
                End Try

            End If

            ' Ensure relative positioning is respected.
            splcMain.SplitterDistance = CInt(Me.Width * Me._SplitterRatio)
            Return

        Catch pException As System.Exception
            oNeedle.Debug.Diagnostic(pException.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the ratio under the same key RestoreDefaultValues reads; a failed write is only
    ''' logged.
    ''' </summary>
    Private Sub PersistDefaultValues()

        ' Set Global Defaults
        Try

            Dim sDefaults As New StringBuilder

            ' Save Splitter Ratio
            sDefaults.Append(Me._SplitterRatio.ToString)

            Try
                oAgora.Client.SetValue("VisionConsole", "wmConsoleManagerDefaults", sDefaults.ToString)
                Return

            Catch pException As System.Exception
                oNeedle.Debug.Diagnostic(pException.Message)
            End Try

            Return

        Catch pException As System.Exception
            oNeedle.Debug.Diagnostic(pException.Message)
        End Try


    End Sub

    Private Sub frmExplorer_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Ensure relative positioning is respected.
            If Me.WindowState = FormWindowState.Minimized Then Return

            splcMain.SplitterDistance = CInt(Me.Width * Me._SplitterRatio)

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Sub

    Private Sub splcMain_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splcMain.SplitterMoved

        Try
            ' Ensure relative positioning is respected.
            If Me.WindowState = FormWindowState.Minimized Then Return

            ' The inverse of RestoreDefaultValues: a splitter at 300 on a 1000-pixel form stores
            ' 0.3. Skipping the minimized state keeps that size from overwriting the ratio.
            Me._SplitterRatio = splcMain.SplitterDistance / Me.Width

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)

        End Try

    End Sub

    Private Sub frmExplorer_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The form is translated only at run time, not in the designer.
        If Not Me.DesignMode Then
            oAgora.FormTranslate(Me)
        End If

    End Sub

End Class

' An owner-drawn TreeView that paints each node itself: dotted connector lines, expand boxes, an
' optional three-state checkbox, any number of caller-supplied icons, and the text with its
' selection highlight. Icons are registered through IconAdd, and nodes refer to them by the
' returned index. Initialise must run before painting; IconAdd and DrawNode call it on demand.
' Clicks and the Space key cycle a checkbox through SetCheckState, which pushes the new state down
' to descendants and recalculates ancestors. DrawNode stores each node's text-and-icon area in
' BoundsNew, and MouseDown uses it so a left click selects only when it lands there.
Imports System.Globalization

Public Class NeedleTreeView

#Region "New"
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Private variables"
    ''' <summary>
    ''' Built-in drawing icons, loaded by Initialise for NeedleMain.DefaultIconStyle; the blank one
    ''' fills slots in a node's left-icon row whose index is -1.
    ''' </summary>
    Private _IconBlank As System.Drawing.Icon
    Private _IconExpandBoxClosed As System.Drawing.Icon
    Private _IconExpandBoxOpen As System.Drawing.Icon
    Private _IconCheckBoxChecked As System.Drawing.Icon
    Private _IconCheckBoxUnchecked As System.Drawing.Icon
    Private _IconCheckBoxIndeterminate As System.Drawing.Icon
    ''' <summary>
    ''' Set once Initialise has run, so IconAdd and DrawNode load the built-in icons at most once.
    ''' </summary>
    Private _IsInitialised As Boolean
    ''' <summary>
    ''' Caller-registered icons; a node's IconIndex* values index into this array, and -1 means
    ''' none.
    ''' </summary>
    Private _Icons() As System.Drawing.Icon
#End Region

#Region "Properties: Besides auto generated DesignModes"

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Icons() As System.Drawing.Icon()
        Get
            Return _Icons
        End Get
    End Property

    ''' <summary>
    ''' Any failure in the cast or lookup, such as an index out of range or a node that is not a
    ''' NeedleTreeNode, gives Nothing instead of an exception.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(False)> _
        Default Overloads ReadOnly Property Nodes(ByVal Index As Integer) As NeedleTreeNode
        Get
            Try
                Return CType(MyBase.Nodes(Index), NeedleTreeNode)
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(False)> _
    Public Overloads Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return MyBase.ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            MyBase.ImageList = Value
        End Set
    End Property

    <System.ComponentModel.BrowsableAttribute(False)> _
    Public Overloads Property StateImageList() As System.Windows.Forms.ImageList
        Get
            Return MyBase.StateImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            MyBase.StateImageList = Value
        End Set
    End Property

#End Region

#Region "Public: Methods"
    ''' <summary>
    ''' Appends one icon and returns its index. On the first call _Icons is Nothing, so reading
    ''' Length throws, Count stays 0 and ReDim creates a one-element array; later calls grow it by
    ''' one. For example, three calls return 0, 1 and 2.
    ''' </summary>
    Public Function IconAdd(ByVal i As System.Drawing.Icon) As Integer
        If _IsInitialised = False Then
            Me.Initialise()
        End If
        Dim Count As Integer = 0
        Try
            Count = _Icons.Length
        Catch
        End Try
        ReDim Preserve _Icons(Count)
        _Icons(Count) = i
        Return Count
    End Function

    ''' <summary>
    ''' Indexes are handed out in array order, so Icons(k) ends up at the previous icon count plus
    ''' k.
    ''' </summary>
    Public Sub IconAddRange(ByVal Icons() As System.Drawing.Icon)
        Dim i As Integer
        For i = 0 To Icons.Length - 1
            Me.IconAdd(Icons(i))
        Next
    End Sub

    ''' <summary>
    ''' Translates the child controls' text through the culture helper, switches the control to full
    ''' owner drawing so DrawNode paints everything, and loads the six built-in icons by resource
    ''' key.
    ''' </summary>
    Public Sub Initialise()
        NeedleMain.oAgora.Direct.Culture.TransWindowsControls(Me.Controls)
        Me.DrawMode = Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        _IconBlank = NeedleMain.ResourceManager.IconManagerGet("ntvIconBlank").FindIcon(NeedleMain.DefaultIconStyle)
        _IconExpandBoxClosed = NeedleMain.ResourceManager.IconManagerGet("ntvIconExpandBoxClosed").FindIcon(NeedleMain.DefaultIconStyle)
        _IconExpandBoxOpen = NeedleMain.ResourceManager.IconManagerGet("ntvIconExpandBoxOpen").FindIcon(NeedleMain.DefaultIconStyle)
        _IconCheckBoxChecked = NeedleMain.ResourceManager.IconManagerGet("ntvIconCheckBoxChecked").FindIcon(NeedleMain.DefaultIconStyle)
        _IconCheckBoxUnchecked = NeedleMain.ResourceManager.IconManagerGet("ntvIconCheckBoxUnchecked").FindIcon(NeedleMain.DefaultIconStyle)
        _IconCheckBoxIndeterminate = NeedleMain.ResourceManager.IconManagerGet("ntvIconCheckBoxIndeterminate").FindIcon(NeedleMain.DefaultIconStyle)
        _IsInitialised = True
    End Sub

#End Region

#Region "Private: Functions"

    ''' <summary>
    ''' Hit-tests the checkbox column for a node. The box starts 19 pixels per level plus 24 and is
    ''' 12 wide; for Level 2 that is X from 62 to 74. Vertically it spans Top+2 to Bottom-1.
    ''' </summary>
    Private Function IsCheckBoxAtPoint(ByVal nNode As NeedleTreeNode, ByVal IconIndex As Integer, ByVal X As Integer, ByVal Y As Integer) As Boolean
        If Y > nNode.Bounds.Bottom - 1 Then
            Return False
        End If
        If Y < nNode.Bounds.Top + 2 Then
            Return False
        End If
        Dim l As Integer = (19 * nNode.Level) + 24
        If X < l Then
            Return False
        End If
        If X > l + 12 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False with Result left untouched when the node has no children. Otherwise it
    ''' compares the checkbox children only: any mismatch gives Indeterminate at once, and otherwise
    ''' Result takes their shared state. For example, Checked, Checked, Unchecked gives
    ''' Indeterminate. When no child has a checkbox, Result is Unchecked and the function still
    ''' returns True.
    ''' </summary>
    Private Function GetCheckedStateCalculated(ByVal nNode As NeedleTreeNode, ByRef Result As System.Windows.Forms.CheckState) As Boolean
        If nNode.Nodes.Count = 0 Then
            Return False
        End If

        Dim n As NeedleTreeNode = Nothing
        Dim Res As System.Windows.Forms.CheckState = Windows.Forms.CheckState.Unchecked
        Dim Res2Set As Boolean = False
        Dim i As Integer

        For i = 0 To nNode.Nodes.Count - 1
            Try
                n = CType(nNode.Nodes(i), NeedleTreeNode)
                If n.IsCheckBox Then
                    If Res2Set = False Then
                        Res = n.CheckState
                        Res2Set = True
                    Else
                        If n.CheckState <> Res Then
                            Result = Windows.Forms.CheckState.Indeterminate
                            GetCheckedStateCalculated = True
                            Exit Function
                        End If
                    End If
                End If
            Catch
            End Try
        Next
        Result = Res
        Return True
    End Function

    ''' <summary>
    ''' Applies Value to this node and its whole subtree. An Indeterminate value lands only on
    ''' interactive checkboxes; other checkbox nodes get Checked instead. Nodes without a checkbox
    ''' keep their state, but their children are still visited.
    ''' </summary>
    Private Sub SetCheckedStateRecursive(ByVal nNode As NeedleTreeNode, ByVal Value As Windows.Forms.CheckState)    'INDIRECTLY RECURSIVE
        Dim n As NeedleTreeNode
        Dim i As Integer
        Try
            nNode.IsIgnoreEvents = True
            If nNode.IsCheckBox Then
                If Value = Windows.Forms.CheckState.Indeterminate Then
                    If nNode.IsCheckBoxInteractive Then
                        nNode.CheckState = Value
                    Else
                        nNode.CheckState = Windows.Forms.CheckState.Checked
                    End If
                Else
                    nNode.CheckState = Value
                End If
            End If
            For i = 0 To nNode.Nodes.Count - 1
                Try
                    n = CType(nNode.Nodes(i), NeedleTreeNode)
                    SetCheckedStateRecursive(n, Value)
                Catch
                End Try
            Next
        Finally
            ' Cleared in Finally so a failure partway through the subtree cannot leave the node
            ' with IsIgnoreEvents stuck on.
            nNode.IsIgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Only interactive checkboxes can be changed here. Each CheckState write is wrapped in
    ''' IsIgnoreEvents, descendants are set to the same value, and then ancestors are recomputed
    ''' from their children.
    ''' </summary>
    Public Sub SetCheckState(ByVal nNode As NeedleTreeNode, ByVal CheckStateValue As Windows.Forms.CheckState)
        If nNode.IsCheckBoxInteractive = False Then
            Exit Sub
        End If

        nNode.IsIgnoreEvents = True
        nNode.CheckState = CheckStateValue
        nNode.IsIgnoreEvents = False

        Dim n As NeedleTreeNode = Nothing
        ' Descendants and ancestors may repaint too when the node has children or a parent, so the
        ' whole control is invalidated then; otherwise only the node's own bounds are.
        Dim Invalidate As Boolean = (nNode.Nodes.Count <> 0) Or Not (nNode.Parent Is Nothing)
        Dim tnaParents() As TreeNode
        Dim i As Integer
        For i = 0 To nNode.Nodes.Count - 1
            Try
                n = CType(nNode.Nodes(i), NeedleTreeNode)
                SetCheckedStateRecursive(n, CheckStateValue)
            Catch
            End Try
        Next

        tnaParents = Nothing
        ' As DrawNode indexes it, the ancestry array runs from the root at 0 to the node itself
        ' last.
        NeedleMain.ObjectTool.TreeViewFindNodeAncestry(nNode, tnaParents)
        Dim s As Windows.Forms.CheckState = Windows.Forms.CheckState.Unchecked
        Dim sOverride As Windows.Forms.CheckState = Windows.Forms.CheckState.Unchecked

        ' Starting at Length-2 skips the node itself and walks up toward the root, nearest parent
        ' first, so each parent is calculated from children that are already updated.
        For i = tnaParents.Length - 2 To 0 Step -1
            Try
                n = CType(tnaParents(i), NeedleTreeNode)
                If sOverride = Windows.Forms.CheckState.Unchecked Then
                    If GetCheckedStateCalculated(n, s) = True Then
                        n.IsIgnoreEvents = True
                        n.CheckState = s
                        n.IsIgnoreEvents = False
                        If s = Windows.Forms.CheckState.Indeterminate Then
                            ' such states will combine all the way up
                            sOverride = Windows.Forms.CheckState.Indeterminate
                        End If
                    End If
                Else
                    ' Once a lower ancestor is Indeterminate, every higher one is forced to
                    ' Indeterminate without recalculation.
                    n.IsIgnoreEvents = True
                    n.CheckState = sOverride
                    n.IsIgnoreEvents = False
                End If
            Catch
            End Try
        Next

        If Invalidate Then
            Me.Invalidate()
        Else
            Me.Invalidate(nNode.Bounds)
        End If

    End Sub

    ''' <summary>
    ''' Unchecked and Indeterminate both advance to Checked, and Checked goes to Unchecked, so a
    ''' user can never click a node into Indeterminate.
    ''' </summary>
    Private Sub CheckBoxValueMoveNext(ByVal nNode As NeedleTreeNode)
        If nNode.CheckState = CheckState.Indeterminate Or nNode.CheckState = CheckState.Unchecked Then
            Me.SetCheckState(nNode, CheckState.Checked)
        Else
            Me.SetCheckState(nNode, CheckState.Unchecked)
        End If
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub NeedleTreeView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterExpand
        Try
            ' Repaints the full-width band 16 pixels high at the top of the control after any
            ' expand.
            Me.Invalidate(New System.Drawing.Rectangle(0, 0, Me.Width, 16))
        Catch
        End Try
    End Sub

    Private Sub myTreeView_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles Me.DrawNode
        Try
            ' Also covers nodes painted before any icon was added, since Initialise may not have
            ' run yet.
            If Not _IsInitialised Then
                Me.Initialise()
            End If

            ' A node with an all-zero rectangle has nothing visible to paint.
            If e.Bounds.Y = 0 And e.Bounds.X = 0 And e.Bounds.Width = 0 And e.Bounds.Height = 0 Then
                Exit Sub
            End If

            Dim n As NeedleTreeNode = Nothing
            Dim p1 As Point
            Dim r As Rectangle
            Dim x, iwTotal, iDrawnTotal As Integer
            Dim hBox, y As Integer
            Dim ParentList() As TreeNode
            Dim t As TreeNode

            ' x starts 8 pixels left of the bounds and gains 19 per level in the loop below. After
            ' the loop and the +8 it sits at Left + 19*(Level+1). y is the row's vertical middle:
            ' Top 32 and Bottom 48 give hBox 8 and y 40.
            x = e.Bounds.Left - 8
            hBox = (e.Bounds.Bottom - e.Bounds.Top) \ 2
            y = e.Bounds.Top + hBox
            iDrawnTotal = 0
            ParentList = Nothing
            NeedleMain.ObjectTool.TreeViewFindNodeAncestry(e.Node, ParentList)
            Dim cp1, cp2, cpc As Point

            Try
                n = CType(e.Node, NeedleTreeNode)
            Catch
            End Try

            Try
                Dim dfRes As Boolean
                Dim dfResDown As Boolean

                Dim Col As System.Drawing.Color = Me.LineColor
                ' When LineColor is left at black, a fixed grey is drawn instead.
                If Col = Drawing.Color.Black Then
                    Col = Color.FromArgb(172, 168, 153)
                End If

                Using cp As New Pen(Col)
                    cp.DashStyle = Drawing2D.DashStyle.Dot

                    Dim idx As Integer
                    ' One vertical column per level, from the root ancestor (idx 0) to the node
                    ' itself (idx = Level).
                    For idx = 0 To e.Node.Level

                        t = ParentList(idx)

                        ' draw line if last check last item at new line for start (if you like on the root level
                        If idx = e.Node.Level Then
                            ' The node's own column reaches up to the row top, except for the very
                            ' first root node, whose line starts at mid-height.
                            dfRes = (e.Node IsNot Me.Nodes(0))
                        Else
                            If t.Parent Is Nothing Then
                                ' For an ancestor column, the line passes through this row only
                                ' while that ancestor has later siblings, so finished branches
                                ' leave no stray line.
                                dfRes = t.Index <> Nodes.Count - 1
                            Else
                                dfRes = t.Index <> t.Parent.Nodes.Count - 1
                            End If

                        End If

                        If t.Parent Is Nothing Then
                            ' root item so the line goes down if there is an item directly below it
                            dfResDown = t.Index <> Nodes.Count - 1
                        Else
                            ' The line continues to the row bottom only when this level's node has
                            ' a later sibling. When both tests fail the segment collapses to a
                            ' single point.
                            dfResDown = t IsNot t.Parent.LastNode
                        End If

                        'draw line for end, first get the end points
                        x = x + 19

                        If dfRes Then
                            cpc = New Point(x, e.Bounds.Top)
                        Else
                            cpc = New Point(x, y)
                        End If

                        If dfResDown Then
                            cp2 = New Point(x, e.Bounds.Bottom)
                        Else
                            cp2 = New Point(x, y)
                        End If

                        ' and now draw the line
                        e.Graphics.DrawLine(cp, cpc, cp2)

                    Next

                    'Draw own line which indicates to the already drawn connection
                    cp1 = New Point(x, y)
                    ' The horizontal connector runs 16 pixels from the node's column toward its
                    ' icon.
                    x = x + 8
                    cp2 = New Point(x + 8, y)
                    e.Graphics.DrawLine(cp, cp1, cp2)
                End Using
            Catch
            End Try

            'Draw the plusminus sign
            Try
                If Me.ShowPlusMinus Then
                    ' The expand box sits 12 pixels left of the final x, 4 below the row top, and
                    ' is drawn only for nodes with children.
                    p1 = New System.Drawing.Point(x - 12, e.Bounds.Top + 4)
                    If e.Node.Nodes.Count Then
                        If (e.Node.IsExpanded) Then
                            e.Graphics.DrawIcon(_IconExpandBoxOpen, p1.X, p1.Y)
                        Else
                            e.Graphics.DrawIcon(_IconExpandBoxClosed, p1.X, p1.Y)
                        End If
                    End If
                End If
            Catch
            End Try

            Try
                ' iwTotal is the running left edge for the next item: 3 pixels past the connector,
                ' then +16 for the checkbox and each icon.
                iwTotal = x + 3
                Dim idxSearch, cnt As Integer
                Dim cIcon As System.Drawing.Icon = Nothing

                If n IsNot Nothing Then

                    Try
                        If n.IsCheckBox Then
                            Select Case n.CheckState
                                Case Windows.Forms.CheckState.Checked
                                    cIcon = _IconCheckBoxChecked
                                Case Windows.Forms.CheckState.Unchecked
                                    cIcon = _IconCheckBoxUnchecked
                                Case Windows.Forms.CheckState.Indeterminate
                                    cIcon = _IconCheckBoxIndeterminate
                            End Select
                            ' The checkbox icon is chosen from the three built-in icons by
                            ' CheckState and occupies 16 pixels.
                            e.Graphics.DrawIcon(cIcon, New Rectangle(iwTotal, e.Bounds.Top, 16, e.Bounds.Height))
                            iwTotal = iwTotal + 16
                        End If
                    Catch
                    End Try

                    Try
                        ' iDrawnTotal starts where the icons begin, after the checkbox, so
                        ' BoundsNew excludes the checkbox and a click there does not select.
                        iDrawnTotal = iwTotal

                        ' Check for existence of LeftIcons
                        If (n.IconIndexLeft.Length = 1) And (n.IconIndexLeft(0) = -1) Then
                            GoTo DrawLeftIconsSkip
                        End If

                        ' Iterate all LeftIcons in the collection
                        cnt = n.IconIndexLeft.Length
                        For idxSearch = 0 To cnt - 1
                            If n.IconIndexLeft(idxSearch) = -1 Then
                                cIcon = _IconBlank
                            Else
                                cIcon = _Icons(n.IconIndexLeft(idxSearch))
                            End If

                            e.Graphics.DrawIcon(cIcon, New Rectangle(iwTotal, e.Bounds.Top, 16, e.Bounds.Height))
                            iwTotal = iwTotal + 16
                            iDrawnTotal = iDrawnTotal + 16
                        Next
                    Catch
                    End Try
DrawLeftIconsSkip:

                    Try
                        cIcon = Nothing
                        ' The main icon depends on whether the node has children and, if so,
                        ' whether it is expanded. A -1 index draws nothing and takes no horizontal
                        ' space.
                        If n.Nodes.Count Then
                            If n.IsExpanded Then
                                If n.IconIndexExpanded <> -1 Then
                                    cIcon = _Icons(n.IconIndexExpanded)
                                End If
                            Else
                                If n.IconIndexExpandedNot <> -1 Then
                                    cIcon = _Icons(n.IconIndexExpandedNot)
                                End If
                            End If
                        Else
                            If n.IconIndexNoChildren <> -1 Then
                                cIcon = _Icons(n.IconIndexNoChildren)
                            End If
                        End If

                        If cIcon IsNot Nothing Then
                            e.Graphics.DrawIcon(cIcon, New Rectangle(iwTotal, e.Bounds.Top, 16, e.Bounds.Height))
                            iwTotal = iwTotal + 16
                            iDrawnTotal = iDrawnTotal + 16
                        End If
                    Catch
                    End Try
                End If
            Catch
            End Try

            ' The +1 pads the measured width so the highlight and focus box fully enclose the
            ' text.
            Dim iwText As Integer = CInt(e.Graphics.MeasureString(e.Node.Text, Me.Font).Width) + 1

            Try
                If Me.SelectedNode Is e.Node Then
                    ' The selected node gets a highlight fill, then the same dotted rectangle
                    ' twice, black and then a second colour with the dash shifted by 1, so the two
                    ' colours alternate along the border.
                    e.Graphics.FillRectangle(SystemBrushes.Highlight, New Rectangle(iwTotal + 4, e.Bounds.Top + 1, iwText - 2, e.Bounds.Height - 2))
                    r = New Rectangle(iwTotal + 3, e.Bounds.Top, iwText - 1, e.Bounds.Height - 1)
                    Using cp As New Pen(Color.Black)
                        cp.DashStyle = Drawing2D.DashStyle.Dot
                        e.Graphics.DrawRectangle(cp, r)
                    End Using
                    Using cp As New Pen(Color.FromArgb(206, 149, 58))
                        cp.DashStyle = Drawing2D.DashStyle.Dot
                        cp.DashOffset = 1.0F
                        e.Graphics.DrawRectangle(cp, r)
                    End Using
                    e.Graphics.DrawString(e.Node.Text, Me.Font, SystemBrushes.HighlightText, New Rectangle(iwTotal + 3, e.Bounds.Top + 1, iwText, e.Bounds.Height))
                Else
                    Dim cb As SolidBrush
                    ' A node colour whose Name is "0" falls back to the control's ForeColor; any
                    ' other node colour is used as is.
                    If e.Node.ForeColor.Name = "0" Then
                        cb = New SolidBrush(Me.ForeColor)
                    Else
                        cb = New SolidBrush(e.Node.ForeColor)
                    End If

                    e.Graphics.DrawString(e.Node.Text, Me.Font, cb _
                        , New Rectangle(iwTotal + 3, e.Bounds.Top + 1, iwText, e.Bounds.Height))
                    cb.Dispose()
                    cb = Nothing
                End If
            Catch
            End Try

            If n IsNot Nothing Then
                ' Records the icon-plus-text area from the first left icon to the end of the text;
                ' MouseDown uses it to decide whether a left click selects.
                n.BoundsNew = New Rectangle(iDrawnTotal, e.Node.Bounds.Top, 3 + iwText, e.Node.Bounds.Height)
            End If
        Catch ex As Exception
            ' Failures outside the inner Try blocks are reported with the node's text; the inner
            ' blocks swallow theirs so one failed part does not stop the rest of the row from
            ' drawing.
            NeedleMain.Debug.Diagnostic(ex.Message, e.Node.Text)
        End Try

    End Sub

    Private Sub Me_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeCollapse
        Try
            ' Collapsing sets state image 1 and expanding sets 0, indexes into StateImageList.
            e.Node.StateImageIndex = 1
        Catch
        End Try
    End Sub

    Private Sub Me_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeExpand
        Try
            e.Node.StateImageIndex = 0
        Catch
        End Try
    End Sub

    Private Sub Me_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeSelect
        Try
            ' Keeps the selected image identical to the normal image so selection does not swap
            ' the icon.
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        Catch
        End Try
    End Sub

    Private Sub Me_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            Dim n As TreeNode = Me.HitTest(e.X, e.Y).Node
            If n Is Nothing Then
                Exit Sub
            End If

            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    ' BoundsNew is filled in only by DrawNode, so with normal drawing the base
                    ' control's own selection handling is left alone.
                    If Me.DrawMode = Windows.Forms.TreeViewDrawMode.Normal Then
                        Exit Sub
                    End If

                    Dim nn As NeedleTreeNode = CType(n, NeedleTreeNode)
                    ' A left click selects only inside the drawn icon and text area; clicks on
                    ' lines or the checkbox leave the selection unchanged.
                    If nn.BoundsNew.Contains(e.X, e.Y) Then
                        Me.SelectedNode = n
                    End If
                    Exit Sub
                Case Windows.Forms.MouseButtons.Right
                    ' A right click selects anywhere on the row, so the node under the mouse is
                    ' current before any context action.
                    Me.SelectedNode = n
                    Exit Sub
            End Select
        Catch
        End Try
    End Sub

    Private Sub Me_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then
                Exit Sub
            End If

            Dim n As TreeNode = Me.HitTest(e.X, e.Y).Node
            If n Is Nothing Then
                Exit Sub
            End If

            Dim n2 As NeedleTreeNode = CType(n, NeedleTreeNode)
            If n2 Is Nothing Then
                Exit Sub
            End If

            If Not n2.IsCheckBox Then
                Exit Sub
            End If

            ' The checkbox hit-test uses the same geometry as DrawNode: 19 pixels per level plus a
            ' fixed offset.
            If Not IsCheckBoxAtPoint(n2, 0, e.X, e.Y) Then
                Exit Sub
            End If

            Me.CheckBoxValueMoveNext(n2)
            ' Raises AfterCheck by hand after the toggle, because writes inside SetCheckState are
            ' wrapped in IsIgnoreEvents.
            MyBase.OnAfterCheck(New TreeViewEventArgs(n2, TreeViewAction.ByMouse))
        Catch
        End Try
    End Sub

    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Space toggles the selected node's checkbox and raises AfterCheck the same way as a
            ' mouse click.
            If e.KeyCode = Windows.Forms.Keys.Space Then
                Dim n As TreeNode = Me.SelectedNode
                If n Is Nothing Then
                    Exit Sub
                End If

                Dim n2 As NeedleTreeNode = CType(n, NeedleTreeNode)
                If n2 Is Nothing Then
                    Exit Sub
                End If

                If Not n2.IsCheckBox Then
                    Exit Sub
                End If

                Me.CheckBoxValueMoveNext(n2)
                MyBase.OnAfterCheck(New TreeViewEventArgs(n2, TreeViewAction.ByKeyboard))
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Marks the whole subtree. With IsInteractive only IsCheckBoxInteractive is assigned,
    ''' otherwise only IsCheckBox. Every descendant must be a NeedleTreeNode, since the cast here is
    ''' unguarded.
    ''' </summary>
    Public Sub CheckBoxAdd(ByVal n As NeedleTreeNode, ByVal IsInteractive As Boolean)
        If IsInteractive Then
            n.IsCheckBoxInteractive = True
        Else
            n.IsCheckBox = True
        End If
        Dim i As Integer
        For i = 0 To n.Nodes.Count - 1
            CheckBoxAdd(CType(n.Nodes(i), NeedleTreeNode), IsInteractive)
        Next
    End Sub

    ''' <summary>
    ''' Clears both checkbox flags on the node and every descendant, with the same NeedleTreeNode
    ''' requirement as CheckBoxAdd.
    ''' </summary>
    Public Sub CheckBoxRemove(ByVal n As NeedleTreeNode)
        n.IsCheckBoxInteractive = False
        n.IsCheckBox = False
        Dim i As Integer
        For i = 0 To n.Nodes.Count - 1
            CheckBoxRemove(CType(n.Nodes(i), NeedleTreeNode))
        Next
    End Sub

#End Region

#Region "Overrides"
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Messages with the number given as hexadecimal "0014" are consumed here and never reach
        ' the base control; all others pass through.
        If m.Msg = Int32.Parse("0014", NumberStyles.HexNumber) Then
            Return
        End If
        MyBase.WndProc(m)
    End Sub


#End Region
End Class

' A dialog that shows a filter expression at the top and up to two transformed versions of it side
' by side, and lets the user pick one of the two. The constructor stores the expressions, colour
' sets and titles. InitialiseForm renders them as RTF, disables a side whose expression is Nothing
' and chooses the starting side. Clicks and focus on a side only move the selection through
' _IsSelectedRight and SynchroniseSelection, while a double click or OK goes through DataProcess,
' which sets the public Result and closes the form. Callers read Result after the form closes, and
' it is Nothing after Cancel.
Imports Agora.Common.XLSharp
Imports Agora.Needle

Partial Class FilterExpressionTransformLookup

#Region " Delarations"
    ''' <summary>
    ''' Index into SytarelMain.ConnectionData, kept as a number so that Connection resolves the
    ''' entry each time it is read.
    ''' </summary>
    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' True selects the right-hand transform and False selects the left. It starts False, is set by
    ''' InitialiseForm and by every click and focus handler, and is read by SynchroniseSelection and
    ''' DataProcess.
    ''' </summary>
    Private _IsSelectedRight As Boolean
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Looked up afresh on each access, so it returns whatever entry sits at the stored
            ' index at that moment.
            Connection = SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property
#End Region

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Offers the two transforms of Current (Left and Right, either Nothing where it is not
    ''' possible) under their titles; with IsRotate the rotations of Current are shown.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Current As FilterExpression, ByVal Left As FilterExpression, ByVal Right As FilterExpression, _
                   ByVal LeftTitle As String, ByVal RightTitle As String, ByVal Title As String, _
                   ByVal ColoursCurrent As FilterExpressionColours, ByVal ColoursLeft As FilterExpressionColours, ByVal ColoursRight As FilterExpressionColours, _
                   ByVal IsRotate As Boolean)
        ' Me.New runs InitializeComponent first, which creates lblExpressionLeft and
        ' lblExpressionRight before their text is set below.
        Me.New()
        _ConnectionIndex = ConnectionIndex
        _ExpressionCurrent = Current
        _ExpressionLeft = Left
        _ExpressionRight = Right
        _ColoursCurrent = ColoursCurrent
        _ColoursLeft = ColoursLeft
        _ColoursRight = ColoursRight
        _IsRotate = IsRotate
        ' Only the titles are applied here; the expressions are rendered later, in InitialiseForm.
        lblExpressionLeft.Text = LeftTitle
        lblExpressionRight.Text = RightTitle
        Me.Text = Title
    End Sub

#Region " Properties for base operations "
#End Region

    Private _ExpressionCurrent As FilterExpression
    Private _ExpressionLeft As FilterExpression
    Private _ExpressionRight As FilterExpression
    Private _ColoursCurrent As FilterExpressionColours
    Private _ColoursLeft As FilterExpressionColours
    Private _ColoursRight As FilterExpressionColours
    Private _IsRotate As Boolean
    ''' <summary>
    ''' The outcome read by the caller: the Left or Right object exactly as passed to the
    ''' constructor, or Nothing after Cancel or when neither side exists.
    ''' </summary>
    Public Result As FilterExpression

#Region " Form Actions "
    ''' <summary>
    ''' Filled by LoadToForm when the form opens and written back by SaveFromForm in DataProcess;
    ''' Cancel never saves it.
    ''' </summary>
    Private _WindowMetrics As WindowMetricDetail
    Private Sub InitialiseForm()
        ' -------------------------------------------------------------------------------------
        ' This manages the form Open
        ' -------------------------------------------------------------------------------------
        SytarelMain.oAgora.FormTranslate(Me)

        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Filters", IconManager.IconStyle.Component)

        ' The 15-pixel reduction keeps each text box inside its panel's edge.
        rtbExpressionCurrent.Height = pnlTop.Height - 15
        rtbExpressionLeft.Width = pnlLeft.Width - 15
        rtbExpressionRight.Width = pnlRight.Width - 15
        rtbExpressionCurrent.BackColor = SystemColors.Window
        ' When rotating, the current expression is shown with the bracketing of the previews.
        If _IsRotate Then
            ' When rotating, all three boxes are rendered from _ExpressionCurrent's rotate methods
            ' and the colour sets are ignored. Left and Right then only decide whether a side is
            ' shown, although Result still returns those objects.
            rtbExpressionCurrent.Rtf = _ExpressionCurrent.DisplayTextRtfRotateCurrent()
        Else
            rtbExpressionCurrent.Rtf = _ExpressionCurrent.DisplayTextRtf(_ColoursCurrent)
        End If

        ' A missing side gets a disabled panel and the selection moves to the other side. The
        ' right-hand check runs after this one, so when both are Nothing the selection ends up
        ' False and DataProcess returns Nothing.
        If _ExpressionLeft Is Nothing Then
            pnlLeft.Enabled = False
            _IsSelectedRight = True
            rtbExpressionLeft.Text = ""
        Else
            If _IsRotate Then
                rtbExpressionLeft.Rtf = _ExpressionCurrent.DisplayTextRtfRotateLeft()
            Else
                rtbExpressionLeft.Rtf = _ExpressionLeft.DisplayTextRtf(_ColoursLeft)
            End If
        End If

        If _ExpressionRight Is Nothing Then
            pnlRight.Enabled = False
            _IsSelectedRight = False
            rtbExpressionRight.Text = ""
        Else
            If _IsRotate Then
                rtbExpressionRight.Rtf = _ExpressionCurrent.DisplayTextRtfRotateRight()
            Else
                rtbExpressionRight.Rtf = _ExpressionRight.DisplayTextRtf(_ColoursRight)
            End If
        End If
        ' Clears Result so that closing the form any way other than through DataProcess leaves the
        ' caller with Nothing.
        Result = Nothing

        ' Selection colours are applied before the saved window metrics restore the size and
        ' position.
        SynchroniseSelection()
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub

    Private Sub FilterExpressionTransformLookup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' -------------------------------------------------------------------------------------
        ' This manages the Form Resize
        ' -------------------------------------------------------------------------------------
        splVertical.SplitPosition = pnlExpressionSelection.Width \ 2
        ' The vertical split uses integer division, so a width of 801 gives 400. The horizontal
        ' split takes a fixed fraction of the height: 600 gives 266.1, which CInt rounds to 266.
        splHorizontal.SplitPosition = CInt(pnlMain.Height * 0.4435146443514644)
    End Sub

    ''' <summary>
    ''' Paints the selected panel in the highlight colour and gives its label the window colour for
    ''' contrast, while the other panel gets the control colour. A missing side's box is greyed only
    ''' in the branch where the other side is selected, but it is disabled in every case.
    ''' </summary>
    Private Sub SynchroniseSelection()
        If _IsSelectedRight Then
            pnlLeft.BackColor = SystemColors.Control
            pnlRight.BackColor = SystemColors.Highlight

            If _ExpressionLeft Is Nothing Then rtbExpressionLeft.BackColor = SystemColors.Control
            lblExpressionLeft.ForeColor = SystemColors.ControlText
            lblExpressionRight.ForeColor = SystemColors.Window
        Else
            pnlLeft.BackColor = SystemColors.Highlight
            pnlRight.BackColor = SystemColors.Control

            If _ExpressionRight Is Nothing Then rtbExpressionRight.BackColor = SystemColors.Control
            lblExpressionLeft.ForeColor = SystemColors.Window
            lblExpressionRight.ForeColor = SystemColors.ControlText
        End If
        If _ExpressionLeft Is Nothing Then rtbExpressionLeft.Enabled = False
        If _ExpressionRight Is Nothing Then rtbExpressionRight.Enabled = False
    End Sub

    ''' <summary>
    ''' Each single-click handler only moves the selection. Its double-click twin on the same
    ''' control commits through DataProcess, and the labels behave the same as their panels.
    ''' </summary>
    Private Sub pnlLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeft.Click
        ' -------------------------------------------------------------------------------------
        ' This manages the pnlLeft Click
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = False
        SynchroniseSelection()
    End Sub

    Private Sub pnlLeft_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeft.DoubleClick
        ' -------------------------------------------------------------------------------------
        ' This manages the pnlLeft DoubleClick
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = False
        DataProcess()
    End Sub

    Private Sub lblExpressionLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblExpressionLeft.Click
        ' -------------------------------------------------------------------------------------
        ' This manages the lblExpressionLeft Click
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = False
        SynchroniseSelection()
    End Sub

    Private Sub lblExpressionLeft_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblExpressionLeft.DoubleClick
        ' -------------------------------------------------------------------------------------
        ' This manages the lblExpressionLeft DoubleClick
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = False
        DataProcess()
    End Sub

    Private Sub pnlRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRight.Click
        ' -------------------------------------------------------------------------------------
        ' This manages the pnlRight Click
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = True
        SynchroniseSelection()
    End Sub

    Private Sub pnlRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRight.DoubleClick
        ' -------------------------------------------------------------------------------------
        ' This manages the pnlRight DoubleClick
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = True
        DataProcess()
    End Sub

    Private Sub lblExpressionRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblExpressionRight.Click
        ' -------------------------------------------------------------------------------------
        ' This manages the lblExpressionRight Click
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = True
        SynchroniseSelection()
    End Sub

    Private Sub lblExpressionRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblExpressionRight.DoubleClick
        ' -------------------------------------------------------------------------------------
        ' This manages the lblExpressionRight DoubleClick
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = True
        DataProcess()
    End Sub

    ''' <summary>
    ''' Focus entering a text box selects that side, so tabbing into the text or clicking it changes
    ''' the choice just as clicking the panel does.
    ''' </summary>
    Private Sub rtbExpressionLeft_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbExpressionLeft.GotFocus
        ' -------------------------------------------------------------------------------------
        ' This manages the rtbExpressionLeft GotFocus
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = False
        SynchroniseSelection()
    End Sub

    Private Sub rtbExpressionRight_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbExpressionRight.GotFocus
        ' -------------------------------------------------------------------------------------
        ' This manages the rtbExpressionRight GotFocus
        ' -------------------------------------------------------------------------------------
        _IsSelectedRight = True
        SynchroniseSelection()
    End Sub

    ''' <summary>
    ''' Commits the current selection, the same as a double click.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' -------------------------------------------------------------------------------------
        ' This manages the OK
        ' -------------------------------------------------------------------------------------
        DataProcess()
    End Sub

    ''' <summary>
    ''' Cancel sets Result to Nothing and closes without calling SaveFromForm, so window size or
    ''' position changes made during this visit are not stored.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' -------------------------------------------------------------------------------------
        ' This manages the Cancel
        ' -------------------------------------------------------------------------------------
        Result = Nothing
        Me.Close()
    End Sub

    Private Sub DataProcess()
        ' Both tests are plain Is Nothing checks, so the non-short-circuit And has no side
        ' effects. When exactly one side exists, InitialiseForm has already pointed the selection
        ' at it.
        If _ExpressionLeft Is Nothing And _ExpressionRight Is Nothing Then
            Result = Nothing
        Else
            If _IsSelectedRight Then
                Result = _ExpressionRight
            Else
                Result = _ExpressionLeft
            End If
        End If

        ' Metrics are saved while the form is still open, before Close, so its current size and
        ' position are recorded.
        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Me.Close()
    End Sub
#End Region

End Class

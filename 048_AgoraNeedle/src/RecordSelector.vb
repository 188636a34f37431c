' A Windows Forms user control that shows record-navigation buttons, a record-number box and a
' count label in one row, and turns user actions into a cancellable event sequence. A navigation
' action raises BeforeAnything, clamps the index with EnsureRecordIndexValid, raises
' BeforeCurrentRecordChange, updates _RecordCurrent and _DisplayMode, calls Synchronise and then
' raises CurrentRecordChange. Synchronise is the one layout pass: it positions the shown controls
' from left to right, gives the record box the leftover width, and copies the Allow and Show flags
' into the context menu. The constructor builds that menu once, and its items call the same click
' handlers as the buttons. Each property setter stores its value and then calls Synchronise.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Public Class RecordSelector

    ''' <summary>
    ''' InitializeComponent runs first so that the child controls exist when ApplyPopup assigns the
    ''' menu to each of them. Browse mode is set explicitly because the field's default is the
    ''' enum's first member, IsInvalid.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        _DisplayMode = DisplayModes.IsBrowse
        InitialisePopup()

    End Sub

#Region "Overridden"
    ''' <summary>
    ''' Refresh only re-runs the layout pass; MyBase.Refresh is not called here.
    ''' </summary>
    Public Overrides Sub Refresh()
        Synchronise()
    End Sub
#End Region

#Region "Display Layout and Synchronisation"
    ''' <summary>
    ''' This is the smallest width, in pixels, that Synchronise will give the record box. If less is
    ''' left, the control is widened instead.
    ''' </summary>
    Const txtWidthMin As Integer = 30

    ''' <summary>
    ''' These are the bounds for a typed record number. The minimum is 0 when there are no records
    ''' and 1 otherwise. Synchronise sets the maximum to _RecordCount, so Integer.MaxValue only
    ''' holds until the first pass.
    ''' </summary>
    Private tbnRecordCurrentMinimum As Integer = 0
    Private tbnRecordCurrentMaximum As Integer = Integer.MaxValue

    ''' <summary>
    ''' x is a running left edge that SynchroniseControl advances. The left-hand controls are placed
    ''' first. The width still free is then worked out from the right-hand controls that will be
    ''' shown, and the record box gets all of it. The right-hand controls are placed last, after the
    ''' box, so they finish at the right edge.
    ''' </summary>
    Private Sub Synchronise()
        Dim x As Integer = 0

        ' The height is forced to 23 on every pass, so a height set by the caller does not last.
        Me.Height = 23

        ' A delay of zero makes the tooltips appear as soon as the pointer rests on a button.
        ToolTip.InitialDelay = 0

        ' Controls to display on left hand side
        SynchroniseControl(lblRecord, _IsShowLabelRecord, x)

        SynchroniseControl(cmdAssistFirst, _IsAllowCommandFirst, x)
        ' Tooltip texts come from translation keys and are set again on every pass.
        ToolTip.SetToolTip(cmdAssistFirst, NeedleMain.oAgora.Translate("@WEEK_FIRST"))
        SynchroniseControl(cmdAssistPrevious, _IsAllowCommandPrevious, x)
        ToolTip.SetToolTip(cmdAssistPrevious, NeedleMain.oAgora.Translate("@PREVIOUS"))

        ' Calculate available space
        ' Position controls to be RIGHT ALIGNED (this permits any width limitation to be 
        ' enforced on the Record TEXTBOX. Note that UC_RecordSelector.Refresh should be 
        ' called to enforce any width restriction on the text box.

        Dim width_available As Integer = Me.Width - x
        ' Space left for the record box after the right-hand controls. Each is counted as its
        ' width plus a 1-pixel gap. With default flags and Width 464: 464 - 50 - 25 - 25 - 25
        ' = 339.
        If _IsAllowCommandGoto Then width_available -= (cmdAssistGoto.Width + 1)
        If _IsAllowCommandNext Then width_available -= (cmdAssistNext.Width + 1)
        If _IsAllowCommandLast Then width_available -= (cmdAssistLast.Width + 1)
        If _IsAllowCommandNew Then width_available -= (cmdAssistNew.Width + 1)
        If _IsAllowCommandSave Then width_available -= (cmdAssistSave.Width + 1)
        If _IsAllowCommandDelete Then width_available -= (cmdAssistDelete.Width + 1)
        If _IsShowLabelRecordCount Then width_available -= (lblRecordCount.Width + 1)

        ' If the control is too narrow for the record box, it is widened and this pass stops. The
        ' Width change raises Resize, which runs Synchronise again with the new width. Example
        ' with default flags: Width 120 gives 120 - 50 - 75 = -5, so Width grows by 35 to 155
        ' and the next pass gets exactly 30.
        If width_available < txtWidthMin Then
            Me.Width += txtWidthMin - width_available
            Exit Sub
        End If

        ' The width must be set before SynchroniseControl, because x advances by the box's new
        ' width. With default flags and Width 464, the box spans 50 to 388 and x becomes 390.
        ' Goto, Next and Last then start at 390, 415 and 440.
        tbnRecordCurrent.Width = width_available ' return available space to textbox

        SynchroniseControl(tbnRecordCurrent, _IsShowTextBoxRecord, x)

        ' With no records the box is disabled and its minimum drops to 0. This matches
        ' EnsureRecordIndexValid, which clamps the current record to 0 when the count is 0.
        If _RecordCount = 0 Then
            tbnRecordCurrent.Enabled = False
            tbnRecordCurrentMinimum = 0
        Else
            tbnRecordCurrent.Enabled = True
            tbnRecordCurrentMinimum = 1
        End If

        tbnRecordCurrentMaximum = _RecordCount
        tbnRecordCurrent.Text = _RecordCurrent.ToString

        ' The box's own upper limit follows the record count, so it cannot hold a number above the
        ' last record.
        tbnRecordCurrent.MaximumValue = tbnRecordCurrentMaximum

        ' The new-record box sits exactly over the number box. SynchroniseDisplayMode shows at
        ' most one of the two.
        txtRecordNew.Location = tbnRecordCurrent.Location
        txtRecordNew.Size = tbnRecordCurrent.Size

        ' This must come after SynchroniseControl, which has just made the number box visible. In
        ' new mode the number box is hidden again here; if the order were reversed, it would
        ' reappear.
        SynchroniseDisplayMode()

        ' Controls on right hand side

        SynchroniseControl(cmdAssistGoto, _IsAllowCommandGoto, x)
        ToolTip.SetToolTip(cmdAssistGoto, NeedleMain.oAgora.Translate("@WORKSHT_GOTO"))

        SynchroniseControl(cmdAssistNext, _IsAllowCommandNext, x)
        ToolTip.SetToolTip(cmdAssistNext, NeedleMain.oAgora.Translate("@NEXT"))
        SynchroniseControl(cmdAssistLast, _IsAllowCommandLast, x)
        ToolTip.SetToolTip(cmdAssistLast, NeedleMain.oAgora.Translate("@LAST"))
        SynchroniseControl(cmdAssistNew, _IsAllowCommandNew, x)
        ToolTip.SetToolTip(cmdAssistNew, NeedleMain.oAgora.Translate("@NEW"))
        SynchroniseControl(cmdAssistSave, _IsAllowCommandSave, x)
        ToolTip.SetToolTip(cmdAssistSave, NeedleMain.oAgora.Translate("@SAVE"))
        SynchroniseControl(cmdAssistDelete, _IsAllowCommandDelete, x)
        ToolTip.SetToolTip(cmdAssistDelete, NeedleMain.oAgora.Translate("@DELETE"))
        SynchroniseControl(lblRecordCount, _IsShowLabelRecordCount, x)

        ' The count label's width was already counted in the free space above. That width is the
        ' one the label had before this text was set.
        lblRecordCount.Text = NeedleMain.oAgora.Translate("@RECORD_OF%", _RecordCount.ToString)

        ' This keeps the context menu's items in step with the flags that were just applied to the
        ' buttons.
        SynchronisePopup()

    End Sub

    ''' <summary>
    ''' A hidden control leaves x unchanged, so the next shown control closes the gap. A shown
    ''' control advances x by its width plus 1. For example, with x = 0 a 24-wide button gets Left 0
    ''' and x becomes 25.
    ''' </summary>
    Private Sub SynchroniseControl(ByVal c As Control, ByVal IsShown As Boolean, ByRef x As Integer)

        If IsShown Then
            c.Visible = True
            c.Left = x
            x += c.Width + 1
        Else
            c.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Synchronise can change Width, which raises Resize again, so this handler also finishes the
    ''' widening loop. No pass runs while the parent form is minimised.
    ''' </summary>
    Private Sub RecordSelector_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Synchronise sizes and positions when form is resized

        If Not Me.ParentForm Is Nothing Then
            If Me.ParentForm.WindowState = FormWindowState.Minimized Then Exit Sub
        End If

        Synchronise()

    End Sub

    ''' <summary>
    ''' In browse mode, nothing happens when the current record is already 1. In new mode, First
    ''' only returns to browse mode and leaves _RecordCurrent unchanged. For example, IsNew with
    ''' record 5 ends as browse at record 5.
    ''' </summary>
    Private Sub cmdAssistFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistFirst.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        If _DisplayMode = DisplayModes.IsBrowse And _RecordCurrent = 1 Then Exit Sub
        ea.Style = EventArgActionStyle.Navigate
        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        If _DisplayMode <> DisplayModes.IsNew Then _RecordCurrent = 1
        _DisplayMode = DisplayModes.IsBrowse

        Synchronise()
        RaiseEvent CurrentRecordChange()

    End Sub

    ''' <summary>
    ''' In browse mode this stops at record 1. As with First, in new mode it returns to browse mode
    ''' without moving.
    ''' </summary>
    Private Sub cmdAssistPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistPrevious.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        If _DisplayMode = DisplayModes.IsBrowse And _RecordCurrent = 1 Then Exit Sub
        ea.Style = EventArgActionStyle.Navigate
        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        If _DisplayMode <> DisplayModes.IsNew Then _RecordCurrent -= 1
        _DisplayMode = DisplayModes.IsBrowse

        Synchronise()
        RaiseEvent CurrentRecordChange()

    End Sub

    ''' <summary>
    ''' In browse mode this stops when the current record equals the count. In new mode it only
    ''' returns to browse mode.
    ''' </summary>
    Private Sub cmdAssistNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistNext.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        If _DisplayMode = DisplayModes.IsBrowse And _RecordCurrent = _RecordCount Then Exit Sub
        ea.Style = EventArgActionStyle.Navigate
        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        If _DisplayMode <> DisplayModes.IsNew Then _RecordCurrent += 1
        _DisplayMode = DisplayModes.IsBrowse

        Synchronise()
        RaiseEvent CurrentRecordChange()

    End Sub

    ''' <summary>
    ''' This has the same guard as Next. In browse mode the current record jumps to the count.
    ''' </summary>
    Private Sub cmdAssistLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistLast.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        If _DisplayMode = DisplayModes.IsBrowse And _RecordCurrent = _RecordCount Then Exit Sub
        ea.Style = EventArgActionStyle.Navigate
        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        If _DisplayMode <> DisplayModes.IsNew Then _RecordCurrent = _RecordCount
        _DisplayMode = DisplayModes.IsBrowse

        Synchronise()
        RaiseEvent CurrentRecordChange()

    End Sub

    ''' <summary>
    ''' The click handler ignores its sender and arguments, so passing Nothing for both is enough.
    ''' </summary>
    Public Sub DoNewClick() ' invoked externally when the New button is not visible, but should be clickable.
        cmdAssistNew_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' This does not move _RecordCurrent. It switches to new mode and raises NewClick instead of
    ''' CurrentRecordChange. Clicking again while already in new mode does nothing.
    ''' </summary>
    Private Sub cmdAssistNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistNew.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        If _DisplayMode = DisplayModes.IsNew Then Exit Sub
        ea.Style = EventArgActionStyle.New
        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        _DisplayMode = DisplayModes.IsNew

        Synchronise()
        RaiseEvent NewClick()

    End Sub

    ''' <summary>
    ''' This applies a typed record number. Empty or blank text leaves everything as it was. Style
    ''' is not set on this path, so it stays at whatever BeforeAnything handlers left, which is None
    ''' by default.
    ''' </summary>
    Private Sub tbnRecordCurrent_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbnRecordCurrent.Leave

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        If tbnRecordCurrent.Text.Trim = "" Then Exit Sub 'invalid entry
        ' A number below the first record is brought up to it when taken, not while it is typed.
        If CInt(tbnRecordCurrent.Text) < tbnRecordCurrentMinimum Then tbnRecordCurrent.Text = tbnRecordCurrentMinimum.ToString

        ' The comparison is between strings. For example, with record 3 and typed "03", the
        ' strings differ, so the events still fire and CInt stores 3.
        If _DisplayMode = DisplayModes.IsBrowse And _RecordCurrent.ToString = tbnRecordCurrent.Text Then Exit Sub 'nothing has changed

        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        ' In new mode the typed number is not stored; the control only returns to browse mode.
        If _DisplayMode <> DisplayModes.IsNew Then _RecordCurrent = CInt(tbnRecordCurrent.Text)

        _DisplayMode = DisplayModes.IsBrowse

        Synchronise()
        RaiseEvent CurrentRecordChange()

    End Sub

    ''' <summary>
    ''' Any mode other than IsBrowse, including IsInvalid, shows the new-record box. Both boxes stay
    ''' hidden when _IsShowTextBoxRecord is False.
    ''' </summary>
    Private Sub SynchroniseDisplayMode()

        If _DisplayMode = DisplayModes.IsBrowse Then ' display FALSE
            txtRecordNew.Visible = False
            tbnRecordCurrent.Visible = _IsShowTextBoxRecord

        Else ' display TRUE
            txtRecordNew.Visible = _IsShowTextBoxRecord
            tbnRecordCurrent.Visible = False

        End If

    End Sub
    ''' <summary>
    ''' Entering the new-record box takes the control out of new mode and hands focus to the number
    ''' box, without a full layout pass. With no records it stays in new mode.
    ''' </summary>
    Private Sub txtRecordNew_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRecordNew.Enter

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        If _RecordCount = 0 Then Exit Sub

        EnsureRecordIndexValid()

        RaiseEvent BeforeCurrentRecordChange(ea)
        If ea.Cancel Then Exit Sub

        _DisplayMode = DisplayModes.IsBrowse
        SynchroniseDisplayMode()

        ' When focus later leaves the number box, tbnRecordCurrent_Leave runs and applies any
        ' typed number.
        tbnRecordCurrent.Focus()

        RaiseEvent CurrentRecordChange()

    End Sub
#End Region

#Region "Context Menu"

    ''' <summary>
    ''' This clears the target strip and image list and copies this control's images into the list.
    ''' It then builds a Navigate submenu (Goto, a separator, First to Last), a separator, and New,
    ''' Save and Delete. Images are taken by position up to index 6, so the copied list must hold at
    ''' least seven images. Each call replaces the _tsi fields, so SynchronisePopup only tracks the
    ''' strip built last.
    ''' </summary>
    Public Sub GenerateContextMenuStrip(ByVal TargetStrip As ContextMenuStrip, ByVal TargetImageList As ImageList)
        TargetStrip.Items.Clear()
        TargetImageList.Images.Clear()
        NeedleMain.ObjectTool.ImageListCopyAllImages(ImageList1, TargetImageList)
        TargetStrip.ImageList = TargetImageList

        ' Navigate menu item: _tsmiNavigate
        _tsmiNavigate = New System.Windows.Forms.ToolStripMenuItem
        _tsmiNavigate.Text = NeedleMain.oAgora.Translate("@SQL_NAVIGATE &A")


        ' Goto menu item _tsiGoto
        Dim tsMi As New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiNavigateGoto"
            .Tag = "Goto"
            .Text = NeedleMain.oAgora.Translate("@WORKSHT_GOTO &G")
            AddHandler .Click, AddressOf cmdAssistGoto_Click
        End With

        _tsmiNavigate.DropDownItems.Add(tsMi)
        _tsiGoto = tsMi
        ' Visibility starts from the current flags; SynchronisePopup refreshes it later.
        _tsiGoto.Visible = _IsAllowCommandGoto

        _tsmiNavigate.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

        ' First menu item: _tsiFirst
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiNavigateFirst"
            .Text = NeedleMain.oAgora.Translate("@WEEK_FIRST &F")
            .Image = TargetImageList.Images.Item(0)
            AddHandler .Click, AddressOf cmdAssistFirst_Click
        End With

        _tsmiNavigate.DropDownItems.Add(tsMi)
        _tsiFirst = tsMi
        _tsiFirst.Visible = _IsAllowCommandFirst

        ' Previous menu item: _tsiPrevious
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiNavigatePrevious"
            .Text = NeedleMain.oAgora.Translate("@PREVIOUS &P")
            .Image = TargetImageList.Images.Item(1)
            AddHandler .Click, AddressOf cmdAssistPrevious_Click
        End With

        _tsmiNavigate.DropDownItems.Add(tsMi)
        _tsiPrevious = tsMi
        _tsiPrevious.Visible = _IsAllowCommandPrevious

        ' Next menu item: _tsiNext
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiNavigateNext"
            .Text = NeedleMain.oAgora.Translate("@NEXT &N")
            .Image = TargetImageList.Images.Item(2)
            AddHandler .Click, AddressOf cmdAssistNext_Click
        End With

        _tsmiNavigate.DropDownItems.Add(tsMi)
        _tsiNext = tsMi
        _tsiNext.Visible = _IsAllowCommandNext

        ' Last menu item: _tsiLast
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiNavigateLast"
            .Text = NeedleMain.oAgora.Translate("@LAST")
            .Image = TargetImageList.Images.Item(3)
            AddHandler .Click, AddressOf cmdAssistLast_Click
        End With

        _tsmiNavigate.DropDownItems.Add(tsMi)
        _tsiLast = tsMi
        _tsiLast.Visible = _IsAllowCommandLast

        ' The separator is kept in a field so that it can be hidden together with the Navigate
        ' submenu.
        TargetStrip.Items.Add(_tsmiNavigate)

        _tssNavigate = New System.Windows.Forms.ToolStripSeparator
        TargetStrip.Items.Add(_tssNavigate)

        ' Add menu item: _tsiNew
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiNew"
            .Text = NeedleMain.oAgora.Translate("@NEW&")
            ' Image 4 goes to New, image 6 to Save and image 5 to Delete, so the image order
            ' differs from the menu order.
            .Image = TargetImageList.Images.Item(4)
            AddHandler .Click, AddressOf cmdAssistNew_Click
        End With
        TargetStrip.Items.Add(tsMi)
        _tsiNew = tsMi
        _tsiNew.Visible = _IsAllowCommandNew


        ' Save menu item: _tsiSave
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiSave"
            .Text = NeedleMain.oAgora.Translate("@SAVE&")
            .Image = TargetImageList.Images.Item(6)
            AddHandler .Click, AddressOf cmdAssistSave_Click
        End With
        TargetStrip.Items.Add(tsMi)
        _tsiSave = tsMi
        _tsiSave.Visible = _IsAllowCommandSave

        ' Delete menu item: _tsiDelete
        tsMi = New System.Windows.Forms.ToolStripMenuItem
        With tsMi
            .Name = "tsmiDelete"
            .Text = NeedleMain.oAgora.Translate("@DELETE&")
            .Image = TargetImageList.Images.Item(5)
            AddHandler .Click, AddressOf cmdAssistDelete_Click
        End With
        TargetStrip.Items.Add(tsMi)
        _tsiDelete = tsMi
        _tsiDelete.Visible = _IsAllowCommandDelete

    End Sub

    ''' <summary>
    ''' The menu built here is the control's own, and it is attached to the control and its
    ''' children. The Opening handler is added only once, here.
    ''' </summary>
    Private Sub InitialisePopup()

        GenerateContextMenuStrip(_PopupMenu, _PopupMenuImageList)
        AddHandler _PopupMenu.Opening, AddressOf Popup_Opening
        ApplyPopup(_PopupMenu)

    End Sub

    ''' <summary>
    ''' Passing Nothing removes the menu from the control and from its direct children; nested
    ''' controls are not reached.
    ''' </summary>
    Private Sub ApplyPopup(ByVal cms As ContextMenuStrip)
        'Parameter is passsed to allow removal of ContextMenuStrip

        Me.ContextMenuStrip = cms
        'apply the same popup to all child controls

        Dim c As Control

        For Each c In Me.Controls
            c.ContextMenuStrip = cms
        Next c

    End Sub

    ''' <summary>
    ''' Each item is checked for Nothing because the items only exist after GenerateContextMenuStrip
    ''' has run. The Navigate submenu and its separator are hidden together when none of the five
    ''' navigation flags is set.
    ''' </summary>
    Private Sub SynchronisePopup()

        If Not _tsiGoto Is Nothing Then _tsiGoto.Visible = _IsAllowCommandGoto
        If Not _tsiFirst Is Nothing Then _tsiFirst.Visible = _IsAllowCommandFirst
        If Not _tsiPrevious Is Nothing Then _tsiPrevious.Visible = _IsAllowCommandPrevious
        If Not _tsiNext Is Nothing Then _tsiNext.Visible = _IsAllowCommandNext
        If Not _tsiLast Is Nothing Then _tsiLast.Visible = _IsAllowCommandLast
        If Not _tsiNew Is Nothing Then _tsiNew.Visible = _IsAllowCommandNew
        If Not _tsiSave Is Nothing Then _tsiSave.Visible = _IsAllowCommandSave
        If Not _tsiDelete Is Nothing Then _tsiDelete.Visible = _IsAllowCommandDelete

        If Not _tsmiNavigate Is Nothing Then
            _tsmiNavigate.Visible = (_IsAllowCommandGoto Or _IsAllowCommandFirst Or _IsAllowCommandPrevious Or _IsAllowCommandNext Or _IsAllowCommandLast)
            ' The separator is created in the same method as _tsmiNavigate, so it exists whenever
            ' _tsmiNavigate does.
            _tssNavigate.Visible = _tsmiNavigate.Visible
        End If

    End Sub

    ''' <summary>
    ''' A cancel from BeforeAnything only skips the refresh; the menu still opens. Only a False
    ''' _IsShowContextMenu sets e.Cancel and stops it from opening.
    ''' </summary>
    Private Sub Popup_Opening(ByVal sender As Object, ByVal e As CancelEventArgs)
        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()
        If Not _IsShowContextMenu Then
            e.Cancel = True
            Exit Sub ' prevents popup from appearing
        End If

        SynchronisePopup()

    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' The result of Save is not used here.
    ''' </summary>
    Private Sub cmdAssistSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistSave.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        Save()

    End Sub

    ''' <summary>
    ''' The function returns False (the default) when a SaveClick handler sets Cancel. Otherwise it
    ''' returns to browse mode, runs a layout pass and returns True. It does not raise
    ''' BeforeAnything itself.
    ''' </summary>
    Private Function Save() As Boolean

        Dim ea As New EventArgs
        ea.Style = EventArgActionStyle.Save
        RaiseEvent SaveClick(ea)
        If ea.Cancel Then Exit Function

        _DisplayMode = DisplayModes.IsBrowse

        Synchronise()

        Save = True

    End Function


    ''' <summary>
    ''' Delete is ignored in new mode. The record count is not changed here; the DeleteClick handler
    ''' has to set RecordCount.
    ''' </summary>
    Private Sub cmdAssistDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistDelete.Click

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()
        If _DisplayMode = DisplayModes.IsNew Then Exit Sub

        RaiseEvent DeleteClick()

    End Sub

    ''' <summary>
    ''' The control does not move to any record itself. It passes a lookup description, titled with
    ''' the translated Goto text plus "...", to GotoClick handlers.
    ''' </summary>
    Private Sub cmdAssistGoto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistGoto.Click
        Dim LookupData As New Lookup.DetailBasic

        Dim ea As New EventArgs
        RaiseEvent BeforeAnything(ea)
        If ea.Cancel Then Exit Sub

        EnsureRecordIndexValid()

        ' Raise "Goto" function...
        LookupData.Text = NeedleMain.oAgora.Translate("@WORKSHT_GOTO") & "..."
        LookupData.Icon = Nothing
        RaiseEvent GotoClick(LookupData)

    End Sub

#End Region

#Region " RecordSelector Properties "

    ''' <summary>
    ''' This only clamps from above. For example, count 4 with current 7 gives 4, and count 0 gives
    ''' 0. A value below 1 is left as it is.
    ''' </summary>
    Private Sub EnsureRecordIndexValid()
        ' THIS LOGIC WAS PLACED IN THE RECORD COUNT PROPERTY
        ' WHEN RECORDCOUNT CHANGED (GENERALLY DECREMENTED) THE CURRENT
        ' RECORD NEEDED TO BE ENSURED

        If _RecordCurrent > _RecordCount Then _RecordCurrent = _RecordCount

    End Sub


    ''' <summary>
    ''' Enter applies the typed number without waiting for focus to leave. Setting Handled stops
    ''' further processing of the key. When focus does leave later, the Leave logic finds nothing
    ''' changed in browse mode.
    ''' </summary>
    Private Sub tbnRecordCurrent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbnRecordCurrent.KeyDown
        ' ALLOWS ENTER KEY TO COMPLETE CURRENT RECORD ENTRY AND MOVE TO
        ' IT'S SPECIFIED LOCATION

        If e.KeyCode = Keys.Enter Then
            tbnRecordCurrent_Leave(Nothing, Nothing) ' FORCE LEAVE EVENT
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' By default the number box and the five navigation commands are on, and New, Delete, Save and
    ''' both labels are off.
    ''' </summary>
    Private _IsShowLabelRecord As Boolean = False
    Private _IsShowLabelRecordCount As Boolean = False
    Private _IsShowTextBoxRecord As Boolean = True
    Private _IsAllowCommandGoto As Boolean = True
    Private _IsAllowCommandFirst As Boolean = True
    Private _IsAllowCommandPrevious As Boolean = True
    Private _IsAllowCommandNext As Boolean = True
    Private _IsAllowCommandLast As Boolean = True
    Private _IsAllowCommandNew As Boolean = False
    Private _IsAllowCommandDelete As Boolean = False
    Private _IsAllowCommandSave As Boolean = False

    Private _RecordCount As Integer = 0
    ''' <summary>
    ''' The current record starts at 1 while the count is 0. The first EnsureRecordIndexValid call
    ''' lowers it to 0.
    ''' </summary>
    Private _RecordCurrent As Integer = 1
    Private _IsShowContextMenu As Boolean = True

    ''' <summary>
    ''' There is no equality check, so every assignment runs a full layout pass, even when the value
    ''' is unchanged.
    ''' </summary>
    Public Property IsAllowCommandGoto() As Boolean
        Get
            IsAllowCommandGoto = _IsAllowCommandGoto
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandGoto = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandSave() As Boolean
        Get
            IsAllowCommandSave = _IsAllowCommandSave
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandSave = Value
            Synchronise()
        End Set
    End Property
    Public Property IsShowLabelRecord() As Boolean
        Get
            IsShowLabelRecord = _IsShowLabelRecord
        End Get
        Set(ByVal Value As Boolean)
            _IsShowLabelRecord = Value
            Synchronise()
        End Set
    End Property
    Public Property IsShowTextBoxRecord() As Boolean
        Get
            IsShowTextBoxRecord = _IsShowTextBoxRecord
        End Get
        Set(ByVal Value As Boolean)
            _IsShowTextBoxRecord = Value
            Synchronise()
        End Set
    End Property
    Public Property IsShowLabelRecordCount() As Boolean
        Get
            IsShowLabelRecordCount = _IsShowLabelRecordCount
        End Get
        Set(ByVal Value As Boolean)
            _IsShowLabelRecordCount = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandFirst() As Boolean
        Get
            IsAllowCommandFirst = _IsAllowCommandFirst
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandFirst = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandPrevious() As Boolean
        Get
            IsAllowCommandPrevious = _IsAllowCommandPrevious
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandPrevious = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandNext() As Boolean
        Get
            IsAllowCommandNext = _IsAllowCommandNext
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandNext = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandLast() As Boolean
        Get
            IsAllowCommandLast = _IsAllowCommandLast
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandLast = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandNew() As Boolean
        Get
            IsAllowCommandNew = _IsAllowCommandNew
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandNew = Value
            Synchronise()
        End Set
    End Property
    Public Property IsAllowCommandDelete() As Boolean
        Get
            IsAllowCommandDelete = _IsAllowCommandDelete
        End Get
        Set(ByVal Value As Boolean)
            _IsAllowCommandDelete = Value
            Synchronise()
        End Set
    End Property
    ''' <summary>
    ''' The index is clamped before the layout pass, so the number box never shows a record above
    ''' the new count.
    ''' </summary>
    Public Property RecordCount() As Integer
        Get
            RecordCount = _RecordCount
        End Get
        Set(ByVal Value As Integer)

            _RecordCount = Value
            EnsureRecordIndexValid()

            Synchronise()

        End Set
    End Property
    ''' <summary>
    ''' The value is stored without clamping. The next action, or the next RecordCount assignment,
    ''' clamps it through EnsureRecordIndexValid.
    ''' </summary>
    Public Property RecordCurrent() As Integer
        Get
            RecordCurrent = _RecordCurrent
        End Get
        Set(ByVal Value As Integer)
            _RecordCurrent = Value

            Synchronise()
        End Set
    End Property
    Private _DisplayMode As DisplayModes
    ''' <summary>
    ''' Setting IsNew raises NewClick before the layout pass, and does so on every assignment.
    ''' BeforeAnything and BeforeCurrentRecordChange are not raised on this path.
    ''' </summary>
    Public Property DisplayMode() As DisplayModes
        Get
            DisplayMode = _DisplayMode
        End Get
        Set(ByVal Value As DisplayModes)
            _DisplayMode = Value
            If Value = DisplayModes.IsNew Then
                RaiseEvent NewClick()
            End If
            Synchronise()
        End Set
    End Property
    ''' <summary>
    ''' This swaps the menu on the control and its children without a layout pass. Popup_Opening
    ''' also checks the flag.
    ''' </summary>
    Public Property IsShowContextMenu() As Boolean
        Get
            IsShowContextMenu = _IsShowContextMenu
        End Get
        Set(ByVal Value As Boolean)
            _IsShowContextMenu = Value
            If Value Then
                ApplyPopup(_PopupMenu)
            Else
                ApplyPopup(Nothing)
            End If
        End Set
    End Property
#End Region

#Region " RecordSelector Events "

    ''' <summary>
    ''' IsInvalid is 0, which makes it the default for any unassigned DisplayModes value.
    ''' </summary>
    Public Enum DisplayModes
        IsInvalid
        IsBrowse
        IsNew
    End Enum
    ''' <summary>
    ''' Inside this class, the name EventArgs refers to this structure; handler signatures name
    ''' System.EventArgs in full. Because it is a value type, the events take it ByRef so that
    ''' handlers can return Cancel and Style.
    ''' </summary>
    Public Structure EventArgs
        Public Cancel As Boolean
        Public Style As EventArgActionStyle
    End Structure
    ''' <summary>
    ''' Within this class, only Navigate, New and Save are ever assigned to Style.
    ''' </summary>
    Public Enum EventArgActionStyle
        None
        Navigate
        Save
        [New]
        Delete
        ''' <summary>
        ''' Leave the record and drop its edits without asking.
        ''' </summary>
        Discard
    End Enum

    ''' <summary>
    ''' BeforeCurrentRecordChange, SaveClick and BeforeAnything pass their argument ByRef so that a
    ''' handler's Cancel reaches the caller. The other events cannot cancel anything.
    ''' </summary>
    Public Event BeforeCurrentRecordChange(ByRef e As EventArgs)
    Public Event CurrentRecordChange()
    Public Event NewClick()
    Public Event DeleteClick()
    Public Event SaveClick(ByRef e As EventArgs)
    Public Event GotoClick(ByVal LookupData As Lookup.DetailBasic)
    Public Event BeforeAnything(ByRef e As EventArgs)

#End Region

#Region "Declarations"

    ''' <summary>
    ''' The control owns this menu and image list. GenerateContextMenuStrip can also fill a strip
    ''' supplied from outside.
    ''' </summary>
    Private _PopupMenu As New ContextMenuStrip
    Private _PopupMenuImageList As New ImageList

    ' Goto: _tsiGoto
    Private _tsiGoto As ToolStripItem
    ' First: _tsiFirst
    Private _tsiFirst As ToolStripItem
    ' Previous: _tsiPrevious
    Private _tsiPrevious As ToolStripItem
    ' Next: _tsiNext
    Private _tsiNext As ToolStripItem
    ' Last: _tsiLast
    Private _tsiLast As ToolStripItem
    ' New: _tsiNew
    Private _tsiNew As ToolStripItem
    ' Save: _tsiSave
    Private _tsiSave As ToolStripItem
    ' Delete: _tsiDelete
    Private _tsiDelete As ToolStripItem
    ' _tsmiNavigate   ' _tssNavigate
    Private _tsmiNavigate As ToolStripMenuItem, _tssNavigate As ToolStripSeparator

    ''' <summary>
    ''' The field name matches its type. The field is created with the class and configured again on
    ''' every Synchronise pass.
    ''' </summary>
    Private ToolTip As New ToolTip ' fades out by itself. Adding a constant delay helps show a more specific tooltip
#End Region

End Class

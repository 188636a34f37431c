' Shows items in a list view as a dialog and reports through Cancelled whether the user confirmed.
' OK clears the cancelled flag before closing. A double-click on an item does the same when
' AllowDoubleClickToSelectAndClose is set. On Shown the form is translated and the last column
' stretched across the list. A window metric recorder loads and saves window metrics through the
' WindowMetrics property.
Imports Agora.Common.Base
Imports Agora.Common.UI
Imports System.Windows.Forms

Public Class BasicLookupForm
    ''' <summary>
    ''' Starts True, so closing by any route other than OK or an accepted double-click reports a
    ''' cancel.
    ''' </summary>
    Private _cancelled As Boolean = True

    Public Property AllowDoubleClickToSelectAndClose As Boolean

    Private _autoSizeLastColumn As Boolean = True
    Public Property AutoSizeLastColumn As Boolean
        Get
            Return _autoSizeLastColumn
        End Get
        Set(ByVal value As Boolean)
            _autoSizeLastColumn = value
        End Set
    End Property

    Private _agora As Agora.Gateway.csAgora

    Private WithEvents wmRecorder As New WindowMetricRecorder(Me)

    Public Sub New(ByVal oAgora As Agora.Gateway.csAgora)

        _agora = oAgora

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.StartPosition() = FormStartPosition.Manual
        Me.Text = "Lookup"
        Me.Icon = CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "view", Agora.Common.Base.CommonIconStyle.Xp16)
        lvItems.MultiSelect = False

    End Sub


    Private Sub lvItems_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvItems.MouseDoubleClick

        If _allowDoubleClickToSelectAndClose = False Then Exit Sub

        Dim hitTest As ListViewHitTestInfo
        hitTest = lvItems.HitTest(e.Location)

        ' A double-click on empty space returns no item and leaves the form open.
        If hitTest.Item Is Nothing Then
            Exit Sub
        End If

        Cancelled = False

        Me.Close()

    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        _cancelled = False
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        _cancelled = True
        Me.Close()

    End Sub

    Private Sub BasicLookup_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        CommonUIBase.TranslateForm(Me)
        ' Runs the resize handler directly so the last column is sized on first display; the
        ' handler ignores its arguments, so Nothing is passed.
        lvItems_Resize(Nothing, Nothing)

    End Sub

    Public Property Cancelled() As Boolean
        Get
            Return _cancelled
        End Get
        Set(ByVal value As Boolean)
            _cancelled = value
        End Set
    End Property

    Private Sub lvItems_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvItems.Resize

        If _autoSizeLastColumn = True Then

            If lvItems.Columns.Count = 0 Then Exit Sub
            ' Skipped while minimised, so the column is not resized to the minimised list.
            If Me.WindowState = FormWindowState.Minimized Then Exit Sub

            ' Reserves a vertical scroll bar's width plus 4 pixels, and earlier columns are not
            ' subtracted. For example, a 300-pixel list with a 17-pixel scroll bar makes the last
            ' column 279 wide.
            lvItems.Columns(lvItems.Columns.Count - 1).Width = (lvItems.Width - SystemInformation.VerticalScrollBarWidth - 4)

        End If

    End Sub

    Private _windowMetrics As WindowMetrics
    Public Property WindowMetrics() As WindowMetrics
        Get
            Return _windowMetrics
        End Get
        Set(ByVal value As WindowMetrics)
            _windowMetrics = value
        End Set
    End Property

    Private Sub wmRecorder_LoadState(sender As Object, ByRef data As WindowMetrics) Handles wmRecorder.LoadState
        ' With nothing stored, the recorder's data is left unchanged.
        If _windowMetrics Is Nothing Then Exit Sub

        data = _windowMetrics
    End Sub

    Private Sub wmRecorder_SaveState(sender As Object, ByRef data As WindowMetrics) Handles wmRecorder.SaveState
        _windowMetrics = data
    End Sub

End Class

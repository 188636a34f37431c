Imports System.Windows.Forms
Partial Public Class LookupBasic

    Private _Data As Agora.Needle.Lookup.DetailBasic
    Private _IsResultValid As Boolean
    ''' <summary>
    ''' One shared instance keeps the column and direction between header clicks.
    ''' </summary>
    Private ColumnSorter As New Lookup.ColumnSorter

    Public ReadOnly Property IsResultValid() As Boolean
        Get
            Return (_IsResultValid)
        End Get
    End Property

    ''' <summary>
    ''' Data must not be Nothing. ManagedButtons is defaulted before InitialiseForm because
    ''' Synchronise iterates it.
    ''' </summary>
    Public Sub New(ByVal Data As Lookup.DetailBasic)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        _Data = Data

        'Check we don't have anything stupid
        If _Data.ManagedButtons Is Nothing Then _Data.ManagedButtons = New System.Collections.Generic.List(Of System.Windows.Forms.Button)

        'Set up the form.
        Call InitialiseForm()

    End Sub

    Private Sub InitialiseForm()

        'Populate default form properties
        NeedleMain.WindowMetrics.LoadToForm(Me, _Data.WindowMetrics)

        'Setup List View Sorting
        If Not _Data.SuppressSorting Then lvItem.ListViewItemSorter = ColumnSorter

        'Make sure the form is updated.
        Call Synchronise()
        ' Called directly so the last column is stretched as soon as the form opens.
        Call LookupBasic_Resize(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Rebuilds the caption, columns, rows and extra buttons from _Data on every call.
    ''' </summary>
    Private Sub Synchronise()

        'Make sure the text into text buttons
        NeedleMain.oAgora.FormTranslate(Me)

        'Basic Properties
        Text = NeedleMain.oAgora.Translate(_Data.Text)
        Icon = _Data.Icon

        'Populate the Icons
        With lvItem
            .SmallImageList = _Data.ImageList

            'Populate the columns
            .Columns.Clear()
            For i As Integer = 0 To _Data.ColumnHeader.Length - 1
                ' A zero width becomes 100, and the new value is written back into _Data.
                If _Data.ColumnHeader(i).Width = 0 Then _Data.ColumnHeader(i).Width = 100
                .Columns.Add(NeedleMain.oAgora.Translate(_Data.ColumnHeader(i).Text), _Data.ColumnHeader(i).Width, HorizontalAlignment.Left)
            Next i

            'Populate each row of items
            .Items.Clear()
            For i As Integer = 0 To _Data.Item.Length - 1
                Dim liCurrent As ListViewItem
                ' Value(0) fills the first column, so every item needs at least one value.
                liCurrent = .Items.Add(_Data.Item(i).Value(0))
                liCurrent.ImageIndex = _Data.Item(i).ImageIndex
                ' The Tag keeps the item's index in _Data.Item, so the row still maps back after
                ' sorting.
                liCurrent.Tag = i
                For j As Integer = 1 To _Data.Item(i).Value.Length - 1
                    liCurrent.SubItems.Add(_Data.Item(i).Value(j))
                Next j
                If _Data.Item(i).IsSelected Then liCurrent.Selected = True
                If _Data.Item(i).IsChecked Then liCurrent.Checked = True
            Next i
        End With

        'Add in additional items
        Dim Offset As Integer
        Dim Spacing As Integer
        ' The designer gap between Cancel and Help is 66 - 61 = 5, so extra buttons start at 89 +
        ' 5 = 94 and follow every 28 pixels.
        Spacing = cmdHelp.Top - cmdCancel.Bottom
        Offset = cmdHelp.Bottom + Spacing

        'Add to the end of the last button
        For i As Integer = 0 To _Data.ManagedButtons.Count - 1
            Me.Controls.Add(_Data.ManagedButtons(i))
            _Data.ManagedButtons(i).Size = cmdHelp.Size
            _Data.ManagedButtons(i).Location = New Point(cmdHelp.Left, Offset)
            Offset = Offset + cmdHelp.Height + Spacing
        Next i

    End Sub

    Private Sub lvItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvItem.DoubleClick
        'Double clicking simply chooses the item as provided the Checkbox mode is not enabled
        If lvItem.CheckBoxes Then Exit Sub

        'We don't want to process the data if there's no result to send back
        If Not ProcessData() Then Exit Sub
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        'We don't want to process the data if there's no result to
        'send back
        If Not ProcessData() Then Exit Sub
        Me.Close()

    End Sub

    ''' <summary>
    ''' Only this sets IsResultValid, so Cancel leaves it False. In checkbox mode it succeeds even
    ''' when nothing is checked.
    ''' </summary>
    Private Function ProcessData() As Boolean

        'Check the listitems
        If lvItem.CheckBoxes = False Then
            If lvItem.SelectedItems.Count = 0 Then
                ProcessData = False
                Exit Function
            End If
        End If

        'Save the Window Metrics
        NeedleMain.WindowMetrics.SaveFromForm(Me, _Data.WindowMetrics)

        'Set things up so that we flag that the result is valid
        _IsResultValid = True

        'Things seem fine and dandy, so lets return true
        Return (True)

    End Function

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        'Don't do anything.
        Me.Close()

    End Sub

    Private Sub LookupBasic_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim TotalColumnWidthExceptLast As Integer

        If _Data.IsAutoSizeColumnLast Then
            'Stretch the last column
            For i As Integer = 0 To lvItem.Columns.Count - 2
                TotalColumnWidthExceptLast = TotalColumnWidthExceptLast + lvItem.Columns(i).Width
            Next i
            ' Leaves 20 pixels spare. For a list 172 wide whose other column is 100 wide, the last
            ' column becomes 52. At least one column must exist.
            lvItem.Columns(lvItem.Columns.Count - 1).Width = lvItem.Width - TotalColumnWidthExceptLast - 20
        End If

    End Sub

    Private Sub lvItem_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvItem.ColumnClick

        ' A header click turns sorting on for good, even when it was suppressed.
        If _Data.SuppressSorting Then
            lvItem.ListViewItemSorter = ColumnSorter
            _Data.SuppressSorting = False
        End If

        ColumnSorter.ColumnIndex = e.Column
        ' Sorting starts as None, so the first click sorts Ascending.
        If ColumnSorter.Sorting = SortOrder.Ascending Then
            ColumnSorter.Sorting = SortOrder.Descending
        Else
            ColumnSorter.Sorting = SortOrder.Ascending
        End If
        lvItem.Sort()

    End Sub

    Public Property Data() As Lookup.DetailBasic
        Get
            Return (_Data)
        End Get
        Set(ByVal Data As Lookup.DetailBasic)
            ' The new data is applied at once, so its ManagedButtons must not be Nothing.
            _Data = Data
            Synchronise()
            Call LookupBasic_Resize(Nothing, Nothing)
        End Set
    End Property

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        NeedleMain.oAgora.HelpDisplay(_Data.HelpKey)
    End Sub

    ''' <summary>
    ''' Replaces the data and redraws, defaulting ManagedButtons as the constructor does.
    ''' </summary>
    Public Sub RefreshData(ByVal Data As Lookup.DetailBasic)
        _Data = Data

        'Check we don't have anything stupid
        If _Data.ManagedButtons Is Nothing Then _Data.ManagedButtons = New System.Collections.Generic.List(Of System.Windows.Forms.Button)

        Synchronise()
        Call LookupBasic_Resize(Nothing, Nothing)
    End Sub

End Class

Imports Agora.Needle

''' <summary>
''' Shows visible commands as a header panel plus large-icon ListView for each run of consecutive
''' commands sharing a group name.
''' </summary>
Public Class ucPanelGroupedList

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ''' <summary>
  ''' When True, double-click and Enter do nothing.
  ''' </summary>
  Public IsIgnoreEvents As Boolean

  Private Sub ItemDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If Me.IsIgnoreEvents Then Exit Sub

    Execute(sender)
  End Sub

  Private Sub ItemKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    If Me.IsIgnoreEvents Then Exit Sub

    Select Case e.KeyCode
      Case Keys.Enter
        Execute(sender)
    End Select
  End Sub


  ''' <summary>
  ''' With no focused item, or one that is not a ListViewItemExtender, the exception is caught and
  ''' logged as a warning.
  ''' </summary>
  Private Sub Execute(ByVal sender As Object)
    Dim aItem As ListViewItemExtender

    Try
      aItem = CType(DirectCast(sender, System.Windows.Forms.ListView).FocusedItem, ListViewItemExtender)

      aItem.ExecuteCommand()

    Catch ex As Exception
      oAgora.Debug.Warning("Unhandled error", ex.Message)
    End Try


  End Sub


  ''' <summary>
  ''' Rebuilds every group from Commands; an empty list leaves the previous panels and images in
  ''' place.
  ''' </summary>
  Public Sub EnsureListViewContainsCommands(ByVal Commands As List(Of Command), ByVal PanelImages As System.Windows.Forms.ImageList)

    Dim ControlGroupName As String
    Dim ListView As System.Windows.Forms.ListView
    Dim Command As Command
    Dim pnlCtrl As Needle.ucPanelControlListWithHeader
    Dim i As Integer
    Dim j As Integer
    Dim lvi As ListViewItemExtender
    Dim ico As System.Drawing.Icon
    Dim m As IconManager


    Try

      'If there aren't any commands then don't bother.
      If Commands.Count = 0 Then Exit Sub

      'Reset the imagelist.
      PanelImages.Images.Clear()
      ' 32x32 matches the Medium32 icons requested below.
      PanelImages.ImageSize = New System.Drawing.Size(32, 32)

      'Remove any events from the existing listviews
      '(which will result in everything being wiped out).
      For i = 0 To Me.pnlMain.Controls.Count - 1
        ' Detaches the handlers added below before the old panels are discarded.
        RemoveHandler Me.pnlMain.Controls(i).Controls.Item(1).DoubleClick, AddressOf Me.ItemDoubleClick
        RemoveHandler Me.pnlMain.Controls(i).Controls.Item(1).KeyDown, AddressOf Me.ItemKeyDown
      Next

      'Clear the existing controls because they are no longer needed.
      For i = Me.pnlMain.Controls.Count - 1 To 0 Step -1
        Me.pnlMain.Controls(i).Dispose()
      Next
      Me.pnlMain.Controls.Clear()

      ControlGroupName = ""
      pnlCtrl = Nothing
      ListView = Nothing

      For j = 0 To Commands.Count - 1

        Command = Commands.Item(j)

        'We don't bother with the command if we can't see it.
        If Command.Visible Then

          'If the group name changes or pnlCtrl has not been
          'instantiated at the moment then do this.
          If Command.CommandGroupName <> ControlGroupName Or pnlCtrl Is Nothing Then

            'Create a new panelcontrol and listview and add these to the form.
            pnlCtrl = Me.CreatePanelControl(Command.CommandGroupName)
            ListView = Me.CreateListView(PanelImages)
            ' ListView placement inside the header panel is set by this call.
            pnlCtrl.Add(ListView, 0, 0, 90)
            Me.PanelAddControl(Me.pnlMain, pnlCtrl)

            'Add our event handlers for handling execution of the command.
            AddHandler ListView.DoubleClick, AddressOf Me.ItemDoubleClick
            AddHandler ListView.KeyDown, AddressOf Me.ItemKeyDown

            'Record the fact that we created a new panel and ListView.
            ControlGroupName = Command.CommandGroupName

          End If

          'Now we've got the appropriate listview, create the item
          'and add it to the listview.

          'Retrieving the icon becomes more complex than I envisaged.
          ico = Nothing
          ' Each visible command becomes one item wrapping a ConsoleListViewItem.
          lvi = New ListViewItemExtender(New ConsoleListViewItem(Command))
          ' Without an IconManager, the icon is looked up by name in the command's own hash
          ' table.
          If lvi.ConsoleListViewItem.Command.IconManager Is Nothing Then
            ico = oNeedle.ResourceManager.IconGet(lvi.ConsoleListViewItem.Command.IconHashTable, lvi.ConsoleListViewItem.Command.IconName, IconManager.IconStyle.Medium32)
          Else
            m = lvi.ConsoleListViewItem.Command.IconManager
            If m Is Nothing = False Then
              ico = m.FindIcon(IconManager.IconStyle.Medium32)
            End If
          End If

          ' Falls back to the shared default icon when no command icon is found.
          If ico Is Nothing Then ico = Me.GetDefaultIcon()

          If ico Is Nothing = False Then
            PanelImages.Images.Add(ico)
            ' Images are appended to one ImageList shared by every group's ListView, so the new
            ' one is always the last index.
            lvi.ImageIndex = PanelImages.Images.Count - 1

          Else
            ' No icon even from the default leaves the item without an image.
            lvi.ImageIndex = -1

          End If

          'Add the item to the listview.
          ListView.Items.Add(lvi)

          'End the visibility test.
        End If
      Next

      'All done - sync the controls.
      Me.Synchronise()

    Catch ex As Exception
      ' A failure part way leaves the panels partly built.
      oAgora.Debug.Warning("Unhandled error", ex.Message)
      Exit Sub

    End Try

  End Sub

  ''' <summary>
  ''' Returns Nothing if the lookup throws.
  ''' </summary>
  Private Function GetDefaultIcon() As System.Drawing.Icon

    Try
      Return oNeedle.ResourceManager.IconGet(LsMain.IconHashTable, "Block Orange", IconManager.IconStyle.Medium32)

    Catch ex As Exception
      oAgora.Debug.Warning("Unhandled error", ex.Message)
      Exit Function

    End Try


  End Function

  ''' <summary>
  ''' Sizes each ListView to its rows and stacks the group panels top to bottom; any exception
  ''' silently ends the layout.
  ''' </summary>
  Public Sub Synchronise()

    Dim i As Integer
    Dim lv As ListView
    Dim ctrl As System.Windows.Forms.Control


    Try

      'Go through the controls.
      For i = 0 To Me.pnlMain.Controls.Count - 1

        'Get the appropriate controls.
        lv = DirectCast(Me.pnlMain.Controls(i).Controls.Item(2), System.Windows.Forms.ListView)

        'Resize the listview.
        Me.ResizeControl(lv)

        'Resize the main panel control.
        Me.pnlMain.Controls(i).Height = Me.pnlMain.Controls(i).Controls.Item(0).Height + lv.Height

        'Move the control into position.
        Try
          ' For the first panel, index -1 throws and the catch places it at the top.
          ctrl = Me.pnlMain.Controls(i - 1)
          Me.pnlMain.Controls(i).Top = ctrl.Top + ctrl.Height

        Catch
          Me.pnlMain.Controls(i).Top = 0

        End Try


      Next

    Catch ex As Exception

    End Try

  End Sub

  Private Sub ucPanelGroupedList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    ' Column count depends on width, so every resize redoes the layout.
    Me.Synchronise()

  End Sub


  Private Sub ResizeControl(ByVal lv As System.Windows.Forms.ListView)
    Dim CountItems As Integer
    Dim CountControlsAcross As Integer
    Dim CountControlsVertically As Integer
    Dim Height As Integer


    'How many rows are going to be needed?
    CountItems = lv.Items.Count
    ' Assumes 75-pixel cells and 4 pixels of border; width 304 gives 4 columns, 9 items give 3
    ' rows and height 233.
    CountControlsAcross = (lv.Width - 4) \ 75
    ' A width below 79 gives zero columns, the result cannot convert to Integer, and
    ' Synchronise's catch ends the layout.
    CountControlsVertically = CType(Math.Ceiling(CountItems / CountControlsAcross), Integer)

    Height = (75 * CountControlsVertically) + 8

    'Now use this calculation to resize the listview.
    lv.Height = Height

    'And record some information in the tag so the icon
    'positioning logic can use it.
    lv.Tag = CountControlsAcross

  End Sub


  Private Function CreatePanelControl(ByVal HeaderText As String) As Needle.ucPanelControlListWithHeader
    Dim ctrl As New Needle.ucPanelControlListWithHeader(Needle.ControlListHeaderStyle.Label)

    'v3.01: Replacement style solution to create a doppleganger for the control - now controlling it.

    ctrl.HeaderText = HeaderText
    ' Controls(0) is treated as the header, pinned to the top with the control colour.
    With ctrl.Controls(0)
      .Top = 0
      .BackColor = SystemColors.Control
    End With

    Return ctrl

  End Function

  Private Function CreateListView(ByVal PanelImages As System.Windows.Forms.ImageList) As System.Windows.Forms.ListView
    Dim lv As New System.Windows.Forms.ListView
    lv.LargeImageList = PanelImages
    lv.MultiSelect = False
    ' With scrolling off, each list grows to full height and pnlMain, which auto-scrolls,
    ' scrolls instead.
    lv.Scrollable = False
    lv.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

    Return lv
  End Function

  ''' <summary>
  ''' Stacks the new control under the last one; with no controls, index -1 throws and it goes at
  ''' the top.
  ''' </summary>
  Private Sub PanelAddControl(ByVal Panel As System.Windows.Forms.Panel, ByVal NewControl As Control)
    Dim ctrl As System.Windows.Forms.Control

    Try

      'Obtain last control?
      ctrl = Panel.Controls(Panel.Controls.Count - 1)
      NewControl.Top = ctrl.Top + ctrl.Height

    Catch
      'No Controls found?
      NewControl.Top = 0

    End Try

    NewControl.Left = 0
    NewControl.Width = Panel.Width
    ' Width follows the panel; it is not anchored to the bottom, so Synchronise sets its height.
    NewControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    Panel.Controls.Add(NewControl)

  End Sub


End Class

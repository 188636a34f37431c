' Fills one list view with a large-icon item per visible command and runs an item's command on
' double-click or Enter. EnsureListViewContainsCommands clears and refills both the items and the
' shared image list, so each ImageIndex refers to the image added for that item. Failures are
' logged as warnings rather than raised.
Imports Agora.Needle


Public Class ucPanelList

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Sub lvItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvItems.DoubleClick
    Execute(sender)
  End Sub

  Private Sub lvItems_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvItems.KeyDown
    Select Case e.KeyCode
      Case Keys.Enter
        Execute(sender)
    End Select
  End Sub

  Private Sub Execute(ByVal sender As Object)
    Dim aItem As ListViewItemExtender

    Try
      ' If no item is focused, the cast gives Nothing and the call fails. That failure, or a
      ' focused item that is not a ListViewItemExtender, is caught and logged.
      aItem = CType(DirectCast(sender, System.Windows.Forms.ListView).FocusedItem, ListViewItemExtender)

      aItem.ExecuteCommand()

    Catch ex As Exception
      oAgora.Debug.Warning("Unhandled error", ex.Message)
    End Try


  End Sub


  Public Sub EnsureListViewContainsCommands(ByVal Commands As List(Of Command), ByVal PanelImages As System.Windows.Forms.ImageList)
      Dim i As Integer
      Dim lvi As ListViewItemExtender
      Dim ico As System.Drawing.Icon
      Dim m As IconManager

      Try

          'If there aren't any commands then don't bother.
          If Commands.Count = 0 Then
              ' An empty list leaves the current items and images untouched. A Nothing list throws
              ' and is logged by the Catch.
              Exit Sub
          End If

              'Reset the imagelist.
              PanelImages.Images.Clear()
              PanelImages.ImageSize = New System.Drawing.Size(32, 32)

          With Me.lvItems
              .Items.Clear()
              .LargeImageList = PanelImages
          End With

          For i = 0 To Commands.Count - 1
              'v3.01: Only insert commands that are visible to the user.
              If Commands(i).Visible Then
                  'Retrieving the icon becomes more complex than I envisaged.
                  ico = Nothing
                  lvi = New ListViewItemExtender(New ConsoleListViewItem(Commands(i)))
                  ' A command without an IconManager looks up its IconName in its own
                  ' IconHashTable; otherwise the manager supplies the 32-pixel icon.
                  If lvi.ConsoleListViewItem.Command.IconManager Is Nothing Then
                      ico = oNeedle.ResourceManager.IconGet(lvi.ConsoleListViewItem.Command.IconHashTable, lvi.ConsoleListViewItem.Command.IconName, IconManager.IconStyle.Medium32)
                  Else
                      m = lvi.ConsoleListViewItem.Command.IconManager
                      If m Is Nothing = False Then
                          ico = m.FindIcon(IconManager.IconStyle.Medium32)
                      End If
                  End If

                  If ico Is Nothing Then ico = Me.GetDefaultIcon()

                  If ico Is Nothing = False Then
                      PanelImages.Images.Add(ico)
                      ' The index is the image just appended. If visible A, B and C get icons for
                      ' A and C only, with no default, their indexes are 0, -1 and 1.
                      lvi.ImageIndex = PanelImages.Images.Count - 1

                  Else
                      lvi.ImageIndex = -1

                  End If

                  Me.lvItems.Items.Add(lvi)

              End If
          Next

      Catch ex As Exception
          oAgora.Debug.Warning("Unhandled error", ex.Message)
          Exit Sub

      End Try


  End Sub

  Private Function GetDefaultIcon() As System.Drawing.Icon

      Try
          ' Returns Nothing if the lookup throws, because Exit Function leaves the default return
          ' value.
          Return oNeedle.ResourceManager.IconGet("Block Orange", IconManager.IconStyle.Medium32)

      Catch ex As Exception
          oAgora.Debug.Warning("Unhandled error", ex.Message)
          Exit Function

      End Try


  End Function

End Class

''' <summary>Manages the console application list for the user</summary>
Public Class ManageConsoleApplications
    ' Object to allow drag and drop list
    Private Structure DragObject
        ''' <summary>
        ''' Carries what ItemDrag records when a drag starts: the Name of the ListView the drag
        ''' began in, and the positions of its selected items at that moment. The drop handlers use
        ''' those positions as indices into the matching backing list.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal index As List(Of Integer))
            _Source = source
            _Index = index
        End Sub
        Private _Source As String
        Private _Index As List(Of Integer)
        Public ReadOnly Property Source() As String
            Get
                Return _Source
            End Get
        End Property
        Public ReadOnly Property Index() As List(Of Integer)
            Get
                Return _Index
            End Get
        End Property
    End Structure

    ' Localisation from the installation process
    Private _ApplicationLocations As List(Of String)
    ' All details found
    Private _DetailApplicationAll As List(Of IVisionConsoleSetupFileDetail)
    ' Detail list
    Private _DetailApplicationCurrent As List(Of IVisionConsoleSetupFileDetail)
    ' Selection list
    Private _DetailApplicationSelection As List(Of IVisionConsoleSetupFileDetail)
    ' Final result
    Private _IsResultValid As Boolean
    ''' <summary>Form metrics</summary>
    Private _WindowMetrics As Agora.Needle.WindowMetricDetail
    ''' <summary>
    ''' Small icons shared by both list views. InitialiseData fills it with one icon for each
    ''' application it extracts.
    ''' </summary>
    Private _ImageList As ImageList
    ''' <summary>
    ''' Maps each application's NameInternal to its position in _ImageList, so Synchronise can pick
    ''' the icon without depending on list order.
    ''' </summary>
    Private _ImageIndex As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Checked when the form is first shown. While it is False, the form logs a warning and closes
    ''' itself.
    ''' </summary>
    Private _IsInitialised As Boolean = False

    Public Sub New()

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        LsSystem.oAgora.HelpDisplay("")
    End Sub
    ''' <summary>Reports if the result is valid</summary>
    Public ReadOnly Property IsResultValid() As Boolean
        Get
            ' Set to True only by the OK path. Cancel, or closing the window, leaves it False.
            Return _IsResultValid
        End Get
    End Property
    ''' <summary>Reports the details of successful connections</summary>
    Public ReadOnly Property Result() As List(Of IVisionConsoleSetupFileDetail)
        Get
            ' Returns the list the form edits, not a copy. It holds the order the user left with
            ' the move buttons and drag-drop.
            Return _DetailApplicationCurrent
        End Get
    End Property
    ''' <summary>
    ''' Builds the full set of applications from _ApplicationLocations, along with the image list
    ''' and icon map. Synchronise reads all of these, so this must run before the lists are
    ''' displayed.
    ''' </summary>
    Private Sub InitialiseData()
        ' Data
        Dim setupLocation As List(Of String)
        Dim detailApplicationAll As List(Of IVisionConsoleSetupFileDetail)
        Dim detail As IVisionConsoleSetupFileDetail
        Dim iconManager As Agora.Needle.IconManager
        Dim imageList As ImageList
        Dim imageIndex As Dictionary(Of String, Integer)
        ' Initialise
        detailApplicationAll = New List(Of IVisionConsoleSetupFileDetail)
        setupLocation = New List(Of String)
        imageList = New ImageList
        imageIndex = New Dictionary(Of String, Integer)
        Dim oConsoleExtractor As New VisionConsoleSetupFileHandler()
        ' Load the application details
        For index As Integer = 0 To _ApplicationLocations.Count - 1
            ' A location whose setup detail cannot be extracted gives Nothing and is skipped, so
            ' it appears in neither list.
            detail = oConsoleExtractor.ExtractVisionConsoleSetupFileDetailFromDll(_ApplicationLocations(index))
            If detail Is Nothing Then
                Continue For
            Else
                ' The location and its detail are added together. After the loop, entry n of
                ' _ApplicationLocations belongs to entry n of _DetailApplicationAll.
                setupLocation.Add(_ApplicationLocations(index))
                detailApplicationAll.Add(detail)
                ' Environment variables in the icon file path are expanded before the icon is
                ' loaded.
                iconManager = New Agora.Needle.IconManager(System.Environment.ExpandEnvironmentVariables(detail.ConsoleTreeIconFile))
                If iconManager Is Nothing Then Continue For
                imageList.Images.Add(iconManager.FindIcon(Agora.Needle.IconManager.IconStyle.Normal))
                ' The icon just added is the last image, so its position is Count - 1. A second
                ' detail with the same NameInternal makes Dictionary.Add throw here.
                imageIndex.Add(detail.NameInternal, imageList.Images.Count - 1)
            End If
        Next

        ' Keeps only the locations that produced a detail.
        _ApplicationLocations = setupLocation
        _DetailApplicationAll = detailApplicationAll
        _ImageList = imageList
        _ImageIndex = imageIndex
        InitialiseDataForForm()
    End Sub
    ''' <summary>
    ''' Splits every known application in two by NameInternal. Those already in
    ''' LsSystem.ConsoleApplicationDetailsCurrent go to the current list, and the rest go to the
    ''' selection list.
    ''' </summary>
    Private Sub InitialiseDataForForm()
        Dim detailSelection As List(Of IVisionConsoleSetupFileDetail)
        Dim detailCurrent As List(Of IVisionConsoleSetupFileDetail)
        ' Initialise
        detailSelection = New List(Of IVisionConsoleSetupFileDetail)
        detailCurrent = New List(Of IVisionConsoleSetupFileDetail)
        For index1 As Integer = 0 To _DetailApplicationAll.Count - 1
            If FindByInternalName(LsSystem.ConsoleApplicationDetailsCurrent, _DetailApplicationAll(index1).NameInternal) = -1 Then
                ' Not found
                detailSelection.Add(_DetailApplicationAll(index1))
            Else
                'Found
                detailCurrent.Add(_DetailApplicationAll(index1))
            End If
        Next
        ' Rebuilds the current list in the order of LsSystem's current list rather than discovery
        ' order. For example, if discovery found A, B, C and LsSystem holds C, A, the current list
        ' becomes C, A and B goes to selection. Entries in LsSystem with no discovered detail are
        ' left out.
        _DetailApplicationCurrent = New List(Of IVisionConsoleSetupFileDetail)
        For index1 As Integer = 0 To LsSystem.ConsoleApplicationDetailsCurrent.Count - 1
            Dim foundIndex As Integer = FindByInternalName(detailCurrent, LsSystem.ConsoleApplicationDetailsCurrent(index1).NameInternal)
            If foundIndex <> -1 Then _DetailApplicationCurrent.Add(detailCurrent(foundIndex))
        Next
        _DetailApplicationSelection = detailSelection
    End Sub
    ''' <summary>Finds the detail using the internal key name</summary>
    ''' <param name="detail">List of details to search</param>
    ''' <param name="internalName">The key to search</param>
    Private Function FindByInternalName(ByVal detail As List(Of ConsoleApplicationDetail), ByVal internalName As String) As Integer
        If detail Is Nothing Then Return -1
        For index As Integer = 0 To detail.Count - 1
            If detail(index).NameInternal = internalName Then Return index
        Next
        Return -1
    End Function
    ''' <summary>Finds the detail using the internal key name</summary>
    ''' <param name="detail">List of details to search</param>
    ''' <param name="internalName">The key to search</param>
    Private Function FindByInternalName(ByVal detail As List(Of IVisionConsoleSetupFileDetail), ByVal internalName As String) As Integer
        If detail Is Nothing Then Return -1
        For index As Integer = 0 To detail.Count - 1
            If detail(index).NameInternal = internalName Then Return index
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Restores the saved window metrics, sets the four move-button images, fills both lists and
    ''' then sizes their last columns. Synchronise here needs InitialiseData to have run first.
    ''' </summary>
    Private Sub InitialiseForm()
        ' Load the metrics
        LsSystem.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        cmdAssistTop.Image = LsSystem.oNeedle.ResourceManager.IconGet(LsSystem.IconHashTable, "Navigate Top", Agora.Needle.IconManager.IconStyle.Small16).ToBitmap
        cmdAssistUp.Image = LsSystem.oNeedle.ResourceManager.IconGet(LsSystem.IconHashTable, "Navigate Up", Agora.Needle.IconManager.IconStyle.Small16).ToBitmap
        cmdAssistDown.Image = LsSystem.oNeedle.ResourceManager.IconGet(LsSystem.IconHashTable, "Navigate Down", Agora.Needle.IconManager.IconStyle.Small16).ToBitmap
        cmdAssistBottom.Image = LsSystem.oNeedle.ResourceManager.IconGet(LsSystem.IconHashTable, "Navigate Bottom", Agora.Needle.IconManager.IconStyle.Small16).ToBitmap
        Me.Synchronise()
        ' Called directly with Nothing arguments, since the resize handler ignores sender and e.
        ManageConsoleApplications_Resize(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Translates the form and rebuilds both list views from scratch out of
    ''' _DetailApplicationSelection and _DetailApplicationCurrent. Every change to those lists is
    ''' followed by a call here. This keeps item n of each list view matched to element n of its
    ''' list, which the click and drag handlers rely on when they map ListViewItem.Index back to a
    ''' detail. Rebuilding also clears any selection.
    ''' </summary>
    Private Sub Synchronise()
        ' Translate the display
        LsSystem.oAgora.FormTranslate(Me)
        ' Form setup
        Me.Text = LsSystem.oAgora.Translate("@CONSOLE_MANAGE")
        Me.Icon = LsSystem.oNeedle.ResourceManager.IconGet(LsSystem.IconHashTable, "Manage Console Applications", Agora.Needle.IconManager.IconStyle.Small24)
        ' Main selection list
        With lvSelection
            .SmallImageList = _ImageList
            .Items.Clear()
            Dim listItem As ListViewItem
            Dim imageIndex As Integer
            For index1 As Integer = 0 To _DetailApplicationSelection.Count - 1
                listItem = .Items.Add(LsSystem.oAgora.Translate(_DetailApplicationSelection(index1).ConsoleTreeDisplayName))
                ' An item whose NameInternal has no icon is shown without an image.
                If _ImageIndex.TryGetValue(_DetailApplicationSelection(index1).NameInternal, imageIndex) Then listItem.ImageIndex = _ImageIndex(_DetailApplicationSelection(index1).NameInternal)
            Next
        End With
        ' Current list
        With Me.lvConsoleApplications
            .SmallImageList = _ImageList
            .Items.Clear()
            Dim listItem As ListViewItem
            Dim imageIndex As Integer
            For index1 As Integer = 0 To _DetailApplicationCurrent.Count - 1
                listItem = .Items.Add(LsSystem.oAgora.Translate(_DetailApplicationCurrent(index1).ConsoleTreeDisplayName))
                If _ImageIndex.TryGetValue(_DetailApplicationCurrent(index1).NameInternal, imageIndex) Then listItem.ImageIndex = _ImageIndex(_DetailApplicationCurrent(index1).NameInternal)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Window metrics are saved before DataProcess runs, so they are stored even if it returns
    ''' False and keeps the form open.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Save the metrics
        LsSystem.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        ' Localise the result
        If DataProcess() = False Then Return
        ' Declare valid
        _IsResultValid = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without setting _IsResultValid, so the caller sees the result as not valid.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Close the form
        Me.Close()
    End Sub
    ''' <summary>Lay out the form</summary>
    Private Sub ManageConsoleApplications_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Fills the last column
        ListViewColumnLastResize(Me.lvConsoleApplications)
        ListViewColumnLastResize(Me.lvSelection)
    End Sub
    ''' <summary>Lay out the form</summary>
    Private Sub ListViewColumnLastResize(ByVal lv As ListView)
        Dim width As Integer
        Dim widthSum As Integer
        ' Columns.Count - 2 stops before the last column, whose width is the one being set.
        For index As Integer = 0 To lv.Columns.Count - 2
            widthSum += lv.Columns(index).Width
        Next
        width = lv.Width - widthSum - 20
        If width = 0 Then width = 1
        width = Math.Abs(width)
        lv.Columns(lv.Columns.Count - 1).Width = width
    End Sub
    ''' <summary>
    ''' Shown fires when the form first appears. A form that was not initialised logs a warning and
    ''' closes at once.
    ''' </summary>
    Private Sub ManageConsoleApplications_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If _IsInitialised = False Then
            LsSystem.oAgora.Debug.Warning("Form is not initialised")
            Me.Close()
        End If
    End Sub
    ''' <summary>Addes the selected item to the current</summary>
    Private Sub lvSelection_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSelection.DoubleClick
        ' Moves the first selected application from the selection list to the end of the current
        ' list. The item's Index equals its position in _DetailApplicationSelection because
        ' Synchronise builds items in list order.
        If Me.lvSelection.SelectedItems.Count = 0 Then Return
        Dim listItem As ListViewItem
        listItem = Me.lvSelection.SelectedItems(0)
        ' The detail is added before RemoveAt, so the index still points at the chosen detail when
        ' it is read.
        _DetailApplicationCurrent.Add(_DetailApplicationSelection(listItem.Index))
        _DetailApplicationSelection.RemoveAt(listItem.Index)

        Me.Synchronise()
    End Sub
    ''' <summary>Addes the selected item to the current</summary>
    Private Sub lvConsoleApplications_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvConsoleApplications.DoubleClick
        ' Reverse of lvSelection_DoubleClick: moves the first selected current application to the
        ' end of the selection list.
        If Me.lvConsoleApplications.SelectedItems.Count = 0 Then Return
        Dim listItem As ListViewItem
        listItem = Me.lvConsoleApplications.SelectedItems(0)
        _DetailApplicationSelection.Add(_DetailApplicationCurrent(listItem.Index))
        _DetailApplicationCurrent.RemoveAt(listItem.Index)

        Me.Synchronise()
    End Sub
    ''' <summary>Assists the user move selected items in the list</summary>
    Private Sub cmdAssistBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistBottom.Click
        Dim oDetail As IVisionConsoleSetupFileDetail
        ' Moves the first selected current application to the end of the list. It does nothing
        ' when no item is selected or the item is already last.
        If Me.lvConsoleApplications.SelectedItems.Count = 0 Then Return
        Dim listItem As ListViewItem
        listItem = Me.lvConsoleApplications.SelectedItems(0)
        If listItem.Index = _DetailApplicationCurrent.Count - 1 Then Return
        oDetail = _DetailApplicationCurrent(listItem.Index)
        _DetailApplicationCurrent.RemoveAt(listItem.Index)
        _DetailApplicationCurrent.Add(oDetail)
        Me.Synchronise()
        ' Synchronise cleared the selection, so the moved item is selected again at its new, last
        ' position.
        Me.lvConsoleApplications.Items(_DetailApplicationCurrent.Count - 1).Selected = True
    End Sub
    ''' <summary>Assists the user move selected items in the list</summary>
    Private Sub cmdAssistTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistTop.Click
        Dim oDetail As IVisionConsoleSetupFileDetail
        ' Moves the first selected current application to the front. An item already first is left
        ' alone.
        If Me.lvConsoleApplications.SelectedItems.Count = 0 Then Return
        Dim listItem As ListViewItem
        listItem = Me.lvConsoleApplications.SelectedItems(0)
        If listItem.Index = 0 Then Return
        oDetail = _DetailApplicationCurrent(listItem.Index)
        _DetailApplicationCurrent.RemoveAt(listItem.Index)
        _DetailApplicationCurrent.Insert(0, oDetail)
        Me.Synchronise()
        Me.lvConsoleApplications.Items(0).Selected = True
    End Sub
    ''' <summary>Assists the user move selected items in the list</summary>
    Private Sub cmdAssistUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistUp.Click
        Dim oDetail As IVisionConsoleSetupFileDetail
        ' Swaps the first selected current application with the one above it. For example, an item
        ' at index 2 is removed, inserted at 1, and item 1 is selected again after the rebuild. An
        ' item at index 0 is left alone.
        If Me.lvConsoleApplications.SelectedItems.Count = 0 Then Return
        Dim listItem As ListViewItem
        listItem = Me.lvConsoleApplications.SelectedItems(0)
        If listItem.Index = 0 Then Return
        Dim index1 As Integer
        index1 = listItem.Index
        oDetail = _DetailApplicationCurrent(index1)
        _DetailApplicationCurrent.RemoveAt(index1)
        _DetailApplicationCurrent.Insert(index1 - 1, oDetail)
        Me.Synchronise()
        Me.lvConsoleApplications.Items(index1 - 1).Selected = True
    End Sub
    ''' <summary>Assists the user move selected items in the list</summary>
    Private Sub cmdAssistDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistDown.Click
        Dim oDetail As IVisionConsoleSetupFileDetail
        ' Mirror of the Up button: an item at index 2 moves to 3, and the last item is left alone.
        If Me.lvConsoleApplications.SelectedItems.Count = 0 Then Return
        Dim listItem As ListViewItem
        listItem = Me.lvConsoleApplications.SelectedItems(0)
        If listItem.Index = _DetailApplicationCurrent.Count - 1 Then Return
        Dim index1 As Integer
        index1 = listItem.Index
        oDetail = _DetailApplicationCurrent(index1)
        _DetailApplicationCurrent.RemoveAt(index1)
        _DetailApplicationCurrent.Insert(index1 + 1, oDetail)
        Me.Synchronise()
        Me.lvConsoleApplications.Items(index1 + 1).Selected = True
    End Sub
    ''' <summary>
    ''' Sets the result flag and returns True, which lets cmdOk_Click close the form.
    ''' </summary>
    Private Function DataProcess() As Boolean
        ' Declare valid
        _IsResultValid = True
        Return True
    End Function
    ''' <summary>
    ''' Drops items dragged from lvSelection into the current list. DragEnter allows a Move only
    ''' when the drag began in the other list view, so the indices in the drag object are positions
    ''' in _DetailApplicationSelection.
    ''' </summary>
    Private Sub lvConsoleApplications_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvConsoleApplications.DragDrop
        Dim listView As ListView
        Dim dragObject As DragObject
        Dim hti As ListViewHitTestInfo
        Dim index As List(Of Integer)
        Dim clientPoint As Point
        listView = DirectCast(sender, ListView)
        dragObject = CType(e.Data.GetData(GetType(DragObject)), DragObject)
        index = dragObject.Index
        ' e.X and e.Y are screen coordinates, so they are converted to client coordinates before
        ' the hit test.
        clientPoint = Me.lvConsoleApplications.PointToClient(New Point(e.X, e.Y))
        hti = Me.lvConsoleApplications.HitTest(clientPoint.X, clientPoint.Y)
        ' Insert into the current list
        If hti.Item Is Nothing Then
            ' When the drop lands on no item, the dragged items are appended in drag order.
            For sourceIndex As Integer = 0 To index.Count - 1
                _DetailApplicationCurrent.Add(_DetailApplicationSelection(index(sourceIndex)))
            Next
        Else
            ' When the drop lands on an item, each dragged item is inserted at that item's
            ' position, working backwards, so they end up in drag order just before it. With
            ' indices 1 and 3 dropped on item 2, selection item 3 goes in at 2 and then item 1
            ' goes in at 2, giving 1, 3 and then the old item 2.
            For sourceIndex As Integer = index.Count - 1 To 0 Step -1
                _DetailApplicationCurrent.Insert(hti.Item.Index, _DetailApplicationSelection(index(sourceIndex)))
            Next
        End If
        ' Remove from selection
        Dim detailSelection As List(Of IVisionConsoleSetupFileDetail)
        ' The selection list is rebuilt without the dragged positions only after the inserts.
        ' Removing them first would shift the indices the inserts read.
        detailSelection = New List(Of IVisionConsoleSetupFileDetail)
        For index1 As Integer = 0 To _DetailApplicationSelection.Count - 1
            If index.Contains(index1) = False Then detailSelection.Add(_DetailApplicationSelection(index1))
        Next
        _DetailApplicationSelection = detailSelection
        Me.Synchronise()
    End Sub
    Private Sub lvSelection_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvSelection.DragDrop
        Dim listView As ListView
        Dim dragObject As DragObject
        Dim index As List(Of Integer)
        ' Sends items dragged from the current list back to the selection list. They are appended
        ' in drag order and then filtered out of the current list by position, the same two steps
        ' as lvConsoleApplications_DragDrop.
        listView = DirectCast(sender, ListView)
        dragObject = CType(e.Data.GetData(GetType(DragObject)), DragObject)
        index = dragObject.Index
        ' Insert into the selection list
        For index1 As Integer = 0 To index.Count - 1
            _DetailApplicationSelection.Add(_DetailApplicationCurrent(index(index1)))
        Next
        ' Remove from current
        Dim detailSelection As List(Of IVisionConsoleSetupFileDetail)
        detailSelection = New List(Of IVisionConsoleSetupFileDetail)
        For index1 As Integer = 0 To _DetailApplicationCurrent.Count - 1
            If index.Contains(index1) = False Then detailSelection.Add(_DetailApplicationCurrent(index1))
        Next
        _DetailApplicationCurrent = detailSelection
        Me.Synchronise()
    End Sub
    ''' <summary>
    ''' Handles DragEnter for both list views. A drop is allowed only when the data is a DragObject
    ''' whose Source differs from this list view's Name, so dragging onto the list a drag started in
    ''' shows no drop effect.
    ''' </summary>
    Private Sub lvSelection_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvSelection.DragEnter, lvConsoleApplications.DragEnter
        ' Only allow drag from a different source
        If e.Data.GetDataPresent(GetType(DragObject)) Then
            With CType(e.Data.GetData(GetType(DragObject)), DragObject)
                If .Source = CType(sender, ListView).Name Then
                    e.Effect = DragDropEffects.None
                Else
                    e.Effect = DragDropEffects.Move
                End If
            End With
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Starts a move drag from either list view, packing its Name and the Index of each selected
    ''' item into a DragObject. The drop handlers read those positions against the source list, so
    ''' they only hold if that list is unchanged when the drop arrives.
    ''' </summary>
    Private Sub ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvSelection.ItemDrag, lvConsoleApplications.ItemDrag
        Dim listView As ListView
        Dim index As List(Of Integer)
        listView = DirectCast(sender, ListView)
        ' Initialise
        index = New List(Of Integer)
        For index1 As Integer = 0 To listView.SelectedItems.Count - 1
            index.Add(listView.SelectedItems(index1).Index)
        Next
        ' Start the drag
        listView.DoDragDrop(New DragObject(listView.Name, index), DragDropEffects.Move)
    End Sub
End Class

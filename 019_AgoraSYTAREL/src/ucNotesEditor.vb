Imports FarPoint.Win.Spread

Public Class ucNotesEditor

#Region " Variable Declarations "
    Private _Workbook As VbmBudgetFileItemHelperWorkbook
    Private _ConnectionIndex As Integer
    Private _IsInitialised As Boolean = False
    Private _Items As List(Of VbmNoteItem)

    Private EditItem As VbmNoteItem
#End Region

#Region " Private Properties "
    Private ReadOnly Property Connection As TreeItemConnection
        Get
            ' The connection is looked up by index on each access rather than being stored.
            Return SYTARELMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property
#End Region

#Region " Constructor / Destructor + Initialisation Methods "
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Initialise(ConnectionIndex As Integer)
        ' Save the connection index for later
        _ConnectionIndex = ConnectionIndex

        ' Set up the icons and text for the buttons
        cmdNew.Image = SYTARELMain.oNeedle.ResourceManager.IconGet(SYTARELMain.IconHashTable, "New").ToBitmap
        ' The caption is cleared so that only the icon shows on the 24x24 button.
        cmdNew.Text = ""
        cmdDelete.Image = SYTARELMain.oNeedle.ResourceManager.IconGet(SYTARELMain.IconHashTable, "Delete").ToBitmap
        cmdDelete.Text = ""

        ' Set up the labels
        lblNotesNone.Text = SYTARELMain.oAgora.Translate("@SELECTED_NONE%", "@NOTES")

        ' Set up the spreadsheet
        InitialiseGrid()
        InitialiseInputMap()

        ' We are now initialised
        _IsInitialised = True

    End Sub

    Private Sub InitialiseGrid()
        Dim tc As FarPoint.Win.Spread.CellType.TextCellType
        Dim row As Integer

        ' Hide the split boxes
        fps.RowSplitBoxPolicy = SplitBoxPolicy.Never
        fps.ColumnSplitBoxPolicy = SplitBoxPolicy.Never

        ' Set up the spreadsheet row and column counts
        With fpsSheet1
            .RowCount = 1
            .Columns.Count = 2

            ' Set up some headers
            .ColumnHeader.Cells(0, 0).Text = SYTARELMain.oAgora.Translate("@DATE")
            .ColumnHeader.Cells(0, 1).Text = SYTARELMain.oAgora.Translate("@NOTE")

            ' Set up the date column
            .Columns(0).Width = 90
            ' The date column is read-only here, and fps_EditModeOn also cancels editing when it
            ' is active.
            tc = New FarPoint.Win.Spread.CellType.TextCellType
            tc.ReadOnly = True
            .Columns(0).CellType = tc

            ' Set the initial entries on the first row
            .Cells(0, 0).Text = Now.ToShortDateString

            ' Set up the note text column
            .Columns(1).Width = 45
            tc = New FarPoint.Win.Spread.CellType.TextCellType
            tc.Multiline = True
            .Columns(1).CellType = tc
            ' The multiline editor lets a note span several lines, and row heights are refitted to
            ' match.
            .Cells(0, 1).Editor = tc

            ' Ensure the heights all auto-fit the text
            For row = 0 To .Rows.Count - 1
                .Rows(row).Height = .Rows(row).GetPreferredHeight
            Next
        End With
    End Sub

    Private Sub InitialiseInputMap()
        Dim objFpStdInputMap As New InputMap
        'Set F2 to startedit
        objFpStdInputMap = fps.GetInputMap(InputMapMode.WhenFocused)
        ' F2 is mapped to start editing while the spread has focus.
        objFpStdInputMap.Put(New Keystroke(Keys.F2, Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    End Sub
#End Region

#Region " Spreadsheet Event Handler Methods "
    ''' <summary>
    ''' Date cells refuse edit mode and return before EditItem is replaced, so EditItem still holds
    ''' the copy from the previous edit.
    ''' </summary>
    Private Sub fps_EditModeOn(sender As Object, e As EventArgs) Handles fps.EditModeOn
        ' Don't allow editing of the date column
        If fpsSheet1.ActiveColumnIndex = 0 Then
            fps.EditMode = False
            Return
        End If

        ' Otherwise make a copy of what is there
        EditItem = _Items(fpsSheet1.ActiveRowIndex).Clone
    End Sub

    Private Sub fps_EditModeOff(sender As Object, e As EventArgs) Handles fps.EditModeOff
        Dim Item As VbmNoteItem

        ' Ensure the heights all auto-fit the text
        fpsSheet1.ActiveRow.Height = fpsSheet1.ActiveRow.GetPreferredHeight

        ' Prepare the item
        Item = _Items(fpsSheet1.ActiveRowIndex)
        ' The cell text is copied into the list item and then compared with the copy taken in
        ' fps_EditModeOn. When nothing differs, no database update is made.
        Item.NoteText = fpsSheet1.ActiveCell.Text

        ' See if there have been any changes
        If EditItem.Equals(Item, "") Then Return

        ' Update the detail
        If Not Connection.Database.TableHandlers.Notes.Update(Item) Then
            _Items(fpsSheet1.ActiveRowIndex) = EditItem
            fpsSheet1.ActiveCell.Text = EditItem.NoteText
            Return
        End If

        ' Update the current list item
        _Items(fpsSheet1.ActiveRowIndex) = Item

        ' Synchronise the rowheight
        fpsSheet1.ActiveRow.Height = fpsSheet1.ActiveRow.GetPreferredHeight()
    End Sub

    Private Sub cmdNew_Click(sender As Object, e As EventArgs) Handles cmdNew.Click
        ' Add the note
        If Not AddNote() Then Return

        ' Start to edit the last item
        With fpsSheet1
            .ActiveColumnIndex = 1
            ' Editing targets the last row, so it lands on the new note only when the reloaded
            ' list places that note last.
            .ActiveRowIndex = _Items.Count - 1
        End With
        fps.EditMode = True

        ' Synchronise the visibility
        SynchroniseVisibility()
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        ' Confirm the delete
        If SYTARELMain.SafeMessage(SYTARELMain.oAgora.Translate("@DEL_MODULEITM"), _
                     "", MessageBoxButtons.YesNo, _
                     MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Return

        ' Delete the note
        DeleteNote()

        ' Synchronise the visibility
        SynchroniseVisibility()

    End Sub
#End Region

#Region "Public Properties"
    Public ReadOnly Property Columns As Columns
        Get
            Columns = fpsSheet1.Columns
        End Get
    End Property

    Public ReadOnly Property Rows As Rows
        Get
            Rows = fpsSheet1.Rows
        End Get
    End Property
#End Region

#Region "Public Methods"
    Public Sub ItemsClear()
        fpsSheet1.Rows.Count = 0
    End Sub

    Public Function AddFirst() As Boolean
        Dim Workbook As TreeItemFileWorkbook

        Try
            ' Any failure to reach the selected workbook returns False before a transaction is
            ' started or a note is added.
            Workbook = SYTARELMain.oConsole.GetSelectedNode.ConsoleTreeItemGet
            _Workbook = Workbook.Item
        Catch
            ' Ignore error
            SYTARELMain.oAgora.Debug.Warning("Unable to get the current workbook")
            Return False
        End Try

        ' Add the note
        If Not AddNote() Then Return False

        ' Start to edit the last item
        With fpsSheet1
            .ActiveColumnIndex = 1
            ' Editing targets the last row, so it lands on the new note only when the reloaded
            ' list places that note last.
            .ActiveRowIndex = _Items.Count - 1
        End With
        fps.EditMode = True

        ' Synchronise the visibility
        SynchroniseVisibility()

        Return True
    End Function

    Private Function AddNote() As Boolean
        Dim Note As New VbmNoteItem

        Try
            SYTARELMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            ' Add the note
            Note.FileGuid = _Workbook.File.Guid
            ' A failed Add jumps to cleanup, which rolls back the transaction begun above. An
            ' exception from Add, the reload or the commit goes the same way through the Catch.
            If Not Connection.Database.TableHandlers.Notes.Add(Note) Then GoTo cleanup

            ' The list is reloaded inside the transaction, before the commit, so _Items already
            ' holds the new note. The grid is only redrawn after the commit has succeeded.
            SynchroniseItemsFromDatabase()

            SYTARELMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Catch ex As Exception
            SYTARELMain.oAgora.Debug.Warning(ex.Message)
            GoTo cleanup
        End Try

        SynchroniseGridFromItems()

        Return True

cleanup:
        SYTARELMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    Private Sub SynchroniseItemsFromDatabase()
        ' Select the items
        _Items = Connection.Database.TableHandlers.Notes.FindListByFileGuid(_Workbook.File.Guid)
    End Sub

    Private Sub SynchroniseGridFromItems()
        Dim RowIndex As Integer

        ' Set the appropriate number of rows
        With fpsSheet1
            ' Setting the row count trims or adds rows to match the list, so an empty list leaves
            ' the sheet with no rows.
            .Rows.Count = _Items.Count

            ' Add each item to the relevant row
            For RowIndex = 0 To _Items.Count - 1
                SynchroniseGridFromItemsHelper(_Items(RowIndex), RowIndex)
            Next
        End With
    End Sub

    Private Sub SynchroniseGridFromItemsHelper(Item As VbmNoteItem, RowIndex As Integer)
        With fpsSheet1
            ' Add the detail to the appropriate row
            .Cells(RowIndex, 0).Text = Item.NoteDate
            .Cells(RowIndex, 1).Text = Item.NoteText

            ' Ensure the heights all auto-fit the text
            .Rows(RowIndex).Height = .Rows(RowIndex).GetPreferredHeight
        End With
    End Sub

    ''' <summary>
    ''' This is reached only through cmdDelete, which SynchroniseVisibility disables when _Items is
    ''' empty, so the active row indexes an existing item.
    ''' </summary>
    Private Function DeleteNote() As Boolean
        Dim Item As VbmNoteItem

        ' Load up the current item
        Item = _Items(fpsSheet1.ActiveRowIndex)

        Try
            ' Start a transaction
            SYTARELMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            ' Delete the note
            Item.FileGuid = _Workbook.File.Guid
            ' A failed Delete rolls back, and the grid keeps showing the rows it had before.
            If Not Connection.Database.TableHandlers.Notes.Delete(Item) Then GoTo cleanup

            ' Refresh the list of items
            SynchroniseItemsFromDatabase()

            ' Commit transactions
            SYTARELMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Catch ex As Exception
            SYTARELMain.oAgora.Debug.Warning(ex.Message)
            GoTo cleanup
        End Try

        ' Redisplay the list
        SynchroniseGridFromItems()

        ' Indicate success
        Return True

cleanup:
        ' Rollback transactions
        SYTARELMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    Public Property Workbook() As VbmBudgetFileItemHelperWorkbook
        Get
            Workbook = _Workbook
        End Get
        Set(value As VbmBudgetFileItemHelperWorkbook)
            _Workbook = value

            ' With no workbook, an empty list is used so that the visibility and grid updates
            ' below still have a list to count.
            If _Workbook Is Nothing Then
                ' Clear the list
                _Items = New List(Of VbmNoteItem)
            Else
                ' Select the items
                SynchroniseItemsFromDatabase()
            End If

            ' Synchronise the visibility
            SynchroniseVisibility()

            ' Display the resulting list
            SynchroniseGridFromItems()
        End Set
    End Property
#End Region

#Region "Public Methods"
    Private Sub SynchroniseVisibility()
        Dim bHasNoteSheet As Boolean = False

        ' Access the notes sheet
        If _Workbook IsNot Nothing Then
            bHasNoteSheet = _Workbook.Workbook.NotesWorksheet <> ""
        End If

        ' Show the controls only if the workbook has a notes sheet
        fps.Visible = bHasNoteSheet
        cmdNew.Visible = bHasNoteSheet
        cmdDelete.Visible = bHasNoteSheet
        cmdNew.Enabled = bHasNoteSheet
        ' Delete stays disabled while there are no notes, even when the workbook has a notes
        ' sheet.
        cmdDelete.Enabled = _Items.Count <> 0

    End Sub

    Public Sub ColumnFix()
        ' The note column takes the remaining width. For example, a width of 377 with a date
        ' column of 90 gives 377 - 90 - 56 = 231.
        fpsSheet1.Columns(1).Width = Me.Width - Columns(0).Width - 56
    End Sub

#End Region

End Class

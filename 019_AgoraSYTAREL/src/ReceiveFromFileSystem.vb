' Builds a per-connection dialog where Excel workbooks are dropped on an import zone or picked
' with a file dialog, then passes their paths to ImportExcelWorkbooks. The form closes itself
' through Abort when that call returns True. Instances come only from GetForm, which keeps the
' newest form in a shared field that Form_Closed clears after notifying the connection's form
' controller. Drag feedback is worked out once per drag, using a flag that DragEnter and DragLeave
' reset.
Option Strict On
Option Explicit On

Imports Agora.Needle

Public Class ReceiveFromFileSystem

    ''' <summary>
    ''' Index into ConnectionData; the Connection property looks the item up again on each access
    ''' instead of caching it.
    ''' </summary>
    Private _ConnectionIndex As Integer
    Private _WindowMetrics As WindowMetricDetail
    ''' <summary>
    ''' Set after the first DragOver of a drag analyses the data, so later DragOver events skip
    ''' scanning the file list.
    ''' </summary>
    Private _IsDragDataAnalysed As Boolean

    ''' <summary>
    ''' Holds the form most recently created by GetForm and is cleared in Form_Closed.
    ''' </summary>
    Private Shared _Instance As ReceiveFromFileSystem
#Region " Private Members "
    Private _IsAborting As Boolean
#End Region

    Private Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()
        Me.InitializeComponent()
        _ConnectionIndex = ConnectionIndex
        ' Must follow the assignment above because Connection reads _ConnectionIndex; connection
        ' index 2 gives the key "wmReceiveFromFS2", so each connection keeps its own window
        ' placement.
        _WindowMetrics = oNeedle.WindowMetrics.SetToDefault(Me, "wmReceiveFromFS" & Connection.AlchemyConnectionIndex.ToString)
    End Sub
    ' obligatory    : public GetForm() to allow instantiation with the form parameters 
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As ReceiveFromFileSystem
        ' Every call creates a new form and overwrites the shared reference; an earlier form is
        ' not closed here.
        _Instance = New ReceiveFromFileSystem(ConnectionIndex)
        GetForm = _Instance
    End Function
    ' obligatory    : abort method
    Public Sub Abort()
        ' Closes without SaveFromForm, so window metrics are only stored when the Close button is
        ' used.
        _IsAborting = True
        Me.Close()
    End Sub
    ' obligatory    : tidy up the singleton reference and dispose of the form
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The controller is notified before the shared reference is dropped and the form disposed.
        Connection.FormControllers.ReceiveFromFileSystem.FormClosed()

        _Instance = Nothing
        Me.Dispose()
    End Sub
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
        Call Synchronise()
    End Sub
    Private Sub InitialiseForm()
        oAgora.FormTranslate(Me)
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub

    Private Sub Synchronise()
        Me.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Receive from File System", IconManager.IconStyle.Small)
        ' The title combines the translated caption with the connection text in brackets, e.g.
        ' "caption [MyConnection]".
        Me.Text = oAgora.Translate("@RECEIVE_FROMFS") & " [" & Connection.Text & "]"
        lblInstruction.Text = oAgora.Translate("@WB_SEL_IMPZONE")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Window metrics are saved only on this path, not on Abort or when the window is closed
        ' another way.
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Me.Close()
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Unless the form is maximised, its height is pinned to MinimumSize.Height, so the user
        ' can only change the width.
        If Me.WindowState = FormWindowState.Maximized Then
            Exit Sub
        End If
        If Me.Height <> MinimumSize.Height Then
            Me.Height = MinimumSize.Height
        End If
    End Sub

    Private Sub txtImportZone_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtImportZone.DragDrop
        ' Nothing means no dropped file has an Excel extension, and the drop is ignored.
        Dim ExcelFileNames As ArrayList = ExtractExcelFileNamesFromData(e.Data)
        If ExcelFileNames Is Nothing Then
            Exit Sub
        End If
        ' The form is aborted only when the import call returns True; otherwise it stays open for
        ' another drop or selection.
        If ImportExcelWorkbooks(Connection, ExcelFileNames) Then
            Abort()
            Exit Sub
        End If
    End Sub

    Private Sub txtImportZone_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImportZone.Enter
        ' Moving focus away stops the zone from taking keyboard input; it only acts as a drop
        ' target.
        Me.cmdSelect.Focus()
    End Sub

    Private Sub txtImportZone_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtImportZone.DragEnter
        _IsDragDataAnalysed = False
    End Sub
    Private Sub txtImportZone_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImportZone.DragLeave
        _IsDragDataAnalysed = False
    End Sub
    Private Sub txtImportZone_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtImportZone.DragOver
        If _IsDragDataAnalysed Then
            Exit Sub
        End If
        If ExtractExcelFileNamesFromData(e.Data) Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Copy
        End If
        _IsDragDataAnalysed = True
    End Sub
    Private Sub cmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Dim fileDialog As New OpenFileDialog
        Dim ExcelFileNames As ArrayList
        Dim FileIndex As Integer
        fileDialog.Filter = oAgora.Translate("@FILE_FILTER1", New String() {"@WORKBOOK_FILE", "xls;*.xlsx;*.xlsm;*.xlsb"})
        fileDialog.Multiselect = True
        fileDialog.RestoreDirectory = True
        fileDialog.CheckFileExists = True
        fileDialog.AddExtension = True
        If fileDialog.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        ExcelFileNames = New ArrayList
        For FileIndex = 0 To fileDialog.FileNames.Length - 1
            ' A prefix test on the extension, so ".xls", ".xlsx", ".xlsm" and ".xlsb" all pass.
            If System.IO.Path.GetExtension(fileDialog.FileNames(FileIndex)).ToUpper.StartsWith(".XLS") Then
                ExcelFileNames.Add(fileDialog.FileNames(FileIndex))
            End If
        Next FileIndex
        If ExcelFileNames Is Nothing Then
            Exit Sub
        End If
        If ImportExcelWorkbooks(Connection, ExcelFileNames) Then
            Abort()
            Exit Sub
        End If
    End Sub

End Class

''' <summary>
''' Keeps the second column of lvInformation filling the list's width and has ucNotes fix its own
''' columns whenever the list resizes or a column width changes, using a flag to block re-entry.
''' Refresh also keeps lblHeaderRight against the right edge. On load, labels and column headers
''' receive translated text from oAgora.
''' </summary>
Public Class ucPanelSytarelMain
    ''' <summary>
    ''' Set while columns are being resized, so events those width changes raise do not start
    ''' another resize.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean


    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Leaves an 8-pixel gap between the label's right edge and the panel's.
        lblHeaderRight.Left = Me.Width - lblHeaderRight.Width - 8
        lvInformation.Refresh()
    End Sub

    Private Sub lvInformation_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvInformation.Resize
        SynchroniseColumnSize()
    End Sub


    Private Sub lvNotes_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        SynchroniseColumnSize()
    End Sub

    Private Sub lvInformation_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvInformation.ColumnWidthChanged
        SynchroniseColumnSize()
    End Sub

    Private Sub lvNotes_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        SynchroniseColumnSize()
    End Sub

    '---------------------------------------------------------------
    Private Sub SynchroniseColumnSize()
    '---------------------------------------------------------------
        If _IsIgnoreEvents Then Exit Sub
        _IsIgnoreEvents = True

        Try
            With lvInformation
                ' A list 400 wide with column 0 at 120 gives column 1 a width of 260.
                .Columns(1).Width = .Width - .Columns(0).Width - 20
            End With

            ucNotes.ColumnFix()

        Catch
        End Try
        ' Reached even when a step above throws, since the empty Catch swallows the error, so
        ' later events are still handled.
        _IsIgnoreEvents = False
    End Sub

    '---------------------------------------------------------------
    Private Sub ucPanelSytarelMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------
        lblAuditNone.Text = oAgora.Translate("@SELECTED_NONE%", "@AUDIT_RECORDS")
        ColumnHeader5.Text = oAgora.Translate("@DATE")
        ColumnHeader7.Text = oAgora.Translate("@MESSAGE")
        ColumnHeader8.Text = oAgora.Translate("@USER")
        ItemName.Text = oAgora.Translate("@NAME")
        ItemValue.Text = oAgora.Translate("@VALUE")
    End Sub

End Class

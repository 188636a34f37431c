' Shows values in three text boxes that share one word-wrap checkbox, and closes on the Close
' button. Its window metric recorder loads metrics from, and saves them to, the WindowMetrics
' property, so a caller can assign them before showing and read them afterwards.
Imports Agora.Common
Imports Agora.Common.Base
Imports Agora.Common.UI
Imports Agora.Common.UI.Controls

Public Class VisualiserForm
    Private WithEvents wmRecorder As New WindowMetricRecorder(Me)
    Private _windowMetrics As WindowMetrics
    Public Property WindowMetrics() As WindowMetrics
        Get
            Return _windowMetrics
        End Get
        Set(ByVal value As WindowMetrics)
            _windowMetrics = value
        End Set
    End Property

    Private Sub chkWordWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWordWrap.CheckedChanged
        txtValueFrom.WordWrap = chkWordWrap.Checked
        txtValueTo.WordWrap = chkWordWrap.Checked
        txtValue.WordWrap = chkWordWrap.Checked
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub wmRecorder_LoadState(sender As Object, ByRef data As WindowMetrics) Handles wmRecorder.LoadState
        ' With no stored metrics the recorder's data is left unchanged.
        If _windowMetrics Is Nothing Then Exit Sub

        data = _windowMetrics
    End Sub

    Private Sub wmRecorder_SaveState(sender As Object, ByRef data As WindowMetrics) Handles wmRecorder.SaveState
        ' Keeps the recorder's latest metrics for reading through WindowMetrics.
        _windowMetrics = data
    End Sub

End Class

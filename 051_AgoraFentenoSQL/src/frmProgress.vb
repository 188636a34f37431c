''' <summary>
''' Progress window shown while a result set is written to the grid
''' (clsCommon.DisplaySQLResults, SetProgressBar). Cancel sets btnCancel.DialogResult, which the
''' display loop reads to stop.
''' </summary>
Public Class frmProgress
    Inherits System.Windows.Forms.Form

    Private clsCommon As clsCommon
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressStatus As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New(ByVal classobj As Object)
        MyBase.New()
        Me.clsCommon = CType(classobj, clsCommon)
        Me.lblProgressStatus = New Label
        Me.pbProgress = New ProgressBar
        Me.btnCancel = New Button
        Me.lblProgressStatus.SetBounds(12, 9, 360, 20)
        Me.pbProgress.SetBounds(12, 32, 360, 20)
        Me.btnCancel.SetBounds(297, 60, 75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.Controls.AddRange(New Control() {Me.lblProgressStatus, Me.pbProgress, Me.btnCancel})
        Me.ClientSize = New Size(384, 92)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' With no control box, the Cancel button is the user's only way to stop from this window.
        Me.ControlBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Datalink SQL"
        ' TopMost keeps the window above the grid being filled behind it.
        Me.TopMost = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The button starts with no DialogResult, so anything polling it sees None until the first
        ' click changes it to Cancel.
        Me.btnCancel.DialogResult = DialogResult.Cancel
    End Sub
End Class

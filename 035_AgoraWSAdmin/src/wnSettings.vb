' Reads the server's worker limits and session timeout into three text boxes on load, and on Apply
' sends the edited values back through AdminTuneSet before closing.
Imports Agora.WS.Admin.Common
Imports Agora.WS.Admin.Agora.Admin

Public Class wnSettings

    Private Sub cmCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmApply.Click
        Try
            Dim data As New csSessionControl
            ' Val reads only the leading number of the text, so blank or non-numeric input becomes
            ' 0 instead of raising an error.
            data.WorkersLimitMax = Val(TxMaxThreads.Text)
            data.WorkersLimitBalance = Val(TxMinThreads.Text)
            data.SessionTimeOutInMinutes = Val(TxTimeout.Text)

            Agora_Admin.AdminTuneSet("", data)
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        ' Runs even after a failure, so the window closes once the error message is dismissed.
        Me.Close()
    End Sub

    Private Sub wnSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim data As csDtoAdminReportList = Agora_Admin.AdminSessionReportGet()
            Me.TxMaxThreads.Text = data.Worker.LimitMax.ToString
            Me.TxMinThreads.Text = data.Worker.LimitBalance.ToString
            Me.TxTimeout.Text = data.Sessions.DefaultTimeOutMinutes
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            ' Closing here stops the user from applying values in boxes that may not have been
            ' filled from the server.
            Me.Close()
        End Try

    End Sub

End Class

''' <summary>
''' Form that, on load, passes oAgora to its embedded UcFentenoUpdates1 control and then calls
''' DisplayInstalledAlrivik; the close button closes the form.
''' </summary>
Public Class wnFentenoUpdates

    Private Sub FentenoUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Initialize runs before the display call. If either call throws, the rest is skipped,
            ' the message appears in a warning box, and the form stays open.
            UcFentenoUpdates1.Initialize(oAgora)
            UcFentenoUpdates1.DisplayInstalledAlrivik()
        Catch e1 As Exception
            MsgBox(e1.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmClose.Click
        Me.Close()
    End Sub
End Class

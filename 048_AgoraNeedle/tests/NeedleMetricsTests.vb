''' <summary>
''' Window metrics kept through the engine's client settings, and the answer of a recordset opened
''' without an exception to hand back.
''' </summary>
Partial Public Class NeedleTests

    ''' <summary>
    ''' A saved form's normal bounds and state come back on a new form. The maximised form is not
    ''' shown: Xvfb has no window manager to maximise a shown one.
    ''' </summary>
    <Test()>
    Public Sub WindowMetricsRestoreTheNormalBoundsAndState()
        Dim Detail As New Agora.Needle.WindowMetricDetail("NeedleTests", "wmMetrics")
        Dim Restored = Function()
                           Using f As New Form
                               Needle.WindowMetrics.LoadToForm(f, Detail)
                               Return f.WindowState.ToString & " " & If(f.WindowState = FormWindowState.Normal, f.Bounds, f.RestoreBounds).ToString
                           End Using
                       End Function
        Using Saved As New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Drawing.Rectangle(40, 50, 420, 260)}
            Saved.Show()
            Application.DoEvents()
            Needle.WindowMetrics.SaveFromForm(Saved, Detail)
        End Using
        Assert.That(Restored(), [Is].EqualTo("Normal {X=40,Y=50,Width=420,Height=260}"))

        Using Saved As New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Drawing.Rectangle(60, 70, 380, 240), .WindowState = FormWindowState.Maximized}
            Needle.WindowMetrics.SaveFromForm(Saved, Detail)
        End Using
        Assert.That(Restored(), [Is].EqualTo("Maximized {X=60,Y=70,Width=380,Height=240}"))
    End Sub

    ''' <summary>
    ''' A form with no stored metrics keeps its designed size, and one stored off the screen comes
    ''' back onto it.
    ''' </summary>
    <Test()>
    Public Sub WindowMetricsKeepTheDesignedSizeAndTheScreen()
        Using f As New Form With {.Size = New Drawing.Size(300, 200)}
            Needle.WindowMetrics.LoadToForm(f, New Agora.Needle.WindowMetricDetail("NeedleTests", "wmNeverSaved"))
            Assert.That(f.Size, [Is].EqualTo(New Drawing.Size(300, 200)))
        End Using
        Dim Detail As New Agora.Needle.WindowMetricDetail("NeedleTests", "wmOffScreen")
        Using Saved As New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Drawing.Rectangle(5000, 4000, 300, 200)}
            Needle.WindowMetrics.SaveFromForm(Saved, Detail)
        End Using
        Using f As New Form
            Needle.WindowMetrics.LoadToForm(f, Detail)
            Assert.That(f.Location, [Is].EqualTo(New Drawing.Point(0, 0)))
        End Using
    End Sub

    <Test()>
    Public Sub OpenRecordSetAnswersFalseForARefusedStatement()
        Dim Connection As New ADODB.Connection
        Connection.Open(SERVER & ";Database=" & DATABASE)
        Dim Rs As ADODB.Recordset = Nothing
        Assert.That(Needle.Agora.Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT NO_SUCH_COLUMN FROM SA_CUSTOMER"), [Is].False)
        Assert.That(Needle.Agora.Fenteno.ConnectionOpenRecordSet(Connection, Rs, "SELECT CUST_CODE FROM SA_CUSTOMER"), [Is].True)
        Needle.Agora.Fenteno.RecordSetWrapup(Rs)
        Needle.Agora.Fenteno.ConnectionClose(Connection)
    End Sub

End Class

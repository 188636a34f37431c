''' <summary>
''' The generator's window when it starts with no arguments. The first commit holds no such form; this is its
''' plainest form: the window titled with the program's display name and the usage of the command line.
''' </summary>
Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = ProjectDisplayName
        Dim lbl As New Label
        lbl.Dock = DockStyle.Fill
        lbl.Text = "/vcsf|/vcal FilePath ConsoleApplicationDllFilePath1 [ConsoleApplicationDllFilePath2] ..."
        Controls.Add(lbl)
    End Sub

End Class

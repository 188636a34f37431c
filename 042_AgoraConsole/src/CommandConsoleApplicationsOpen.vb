' Menu command that, once LsSystem.FinishSetupFile succeeds, lets the user pick a .vcsf setup file
' and opens it through SetupFileOpen. It returns True only when that open succeeds.
Imports System.IO

Public Class CommandConsoleApplicationsOpen : Inherits Command

#Region "Variables"

    Private _Text As String = LsSystem.oNeedle.Agora.Direct.Culture.TransMes("Open...")
    Private Const _AccessKey As Char = "O"c

#End Region

#Region "Members"

    Public Sub New()
        Text = LsSystem.oNeedle.String.AccessKeyApply(_Text, _AccessKey)
    End Sub

#End Region

#Region "Methods"

    Public Overloads Overrides Function Execute() As Boolean
        Dim OKPressed As Boolean

        Try
            ' If FinishSetupFile returns False, no dialog is shown.
            If Not LsSystem.FinishSetupFile() Then
                OKPressed = False
                Exit Function
            End If

            Dim Ofd As New OpenFileDialog
            ' The translated text becomes a valid dialog filter by collapsing double spaces and
            ' turning "),*" into ")|*", so "Console (*.vcsf),*.vcsf" becomes "Console
            ' (*.vcsf)|*.vcsf".
            Ofd.Filter = LsSystem.oAgora.Translate("@FILE_F_CONS1", "@VISION_CONSOLE", "", "vcsf").Replace("  ", " ").Replace("),*", ")|*")
            Ofd.Multiselect = False
            Ofd.RestoreDirectory = True
            Ofd.CheckFileExists = True
            Ofd.AddExtension = True
            Ofd.FileName = LsSystem.SetupFilePath

            If Ofd.ShowDialog = DialogResult.OK Then
                ' Exit Function here returns False, as a cancelled dialog does; the extension test
                ' ignores case.
                If Not Path.HasExtension(Ofd.FileName) Then Exit Function
                If Not Path.GetExtension(Ofd.FileName).ToUpper = ".VCSF" Then Exit Function

                ' SetupFileOpen finishes the running applications only once the file has been
                ' read, so a file that can't be read leaves them running.
                If Not LsSystem.SetupFileOpen(Ofd.FileName) Then
                    OKPressed = False
                    Exit Function
                End If
                OKPressed = True
            End If
        Catch ex As Exception
            OKPressed = False
            ' Any exception is shown in a message box titled with this command's text.
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return (OKPressed)
    End Function

#End Region

End Class

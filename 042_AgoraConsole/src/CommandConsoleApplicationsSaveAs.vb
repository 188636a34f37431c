Imports System.IO

Public Class CommandConsoleApplicationsSaveAs : Inherits Command

#Region "Variables"

    Private _Text As String = LsSystem.oNeedle.Agora.Direct.Culture.TransMes("Save As...")
    Private Const _AccessKey As Char = "A"c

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
            ' With no current path, the dialog starts at "My Setup.vcsf" in My Documents.
            If LsSystem.SetupFilePath = "" Then
                LsSystem.SetupFilePath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\My Setup.vcsf"
            End If

            Dim sfd As New SaveFileDialog
            ' Same filter adjustment as Open, so the dialog gets "description|pattern" pairs.
            sfd.Filter = LsSystem.oAgora.Translate("@FILE_F_CONS1", "@VISION_CONSOLE", "", "vcsf").Replace("  ", " ").Replace("),*", ")|*")
            sfd.RestoreDirectory = True
            sfd.AddExtension = True
            sfd.FileName = LsSystem.SetupFilePath
            sfd.OverwritePrompt = True

            If sfd.ShowDialog = DialogResult.OK Then
                ' A name without the .vcsf extension is rejected and nothing is written.
                If Not Path.HasExtension(sfd.FileName) Then
                    OKPressed = False
                    Exit Function
                End If
                If Not Path.GetExtension(sfd.FileName).ToUpper = ".VCSF" Then
                    OKPressed = False
                    Exit Function
                End If

                ' The chosen path becomes current before the read-only check, so it stays current
                ' even when that check rejects it.
                LsSystem.SetupFilePath = sfd.FileName

                If File.Exists(LsSystem.SetupFilePath) Then
                    ' Read-only targets are refused with a message rather than overwritten.
                    If (System.IO.File.GetAttributes(LsSystem.SetupFilePath) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                        LsSystem.SafeMessage("@FILE_READONLY", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        OKPressed = False
                        Exit Function
                    End If
                End If


                ' Save the current console setup
                Dim vshf As New VisionConsoleSetupFileHandler
                ' The result of the write is what Execute returns.
                OKPressed = vshf.Write(LsSystem.SetupFilePath, LsSystem.ConsoleApplicationDetailsCurrent)

            Else
                OKPressed = False
            End If
        Catch
        End Try

        ' An exception caught above leaves this False.
        Return (OKPressed)
    End Function

#End Region

End Class

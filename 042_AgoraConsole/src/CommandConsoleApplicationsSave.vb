Imports System.IO

Public Class CommandConsoleApplicationsSave : Inherits Command

#Region "Variables"

    Private _Text As String = LsSystem.oNeedle.Agora.Direct.Culture.TransMes("Save")
    Private Const _AccessKey As Char = "S"c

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
            Dim Filename As String
            Filename = LsSystem.SetupFilePath

            ' An existing, writable file is saved in place. A missing path, a read-only file, or
            ' attributes that can't be read all fall through to Save As.
            If Filename <> "" Then
                ' Check that we can write to the file
                Try
                    If File.Exists(Filename) Then
                        ' We're OK - it's not read only
                        If File.GetAttributes(Filename) And FileAttributes.ReadOnly Then
                            Filename = ""
                        End If
                    Else
                        ' We're OK - file does not exist
                        Filename = ""
                    End If
                Catch
                    ' Default to saveas...
                    Filename = ""
                End Try
            End If

            ' An empty name means Save As, so the user picks a path.
            If Filename = "" Then
                ' No current file set - or readonly
                Dim csa As New CommandConsoleApplicationsSaveAs
                OKPressed = csa.Execute
            Else
                ' Save the current console setup
                Dim vshf As New VisionConsoleSetupFileHandler
                OKPressed = vshf.Write(Filename, LsSystem.ConsoleApplicationDetailsCurrent)
            End If
        Catch
            OKPressed = False
        End Try

        Return (OKPressed)
    End Function

#End Region

End Class

' Menu command that shows a dialog for choosing console applications, seeded with the lines of
' Installed.vcal beside the running assembly. It then rereads each chosen application's setup
' detail from its DLL and passes the resulting list to LsSystem.SetupFileOpen.
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection

Public Class CommandConsoleApplicationsManage : Inherits Command

#Region "Variables"

    Private _Text As String = LsSystem.oNeedle.Agora.Direct.Culture.TransMes("Manage Console Applications...")
    Private Const _AccessKey As Char = "M"c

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

            Dim SetupDetailFileIncluded As String
            SetupDetailFileIncluded = Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).FullName & "\Installed.vcal"

            Dim Data() As String
            ' If Installed.vcal is absent, Data stays Nothing when it is handed to the dialog.
            If File.Exists(SetupDetailFileIncluded) Then
                Data = File.ReadAllLines(SetupDetailFileIncluded)
            End If

            Using mca As New ManageConsoleApplications
                mca.Initialise(LsSystem.oNeedle.String.ConvertStringArrayToGenericList(Data))
                mca.ShowDialog()
                ' A dialog without a valid result still ends with True, and the value
                ' SetupFileOpen returns is not used; only an exception gives False.
                If mca.IsResultValid Then
                    ' Load each application found
                    Dim Res As List(Of IVisionConsoleSetupFileDetail) = mca.Result

                    Dim ConsoleApplications As New List(Of ConsoleApplicationDetail)
                    Dim VisionConsoleSetupFileHandler As New VisionConsoleSetupFileHandler

                    For i = 0 To Res.Count - 1
                        Dim SetupDetailFile As IVisionConsoleSetupFileDetail
                        ' Environment variables in the stored path are expanded first, so a path
                        ' like %ProgramFiles%\App\App.dll points to this machine's folder before
                        ' the DLL is read.
                        SetupDetailFile = VisionConsoleSetupFileHandler.ExtractVisionConsoleSetupFileDetailFromDll(Environment.ExpandEnvironmentVariables(Res(i).AssemblyFile))
                        ConsoleApplications.Add(New ConsoleApplicationDetail(SetupDetailFile))
                    Next

                    LsSystem.SetupFileOpen(ConsoleApplications)

                End If
            End Using
            OKPressed = True
        Catch
            OKPressed = False

        End Try
        Return (OKPressed)
    End Function

#End Region

End Class

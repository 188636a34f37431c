Imports Agora.Needle
Imports System.IO
Imports Agora.Console

''' <summary>
''' Main class
''' </summary>
''' <remarks></remarks>
Module Main


#Region "Public Enumerators"

    ''' <summary>
    ''' VisionConsoleSetupFile has the value 0 and is therefore the default of _FileType until the
    ''' arguments are parsed.
    ''' </summary>
    Private Enum vcFileType As Integer
        ''' <summary>
        ''' A Vision Console Setup File
        ''' </summary>
        VisionConsoleSetupFile
        ''' <summary>
        ''' A Vision Console Application Locations file
        ''' </summary>
        VisionConsoleApplicationLocations
    End Enum

#End Region

#Region "Public Fields"

    ''' <summary>
    ''' Main global instance of Needle for the Main namespace
    ''' </summary>
    ''' <remarks></remarks>
    Friend oNeedle As New Agora.Needle.Main

    ''' <summary>
    ''' Project names may be StudlyCapped as this is our standard
    ''' ProjectDisplayName is used as a nicer presentation name for general use
    ''' </summary>
    Friend ProjectDisplayName As String = "Vision Console Setup File Generator"

#End Region

#Region "Private Fields"

    Private _FileType As vcFileType
    Private _FilePath As String
    Private _IsCommandLine As Boolean = False
    Private _DllPath As List(Of String) = New List(Of String)

#End Region

#Region "Main"

    ''' <summary>
    ''' Main Entry point of application.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        'Client (this) instance started.
        'Usually only Shell makes a ServerUp call so we take care of it
        '(prevents exit out command line even if crash)
        oNeedle.Agora.System.ClientStart()

        'Do any pre-Application_Run Initialisation
        'if appropriate, usually not much happens here
        If Not Initialise() Then Environment.Exit(1)

        If _IsCommandLine Then
            Dim vcHandler As VisionConsoleSetupFileHandler
            vcHandler = New VisionConsoleSetupFileHandler
            Select Case _FileType
                Case Is = vcFileType.VisionConsoleApplicationLocations
                    'Create a new Vision Console Application Locations file
                    If vcHandler.CreateNewConsoleApplicationLocatorFile(_FilePath) = False Then Environment.Exit(1)
                    'Add the list of applications to the file
                    For Each path As String In _DllPath
                        ' Stops at the first failed location. The file has already been created,
                        ' and earlier locations stay in it.
                        If vcHandler.AddConsoleApplicationLocation(_FilePath, path) = False Then Environment.Exit(1)
                    Next

                Case Is = vcFileType.VisionConsoleSetupFile
                    Dim VisionConsoleAppDetailList As New List(Of ConsoleApplicationDetail)
                    Try
                        'Prepare the file for access
                        Dim att As FileAttributes = FileAttributes.ReadOnly
                        ' att starts as ReadOnly, so a file that did not exist before also ends up
                        ' read-only. An existing file gets ReadOnly added back after writing
                        ' whether or not it had it before.
                        If File.Exists(_FilePath) Then
                            att = File.GetAttributes(_FilePath)
                            'Remove the readonly flag if there
                            If (att And FileAttributes.ReadOnly) <> 0 Then
                                ' The Xor only clears the flag because it runs inside the check
                                ' that the flag is set. Outside that check it would set the flag
                                ' instead.
                                File.SetAttributes(_FilePath, att Xor FileAttributes.ReadOnly)
                            End If
                        End If

                        'Extract the consoleapplicationdetail from each file
                        For iIndex As Integer = 0 To _DllPath.Count - 1
                            ' Every path here already gave a non-Nothing detail in Initialise,
                            ' because only those were added to _DllPath.
                            VisionConsoleAppDetailList.Add(New ConsoleApplicationDetail(vcHandler.ExtractVisionConsoleSetupFileDetailFromDll(_DllPath(iIndex))))
                        Next
                        'Create a new Vision Console Application file
                        If Not vcHandler.Write(_FilePath, VisionConsoleAppDetailList) Then Environment.Exit(1)
                        'Restore the current attributes
                        File.SetAttributes(_FilePath, att Or FileAttributes.ReadOnly)

                    Catch ex As Exception
                        ' Any failure here exits with code 1. If it happens after ReadOnly was
                        ' cleared, the flag is not put back.
                        System.Console.WriteLine(ex.Message)
                        If Not ex.InnerException Is Nothing Then System.Console.WriteLine(ex.InnerException)
                        Environment.Exit(1)
                    End Try

            End Select
        Else
            'Run GUI app
            Dim fMain As New MainForm
            ' ShowDialog blocks until the window closes. End then terminates the process.
            fMain.ShowDialog()

            'Terminate the application
            End
        End If

    End Sub

    Public Function SafeMessage(ByVal Text As String, Optional ByVal Caption As String = "", Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = Windows.Forms.MessageBoxButtons.OK, Optional ByVal Icon As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.Error) As System.Windows.Forms.DialogResult
        ' An empty caption falls back to the display name.
        If Caption = "" Then Caption = ProjectDisplayName
        Return oNeedle.SafeMessage(Text, Caption, Buttons, Icon, Nothing)
    End Function

#End Region

#Region "Initialisation"

    Private Function Initialise() As Boolean

        Dim cmdLine As String() = System.Environment.GetCommandLineArgs()
        Dim ErrorLines As New System.Text.StringBuilder
        Dim ErrorFlag As Boolean
        Dim sFilePath As String
        Dim ioVCHandler As New VisionConsoleSetupFileHandler

        Try
            'Command line usage is either empty if running in GUI or:
            '"AppName.exe /vcal FilePath/FolderPath DllPath1 [DllPath2 [DllPath3...]]"
            '                                         if creating a new vca.locations file
            'or "AppName.exe /vcsf FilePath DllPath1 "If the filepath exists then it will be added/updated to the file
            If cmdLine.Length > 1 Then
                ' Any argument at all selects command-line mode. An unknown switch then prints
                ' usage and exits instead of opening the window.
                _IsCommandLine = True

                'Get the file type
                Select Case cmdLine(1).ToLower
                    Case Is = "/vcal"
                        _FileType = vcFileType.VisionConsoleApplicationLocations
                    Case Is = "/vcsf"
                        _FileType = vcFileType.VisionConsoleSetupFile
                    Case Else
                        ErrorLines.AppendLine("Unknown file type " & cmdLine(1))
                        ErrorFlag = True
                End Select

                If Not ErrorFlag Then
                    'Check the number of parameters
                    If cmdLine.Length < 4 Then
                        ErrorLines.AppendLine("Not enough parameters")
                        ErrorFlag = True
                    Else
                        'Now extract the file path
                        _FilePath = cmdLine(2)
                        Select Case _FileType
                            Case Is = vcFileType.VisionConsoleSetupFile
                                'Expand any environment variables in the file path
                                _FilePath = Environment.ExpandEnvironmentVariables(_FilePath)
                                ' The extension check ignores case. "setup.txt" becomes
                                ' "setup.txt.vcsf", while "setup.VCSF" is kept as it is. The /vcal
                                ' path is neither expanded nor given an extension.
                                sFilePath = Path.GetExtension(_FilePath)
                                If sFilePath.ToUpper <> ".VCSF" Then
                                    'Add the setup file extension
                                    _FilePath = _FilePath & ".vcsf"
                                End If
                        End Select

                        'Now extract the DLL files
                        For iIndex As Integer = 3 To cmdLine.Length - 1
                            ' A bad DLL adds an error line but does not set ErrorFlag. The
                            ' non-empty ErrorLines still fails Initialise, so one bad DLL stops
                            ' the whole run and nothing is written.
                            If Not File.Exists(cmdLine(iIndex)) Then
                                ErrorLines.AppendLine("DLL does not exist - " & cmdLine(iIndex))
                            Else
                                If Path.GetExtension(cmdLine(iIndex)).ToUpper <> ".DLL" Then
                                    ErrorLines.AppendLine("Parameter is not a valid DLL path - " & cmdLine(iIndex))
                                Else
                                    'Make sure it's a Vision Console Application
                                    If ioVCHandler.ExtractVisionConsoleSetupFileDetailFromDll(cmdLine(iIndex)) Is Nothing Then
                                        ErrorLines.AppendLine("Parameter is not a Vision Console Application - " & cmdLine(iIndex))
                                    Else
                                        _DllPath.Add(cmdLine(iIndex))
                                    End If
                                End If
                            End If
                        Next

                    End If

                End If

            End If

        Catch ex As Exception
            ' Exceptions become error lines, so in command-line mode they are reported with the
            ' usage text and make Initialise return False.
            ErrorLines.Append(ex.Message)
            If Not ex.InnerException Is Nothing Then
                ErrorLines.Append(ControlChars.CrLf)
                ErrorLines.Append(ex.InnerException.Message)
            End If
        End Try

        'Send any error messages
        If _IsCommandLine And (ErrorFlag Or ErrorLines.Length <> 0) Then
            ' The usage text is printed before the collected errors. Nothing is printed in GUI
            ' mode, even if errors were recorded.
            Dim UsageText As New System.Text.StringBuilder
            Dim ProcessName As String

            ' Only the file name of the executable is shown, not its full path.
            ProcessName = Path.GetFileName(cmdLine(0))
            UsageText.AppendLine("Usage:")
            UsageText.AppendLine(ProcessName & " /vcsf|/vcal FilePath ConsoleApplicationDllFilePath1 [ConsoleApplicationDllFilePath2] ...")
            UsageText.AppendLine()
            UsageText.AppendLine("Where :")
            UsageText.AppendLine("/vcsf - Generate a Vision Console Setup File used in opening the console")
            UsageText.AppendLine("/vcal - Generate a Vision Console Applications Location file used by the console to locate all installed applications")
            UsageText.AppendLine("FilePath - The path of the file to use/create")
            UsageText.AppendLine("ConsoleApplicationDllFilePath - The path to a Vision Console Application DLL")
            If ErrorLines.Length <> 0 Then
                UsageText.AppendLine()
                UsageText.Append(ErrorLines.ToString())
            End If

            System.Console.Write(UsageText.ToString)
            Return False
        End If

        Return True

    End Function

#End Region


End Module

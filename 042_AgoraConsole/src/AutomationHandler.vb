' Runs an unattended task described by an XML file. InitialiseForAutomation takes the file path
' from LsSystem, and ParseTaskFile checks that the file exists, reads it through
' XmlBufferReadForApplication, deletes it, and then checks its version and application name. If
' any step fails, a result file is written beside it. Every failure message goes into the
' module-level error list, which BuildFinishedBuffer turns into the result lines. The parsed
' detail and the matching application index stay in module state for the two properties, so
' InitialiseForAutomation has to run before they, or AutomationTaskWriteErrorFile, are used.
Imports System.IO
Imports System.Xml

Public Module AutomationHandler

#Region "Variables"

    Private _FilePathRunningFile As String
    ''' <summary>
    ''' Holds the failure messages of the current run in the order they were added;
    ''' BuildFinishedBuffer reports "Success" only when it is empty.
    ''' </summary>
    Private _ErrorsForRunningFile As List(Of String)
    ''' <summary>
    ''' Starts at -1 and is changed only by the application lookup in ParseTaskFile, which also
    ''' gives -1 when no application matches.
    ''' </summary>
    Private _ConsoleApplicationIndex As Integer = -1
    Private _ConsoleDetailForApplication As AutomationTaskFileForApplications

#End Region

#Region "Properties"

    ReadOnly Property ConsoleDetailForApplication As AutomationTaskFileForApplications
        Get
            Return _ConsoleDetailForApplication
        End Get
    End Property

    ReadOnly Property ConsoleApplicationIndex As Integer
        Get
            Return _ConsoleApplicationIndex
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Reading the task path and creating a new error list on each call means an earlier run leaves
    ''' no messages behind. Only a failed parse writes the result file here, as "Failed" followed by
    ''' the messages; on success nothing is written and True is returned.
    ''' </summary>
    Public Function InitialiseForAutomation() As Boolean
        _FilePathRunningFile = LsSystem.AutomationTaskFilePath
        _ErrorsForRunningFile = New List(Of String)

        If Not ParseTaskFile() Then
            AutomationTaskWriteErrorFile(BuildFinishedBuffer)
            Return False
        End If

        Return True
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Walks the file with a forward-only reader. It expects AutomationCommand to hold Application
    ''' (with Version and ApplicationName), ApplicationDetail and TaskList with Task children, and
    ''' skips elements outside AutomationCommand and unknown names. Each inner loop exits on its own
    ''' container's end tag and hands control back to the loop around it. Any exception adds two
    ''' messages to the error list and returns Cid instead of the partly filled detail.
    ''' </summary>
    Private Function XmlBufferReadForApplication(ByVal FileName As String) As AutomationTaskFileForApplications
        Dim Cid As AutomationTaskFileForApplications = Nothing
        Dim TaskCurrent As Integer
        Dim ConsoleDetail As New AutomationTaskFileForApplications
        ConsoleDetail.TaskList = New List(Of List(Of String))
        Dim ApplicationDetail As List(Of String)
        Dim TaskDetail As List(Of String)

        Dim fs As New FileStream(FileName, FileMode.Open)

        Dim reader As New Xml.XmlTextReader(fs)
        ' Clearing the resolver stops the reader from fetching external DTDs or entities named in
        ' the file.
        reader.XmlResolver = Nothing
        TaskCurrent = -1

        Try
            ' Parse the file and display each of the nodes.
            While reader.Read()
                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        Select Case reader.Name
                            Case "AutomationCommand"
                                ' Do All Nodes
                                While reader.Read()
                                    Select Case reader.NodeType
                                        Case XmlNodeType.Element
                                            Select Case reader.Name
                                                Case "Application"
                                                    While reader.Read()
                                                        Select Case reader.NodeType
                                                            Case XmlNodeType.Element
                                                                Select Case reader.Name
                                                                    Case "Version"
                                                                        ' CInt throws on non-numeric text such as "one", and
                                                                        ' the Catch below turns that into error messages.
                                                                        ConsoleDetail.Application.Version = CInt(reader.ReadString())
                                                                    Case "ApplicationName"
                                                                        ConsoleDetail.Application.ApplicationName = reader.ReadString()

                                                                End Select
                                                            Case XmlNodeType.EndElement
                                                                If reader.Name = "Application" Then
                                                                    Exit While
                                                                End If
                                                        End Select
                                                    End While
                                                Case "ApplicationDetail"
                                                    ApplicationDetail = New List(Of String)
                                                    While reader.Read()
                                                        Select Case reader.NodeType
                                                            Case XmlNodeType.Element
                                                                ' Each child is stored as "Name|value", so
                                                                ' <Path>C:\x</Path> becomes "Path|C:\x".
                                                                ' ReadString stops at the first nested element
                                                                ' tag.
                                                                ApplicationDetail.Add(reader.Name & "|" & reader.ReadString())
                                                            Case XmlNodeType.EndElement
                                                                If reader.Name = "ApplicationDetail" Then
                                                                    ConsoleDetail.ApplicationDetail = ApplicationDetail
                                                                    Exit While
                                                                End If
                                                        End Select
                                                    End While
                                                Case "TaskList"
                                                    While reader.Read()
                                                        Select Case reader.NodeType
                                                            Case XmlNodeType.Element
                                                                Select Case reader.Name
                                                                    Case "Task"
                                                                        ' Get Task Detals
                                                                        TaskDetail = New List(Of String)
                                                                        While reader.Read()
                                                                            Select Case reader.NodeType
                                                                                Case XmlNodeType.Element
                                                                                    ' Uses the same Name|value form as
                                                                                    ' ApplicationDetail, with one list per Task, so two
                                                                                    ' Task elements become TaskList entries 0 and 1 in
                                                                                    ' file order.
                                                                                    TaskDetail.Add(reader.Name & "|" & reader.ReadString())
                                                                                Case XmlNodeType.EndElement
                                                                                    If reader.Name = "Task" Then
                                                                                        ConsoleDetail.TaskList.Add(TaskDetail)
                                                                                        Exit While
                                                                                    End If
                                                                            End Select
                                                                        End While
                                                                End Select
                                                            Case XmlNodeType.EndElement
                                                                If reader.Name = "TaskList" Then
                                                                    Exit While
                                                                End If
                                                        End Select
                                                    End While
                                            End Select
                                        Case XmlNodeType.EndElement
                                            If reader.Name = "AutomationCommand" Then
                                                Exit While
                                            End If
                                    End Select
                                End While
                        End Select
                End Select
            End While
            ' Reached only when the reader comes to the end of the file without an exception.
            Return ConsoleDetail
        Catch ex As Exception
            _ErrorsForRunningFile.Add("Can't read automation file")
            _ErrorsForRunningFile.Add(ex.Message)
        Finally
            fs.Close()
        End Try

        Return Cid
    End Function

    ''' <summary>
    ''' The file is deleted once reading returns, whether or not its contents are valid, so a
    ''' rejected task needs a new file. After that, Version must be exactly 1 and ApplicationName
    ''' must match a console application's internal name; each failed check adds one message and
    ''' returns False.
    ''' </summary>
    Private Function ParseTaskFile() As Boolean

        If Not File.Exists(_FilePathRunningFile) Then
            _ErrorsForRunningFile.Add("Can't find file " & _FilePathRunningFile)
            Return False
        End If

        _ConsoleDetailForApplication = XmlBufferReadForApplication(_FilePathRunningFile)

        File.Delete(_FilePathRunningFile)

        ' A version of 0 means no Version was read; an unreadable file has its messages already.
        If _ConsoleDetailForApplication.Application.Version = 0 Then
            If _ErrorsForRunningFile.Count = 0 Then _ErrorsForRunningFile.Add("Missing ConsoleDetail Version")
            Return False
        End If
        ' For example, Version 2 fails here with "Unhandled ConsoleDetail Version of 2".
        If _ConsoleDetailForApplication.Application.Version <> 1 Then
            _ErrorsForRunningFile.Add("Unhandled ConsoleDetail Version of " & _ConsoleDetailForApplication.Application.Version.ToString)
            Return False
        End If

        ' The index found here is what the ConsoleApplicationIndex property later returns.
        _ConsoleApplicationIndex = LsSystem.oConsole.FindConsoleApplicationIndexByInternalName(_ConsoleDetailForApplication.Application.ApplicationName)
        If _ConsoleApplicationIndex = -1 Then
            _ErrorsForRunningFile.Add("Can't find application " & _ConsoleDetailForApplication.Application.ApplicationName)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns "Success" when no messages were recorded; otherwise "Failed" followed by each
    ''' message in order, e.g. "Failed", "Can't find file C:\Tasks\job.xml".
    ''' </summary>
    Private Function BuildFinishedBuffer() As List(Of String)
        Dim Buffer As New List(Of String)
        If _ErrorsForRunningFile.Count = 0 Then
            Buffer.Add("Success")
        Else
            Buffer.Add("Failed")
            Buffer.AddRange(_ErrorsForRunningFile)
        End If
        Return Buffer
    End Function

    ''' <summary>
    ''' Public, so other code can report through the same result file. A fixed first line "1" comes
    ''' before the caller's lines, and WriteFileFinished's True/False is not passed back.
    ''' </summary>
    Public Sub AutomationTaskWriteErrorFile(ByVal Details As List(Of String))
        Dim Buffer As New List(Of String)
        Buffer.Add("1")
        Buffer.AddRange(Details)
        WriteFileFinished(Buffer)
    End Sub

    Private Function WriteFileFinished(ByVal Buffer As List(Of String)) As Boolean
        Dim Filename As String = ""

        Try
            ' The result file sits beside the task file with its extension swapped, e.g.
            ' C:\Tasks\job.xml gives C:\Tasks\job.vcar.
            Filename = Path.GetDirectoryName(_FilePathRunningFile) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(_FilePathRunningFile) & ".vcar"
            ' Deleting first removes any earlier result; File.Delete does not throw when the file
            ' is absent.
            File.Delete(Filename)
            File.WriteAllLines(Filename, Buffer.ToArray)
            Return True
        Catch ex As Exception
            ' A write failure is only logged, with the intended path and the lines joined by
            ' newlines.
            LsSystem.oAgora.Debug.Warning("Error writing automation result file", Filename, String.Join(Environment.NewLine, Buffer.ToArray))
            Return False
        End Try

    End Function

#End Region

End Module

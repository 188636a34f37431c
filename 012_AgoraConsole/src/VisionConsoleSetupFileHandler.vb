Option Strict On
Option Explicit On

Imports System.IO.IsolatedStorage
Imports Agora.Needle
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Reflection

''' <summary>
''' The utility used to save and extract information about and to create console applications,
''' which are dlls that are manipulated by VisionConsole
''' </summary>
Public Class VisionConsoleSetupFileHandler

    ''' <summary>
    ''' Reads and imports vision consoel objects from file
    ''' </summary>
    ''' <param name="filePath">The path to find the file</param>
    ''' <returns>A list of objects, or empty list on failure</returns>
    Public Function Read(ByVal filePath As String) As List(Of ConsoleApplicationDetail)

        'Expand environment variables in path
        filePath = Environment.ExpandEnvironmentVariables(filePath)

        Dim objects As New List(Of ConsoleApplicationDetail)

        Dim Reader As New XmlTextReader(filePath)
        ' With no resolver, external DTDs and entities referenced by the file are not fetched.
        Reader.XmlResolver = Nothing
        ' Any error discards everything, including entries read before it. The caller gets an
        ' empty list, never a partial one.
        Try
            ' A ConsoleApplicationDetail element is picked up at any depth. The root's Count
            ' attribute is never read back.
            While Reader.Read
                Select Case Reader.NodeType
                    Case XmlNodeType.Element
                        Select Case Reader.Name
                            Case "ConsoleApplicationDetail"
                                Dim CA As New ConsoleApplicationDetail
                                ' Restore consumes the whole element, end tag included. It
                                ' requires the child elements in the exact order that Persist
                                ' writes them.
                                CA.Restore(Reader, 1)
                                objects.Add(CA)
                        End Select
                End Select
            End While
            Reader.Close()
        Catch
            'Any error just ignore file and return blank.
            Reader.Close()
            Return New List(Of ConsoleApplicationDetail)
        End Try

        Return objects
    End Function

    ''' <summary>
    ''' Saves the console application locator file.
    ''' </summary>
    ''' <param name="filePath">The path to store the file</param>
    ''' <param name="consoleApplications">The list of objects to be stored</param>
    Public Function Write(ByVal filePath As String, ByVal consoleApplications As List(Of ConsoleApplicationDetail)) As Boolean

        'Expand environment variables in path
        filePath = Environment.ExpandEnvironmentVariables(filePath)

        ' Exceptions from creating or writing the file reach the caller. When the method returns,
        ' the result is always True. The file is written as UTF-16 and replaces any existing file.
        Dim Writer As New XmlTextWriter(filePath, Encoding.Unicode)
        Writer.WriteStartDocument()
        Writer.Formatting = Formatting.Indented
        Writer.WriteComment("Setup file for Vision Console")

        Writer.WriteStartElement("ConsoleApplications")
        ' Count is for information only, because Read counts the elements it actually finds.
        Writer.WriteAttributeString("Count", "", consoleApplications.Count.ToString)

        Dim i As Integer
        For i = 0 To consoleApplications.Count - 1
            ' Each entry writes one ConsoleApplicationDetail element, which is the element name
            ' Read looks for.
            consoleApplications(i).Persist(Writer)
        Next

        Writer.WriteEndElement() 'Count Of open documents


        Writer.WriteEndDocument()
        Writer.Close()
        Return True
    End Function

    ''' <summary>
    ''' Extracts the IVisionConsoleSetupFileDetail object from the console application
    ''' </summary>
    ''' <param name="filePath">The path to the file</param>
    ''' <returns>The file detail or nothing if it failed</returns>
    Public Function ExtractVisionConsoleSetupFileDetailFromDll(ByVal filePath As String) As IVisionConsoleSetupFileDetail

        'Expand environment variables in path
        filePath = Environment.ExpandEnvironmentVariables(filePath)

        ' A missing file returns Nothing before any assembly load is attempted.
        If Not File.Exists(filePath) Then
            Return Nothing
        End If

        Try
            ' Load the console application data
            Dim toLoad As String
            ' By convention, the setup class must be named after the assembly's simple name. For
            ' example, an assembly named Sales must contain Sales.VisionConsoleSetupFileDetail.
            toLoad = Assembly.LoadFrom(Path.GetFullPath(filePath)).GetName().Name & ".VisionConsoleSetupFileDetail"

            ' The type needs a parameterless constructor and must implement
            ' IVisionConsoleSetupFileDetail. A missing type or a failed cast falls through to
            ' Nothing.
            Return CType(Activator.CreateInstanceFrom(filePath, toLoad).Unwrap(), IVisionConsoleSetupFileDetail)
        Catch
            'Just ignore any load failure
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a console application locator file
    ''' </summary>
    ''' <param name="filePath">The path to the file</param>
    ''' <returns>True if created</returns>
    Public Function CreateNewConsoleApplicationLocatorFile(ByRef filePath As String) As Boolean

        'Expand environment variables in path
        filePath = Environment.ExpandEnvironmentVariables(filePath)

        'Always ensure the last little bit is a .vcal
        If Path.GetExtension(filePath).ToUpper <> ".VCAL" Then
            ' For example, "apps" becomes "apps.vcal" and "apps.VCAL" is kept. "apps.xml" becomes
            ' "apps.xml.vcal". filePath is ByRef, so the caller receives the final path.
            filePath &= ".vcal"
        End If

        'Delete file if it exists
        Try
            ' Deleting a file that does not exist does not throw. Only real failures, such as a
            ' locked file, a denied access or a bad path, return False.
            File.Delete(filePath)
        Catch ex As Exception
            Return False
        End Try

        'Create file
        Dim s As New FileStream(filePath, FileMode.CreateNew)
        ' This leaves a zero-byte file. Read returns an empty list for it because parsing fails.
        s.Close()

        Return True
    End Function

    ''' <summary>
    ''' Adds a console application file location to the file
    ''' </summary>
    ''' <param name="locationFilepath">The location file</param>
    ''' <param name="applicationFilePath">The application file to be added</param>
    Public Function AddConsoleApplicationLocation(ByVal locationFilepath As String, ByVal applicationFilePath As String) As Boolean

        'Expand environment variables in path
        locationFilepath = Environment.ExpandEnvironmentVariables(locationFilepath)

        'If the file doesn't exist, or is not a valid console application file, exit
        If Not File.Exists(locationFilepath) Then
            ' The location file is never created here. It must already exist.
            Return False
        End If

        Dim setupFileDetail As IVisionConsoleSetupFileDetail
        ' The DLL is loaded only to check that it carries a setup detail. The returned detail is
        ' not stored.
        setupFileDetail = ExtractVisionConsoleSetupFileDetailFromDll(applicationFilePath)
        If setupFileDetail Is Nothing Then
            Return False
        End If


        'Append the console application name to the file
        Try
            ' Adding the same path twice writes it twice.
            File.AppendAllText(locationFilepath, applicationFilePath & ControlChars.CrLf)
        Catch
            Return False
        End Try

        Return True
    End Function


End Class

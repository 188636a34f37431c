' Holds three helper classes. CallStack turns stack frames into text through reflection, as type
' name, method name and parameter list. Debug reads developer switches from an XML file when it is
' constructed. When development mode is on, it writes timestamped trace lines naming the calling
' method, and it fetches the running Visual Studio automation object. Debug also reads the SQL
' Server session id of the product connection. FormsControlFunctions searches a TreeView subtree
' depth-first for a node whose full path ends with given text.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Agora.Engine

Public Class CallStack

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Formats a method as "Type.Method(ParamType name, ...)", for example "Debug.Diagnostic(String
    ''' Message)"; the type is the ReflectedType.
    ''' </summary>
    Private Function MethodToString(ByVal Method As System.Reflection.MethodBase) As String

        Dim Result As New StringBuilder

        Result.Append(Method.ReflectedType.Name)
        Result.Append(".")
        Result.Append(Method.Name)
        Result.Append("(")
        Result.Append(MethodParametersToString(Method.GetParameters))
        Result.Append(")")

        Return Result.ToString

    End Function

    Private Function MethodParametersToString(ByVal MethodParameters() As System.Reflection.ParameterInfo) As String

        Dim Result As New StringBuilder

        For I As Integer = 0 To MethodParameters.Length - 1
            ' A separator goes before every parameter but the first; a method with no parameters
            ' gives an empty string, hence "()".
            If I <> 0 Then Result.Append(", ")
            Result.Append(MethodParameters(I).ParameterType.Name)
            Result.Append(" ")
            Result.Append(MethodParameters(I).Name)
        Next

        Return Result.ToString

    End Function

    Public Function ToString() As String

        Dim Result As New StringBuilder
        ' Skipping one frame leaves out this method itself, so the list starts with its caller; no
        ' file or line information is gathered.
        Dim StackTrace As New System.Diagnostics.StackTrace(1, False)
        Dim MethodFrame As System.Diagnostics.StackFrame
        Dim MethodBase As System.Reflection.MethodBase


        For I As Integer = 0 To StackTrace.FrameCount - 1
            MethodFrame = StackTrace.GetFrame(I)
            MethodBase = MethodFrame.GetMethod

            If I <> 0 Then Result.Append(ControlChars.NewLine)
            Result.Append(MethodToString(MethodBase))

        Next

        Return Result.ToString

    End Function
    ''' <summary>
    ''' Returns one frame only: an offset of 0 names the caller of this method, because the extra 1
    ''' skips this method's own frame.
    ''' </summary>
    Public Function ToString(ByVal OffsetFromCurrent As Integer) As String

        ' Any error from here on is passed over, and the result then stays unset.
        On Error Resume Next

        Dim StackTrace As New System.Diagnostics.StackTrace(OffsetFromCurrent + 1, False)
        Dim MethodFrame As System.Diagnostics.StackFrame = StackTrace.GetFrame(0)
        Dim MethodBase As System.Reflection.MethodBase

        ' An offset beyond the top of the stack gives no frame, and the result is then empty.
        If MethodFrame Is Nothing Then Return ""

        MethodBase = MethodFrame.GetMethod

        ToString = MethodToString(MethodBase)

    End Function
    ''' <summary>
    ''' Produces "AssemblyName.Type.Method". Called from Diagnostic with an offset of 1, the trace
    ''' skips this method and Diagnostic, so it names whoever called Diagnostic.
    ''' </summary>
    Public Function GetDebugMessageLocation(ByVal OffsetFromCurrent As Integer) As String
        Dim StackTrace As New System.Diagnostics.StackTrace(OffsetFromCurrent + 1, False)
        Dim MethodFrame As System.Diagnostics.StackFrame = StackTrace.GetFrame(0)
        Dim MethodBase As System.Reflection.MethodBase

        If MethodFrame Is Nothing Then Return ""

        MethodBase = MethodFrame.GetMethod

        ' The assembly name is read from the assembly file on disk at its Location.
        Return System.Reflection.AssemblyName.GetAssemblyName( _
        MethodBase.ReflectedType.Assembly.Location).Name & "." & _
        MethodBase.ReflectedType.Name() & "." & _
        MethodBase.Name
    End Function
    Public Function GetDebugMessageLocation() As String
        ' Passing 1 skips this overload's own frame as well, so the result names the method that
        ' called it.
        Return GetDebugMessageLocation(1)
    End Function

End Class
Public Class Debug
    ''' <summary>
    ''' Starts as a default detail, so every switch reads as off when the file cannot be loaded.
    ''' </summary>
    Private _DeveloperFile As New DeveloperDebugFileDetail
    Private Const FileName As String = "C:\LsDebugFile.xml"
    Private DTE As EnvDTE.DTE

    Public ReadOnly Property DeveloperFile() As DeveloperDebugFileDetail
        Get
            Return _DeveloperFile
        End Get
    End Property

    ''' <summary>
    ''' Any failure to open or read the file is swallowed, and every switch of _DeveloperFile then stays off.
    ''' </summary>
    Public Sub New()
        Try
            Dim XmlFile As New System.Xml.XmlTextReader(FileName)
            ' Leaves external references in the file unresolved.
            XmlFile.XmlResolver = Nothing
            ' Moves the reader onto the first node before Restore reads from it.
            XmlFile.Read()

            _DeveloperFile = New DeveloperDebugFileDetail
            _DeveloperFile.Restore(XmlFile, 0)
            XmlFile.Close()
        Catch
        End Try

    End Sub


    Public Sub Diagnostic(ByVal Message As String, ByVal ParamArray OtherText() As String)
        Dim MessageText As New StringBuilder

        Try
            ' Any exception is swallowed, so this
            ' method never throws to its caller.
            If NeedleMain.Debug.DeveloperFile.IsDevelopmentMode Then
                MessageText.Append(Message)
                If OtherText.Length <> 0 Then
                    MessageText.Append(ControlChars.NewLine)
                    MessageText.Append(NeedleMain.String.TagText(OtherText))
                End If

                ' The time is written as hours:minutes:seconds:milliseconds, followed by the
                ' location of the method that called Diagnostic.
                Trace.WriteLine(MessageText.ToString _
                + ControlChars.NewLine + "    at time    " + Now.ToString("hh:mm:ss:fff") _
                + "    at procedure    " + NeedleMain.CallStack.GetDebugMessageLocation(1))

                ' Any failure to reach the automation object is absorbed by the catch below.
                EnsureDteIsSet()

            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same as the overload above, but the message, time and location share one line.
    ''' </summary>
    Public Sub Diagnostic(ByVal Message As String)

        Try
            If NeedleMain.Debug.DeveloperFile.IsDevelopmentMode Then
                Trace.WriteLine(Message _
                + "    at time    " + Now.ToString("hh:mm:ss:fff") _
                + "    at procedure    " + NeedleMain.CallStack.GetDebugMessageLocation(1))

                EnsureDteIsSet()

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fetches the automation object at most once and keeps it; it does nothing outside development
    ''' mode. GetActiveObject throws when no such object is registered.
    ''' </summary>
    Private Sub EnsureDteIsSet()
        If Not (NeedleMain.Debug.DeveloperFile.IsDevelopmentMode) Then Exit Sub
        If Not (Me.DTE Is Nothing) Then Exit Sub

        Me.DTE = Marshal.GetActiveObject("VisualStudio.DTE")

    End Sub

    Public Function Test() As String

        Dim Connection As ADODB.Connection = NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionGetObject

        ' @@SPID is the server's id for this connection's session.
        Dim rs As ADODB.Recordset = Connection.Execute("Select @@SPID")
        Dim Spid As String

        If rs Is Nothing Then
            Console.WriteLine("Nothing")
        Else
            Spid = rs.Fields(0).Value
            Console.WriteLine(Spid)
        End If

        ' Called on both paths, including when no recordset came back.
        NeedleMain.oAgora.Fenteno.RecordSetWrapup(rs)

        Me.EnsureDteIsSet()

        Return ""

    End Function
    ''' <summary>
    ''' Returns the session id as text, or an empty string when the query returned no recordset.
    ''' </summary>
    Public Function ConnectionSpidGet() As String

        Dim Connection As ADODB.Connection = NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionGetObject

        Dim Spid As String = ""
        Dim rs As ADODB.Recordset = Connection.Execute("SELECT @@SPID")

        If rs Is Nothing Then
            Console.WriteLine("Nothing")
        Else
            Spid = rs.Fields(0).Value
        End If

        NeedleMain.oAgora.Fenteno.RecordSetWrapup(rs)

        Return Spid

    End Function
End Class

Public Class FormsControlFunctions

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Checks each child before descending into it, so within a branch the shallowest match wins;
    ''' StartNode itself is never tested. For example, "Parts\Bolts" matches a node whose FullPath
    ''' is "Root\Parts\Bolts".
    ''' </summary>
    Public Function FindNode(ByVal StartNode As TreeNode, ByVal Path As String) As TreeNode
        Dim Result As TreeNode

        For Each ChildNode As TreeNode In StartNode.Nodes
            If ChildNode.FullPath.EndsWith(Path) Then Return ChildNode

            Result = FindNode(ChildNode, Path)
            If Result IsNot Nothing Then Return Result
        Next

        Return Nothing

    End Function

End Class

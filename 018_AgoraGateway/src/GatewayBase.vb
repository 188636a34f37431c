' Provides helpers that wrap text in delimiters and that name a calling method for debug output.
Imports System.Text
Imports System.Reflection

Module GatewayBase
        Public Function TagText(ByVal Text As String, Optional ByVal Prefix As String = "<", Optional ByVal Suffix As String = ">") As String
            Dim s As New StringBuilder
            s.Append(Prefix)
            s.Append(Text)
            s.Append(Suffix)
            Return s.ToString
        End Function

    ''' <summary>
    ''' Wraps each element on its own and puts a newline between the results, so {"a","b"} gives
    ''' "&lt;a&gt;", a newline, then "&lt;b&gt;"; an empty array gives an empty string.
    ''' </summary>
    Public Function TagText(ByVal Text() As String, Optional ByVal Prefix As String = "<", Optional ByVal Suffix As String = ">") As String
        Dim s As New StringBuilder
        Dim i As Integer
        For i = 0 To Text.Length - 1
            If i <> 0 Then s.Append(vbNewLine)
            s.Append(TagText(Text(i), Prefix, Suffix))
        Next
        Return s.ToString
    End Function
    Public Function GetDebugMessageLocation(ByVal stackOffset As Integer) As String
            ' The extra frame skips this method itself, so stackOffset 0 names the direct caller.
            ' The result joins assembly name, type and method with dots, or is empty when no frame
            ' exists at that depth.
            Dim st As New Diagnostics.StackTrace(stackOffset + 1, False)
            Dim sf As Diagnostics.StackFrame = st.GetFrame(0)
            If sf Is Nothing Then Return ""
            Dim mb As MethodBase = sf.GetMethod
            Return Reflection.AssemblyName.GetAssemblyName(mb.ReflectedType.Assembly.Location).Name & "." & mb.ReflectedType.Name & "." & mb.Name
        End Function

End Module

' Module-level state shared across the program: two strings and one csAgora instance.
Imports Agora.Gateway
Imports System.Reflection

Namespace Sample2
Module mdSample
    Public SessionID As String
    Public BusinessUnit As String

    ''' <summary>
    ''' Created once, before the module is first used; all callers share it.
    ''' </summary>
    Public oAgora As New csAgora
End Module
End Namespace

''' <summary>
''' Supplies the fixed details the console uses to register this module: an internal name, the
''' assembly path, the type to create, a display-name key, and an icon path. The tokens between
''' percent signs are returned as they are and are not expanded here. The display name is an "@"
''' key, like the keys passed to Translate elsewhere.
''' </summary>
Public Class VisionConsoleSetupFileDetail
    Implements Agora.Console.IVisionConsoleSetupFileDetail

    Public ReadOnly Property NameInternal() As String Implements Agora.Console.IVisionConsoleSetupFileDetail.NameInternal
        Get
            Return "SYTAREL"
        End Get
    End Property
    Public ReadOnly Property AssemblyFile() As String Implements Agora.Console.IVisionConsoleSetupFileDetail.AssemblyFile
        Get
            Return "%LsAgSytarelDLLFolder%\Agora.SYTAREL.dll"
        End Get
    End Property
    Public ReadOnly Property TypeName() As String Implements Agora.Console.IVisionConsoleSetupFileDetail.TypeName
        Get
            Return "Agora.SYTAREL.VbmApplication"
        End Get
    End Property

    Public ReadOnly Property ConsoleTreeDisplayName() As String Implements Agora.Console.IVisionConsoleSetupFileDetail.ConsoleTreeDisplayName
        Get
            Return "@BGT_MAINTITLE"
        End Get
    End Property
    Public ReadOnly Property ConsoleTreeIconFile() As String Implements Agora.Console.IVisionConsoleSetupFileDetail.ConsoleTreeIconFile
        Get
            Return "%LsAgSytarelIconFolder%\Budget Management.ico"
        End Get
    End Property

End Class

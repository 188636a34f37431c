''' <summary>
''' Exposes read-only strings for an assembly, type, internal name, tree display name and icon file.
''' </summary>
Public Interface IVisionConsoleSetupFileDetail
  ReadOnly Property NameInternal() As String
  ReadOnly Property AssemblyFile() As String
  ReadOnly Property TypeName() As String

  ReadOnly Property ConsoleTreeDisplayName() As String
  ReadOnly Property ConsoleTreeIconFile() As String
End Interface

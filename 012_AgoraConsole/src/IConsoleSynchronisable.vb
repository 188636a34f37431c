''' <summary>
''' Declares one parameterless UpdateConsole call, which ConsoleTreeItem leaves abstract for derived
''' items.
''' </summary>
Public Interface IConsoleSynchronisable
  Sub UpdateConsole()
End Interface

''' <summary>
''' Declares a single Execute callback that receives one ConsoleTreeItem to act on.
''' </summary>
Public Interface IConsoleTreeItemEnumeratorUpdater

  Sub Execute(ByVal cti As ConsoleTreeItem)

End Interface

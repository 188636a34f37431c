''' <summary>
''' Declares a two-value command scope and a parameterless command-execution contract.
''' </summary>
Public Enum CommandScope
  Panel
  MenuSystem
End Enum

Public Interface ICommandable
  Sub ExecuteCommand()
End Interface

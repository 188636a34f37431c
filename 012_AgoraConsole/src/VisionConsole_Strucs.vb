Public Structure AutomationApplication
  'v11.03 Structure to capture the structures of the automation tool.
  Dim Version As Integer
  Dim ApplicationName As String
End Structure

''' <summary>
''' Pairs an application with its detail strings and a task list of string rows.
''' </summary>
Public Structure AutomationTaskFileForApplications

  Dim Application As AutomationApplication
  Dim ApplicationDetail As List(Of String)
  Dim TaskList As List(Of List(Of String))

End Structure

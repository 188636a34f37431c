' Bundles an automation application with its detail record and its list of tasks.
Option Explicit On
Option Strict On
Public Structure VbmAutomationTaskList

	Public Application As Agora.Console.AutomationApplication
	Public ApplicationDetail As VbmAutomationApplicationDetail
	Public TaskList As System.Collections.Generic.List(Of VbmAutomationTask)

End Structure

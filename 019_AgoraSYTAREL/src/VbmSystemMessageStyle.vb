' System activity states: None at 0, then five in-progress kinds at 1 to 5.
Option Explicit On
Option Strict On
Public Enum VbmSystemMessageStyle

	None = 0

	BackupInProgress = 1
	RestoreInProgress = 2
	ReceiveInProgress = 3
	SchemaUpdateInProgress = 4
	BudgetRestructureInProgress = 5

End Enum

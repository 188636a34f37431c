Option Explicit On
Option Strict On
Public Enum VbmBudgetFileProcessingStatus

	IsInvalid = 0   'required step 0, do not change

	''' <summary>
	''' NotReady = 1 through Transferred = 5.
	''' </summary>
	NotReady
	Ready
	Failed
	Validated
	Transferred

End Enum

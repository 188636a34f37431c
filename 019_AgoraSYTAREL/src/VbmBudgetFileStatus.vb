Option Explicit On
Option Strict On
Public Enum VbmBudgetFileStatus

	IsInvalid = 0   'required step 0, do not change

	IsIncomplete        '1
	IsComplete          '2
	IsApproved          '3

	'count of status that system knows about, must always be final item of list
	CountSystemStatusType = 3     '1, 2, 3

End Enum

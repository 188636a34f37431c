' Parent kinds for a group: Budget is 0 and Group is 1.
Option Explicit On
Option Strict On
Public Enum VbmBudgetGroupParentType

	Budget
	Group

End Enum

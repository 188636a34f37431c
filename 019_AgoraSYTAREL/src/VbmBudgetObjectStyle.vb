' Budget object kinds numbered 0 to 5, with 0 meaning invalid.
Option Explicit On
Option Strict On
Public Enum VbmBudgetObjectStyle

	Invalid = 0
	Budget = 1
	Group = 2
	Workbook = 3
	User = 4
	StoredFile = 5

End Enum

Option Explicit On
Option Strict On
Public Enum VbmBudgetFileType

	IsInvalid = 0   'required step 0, do not change
	''' <summary>
	''' IsInvalid is the value of an unset file type.
	''' </summary>
	Workbook = 1
	StoredFile = 2

End Enum

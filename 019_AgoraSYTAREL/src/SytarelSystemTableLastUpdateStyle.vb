' Table kinds numbered from IsInvalid at 0, then Budget at 1 through Template at 18; inserting a
' member renumbers every later one.
Option Explicit On
Option Strict On

Public Enum SytarelSystemTableLastUpdateStyle

	IsInvalid = 0   'required step 0, do not change

	Budget
	BudgetFile
	BudgetGroup
	BudgetSetupFile
	BudgetTable
	BudgetUser
	BudgetWorkbook
	BudgetWorksheet
	Contact
	Profile
	ProfileExtend
	Status
	System
	User
	Notes
	UserDefinedField
	StoredFile
	Template

End Enum

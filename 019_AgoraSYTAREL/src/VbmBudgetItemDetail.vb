' Pairs a guid string with a name.
Option Explicit On
Option Strict On
Public Structure VbmBudgetItemDetail

	Public Guid As String
	Public Name As String

End Structure

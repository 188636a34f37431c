' Three text alignment choices numbered 1 to 3; no member has value 0.
Option Explicit On
Option Strict On

Public Enum BudgetReportTextJustification

	Left = 1
	Centered = 2
	Right = 3

End Enum

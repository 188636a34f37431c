' Kinds of report document line, numbered 0 to 5, with Invalid at 0.
Option Explicit On
Option Strict On

Public Enum BudgetReportDocumentLineStyle

	Invalid = 0
	Text = 1
	Text2Column = 2
	GraphicHorizontalLine = 3
	TextEmptyLine = 4
	PageBreak = 5

End Enum

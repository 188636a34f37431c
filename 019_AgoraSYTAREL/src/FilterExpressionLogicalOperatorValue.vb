' Logical connectives for filters: And is 0 and Or is 1.
Option Explicit On
Option Strict On
Public Enum FilterExpressionLogicalOperatorValue

	[And]
	[Or]

End Enum

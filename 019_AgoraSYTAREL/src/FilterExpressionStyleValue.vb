' Two filter expression kinds: Filter is 0 and Logical is 1.
Option Explicit On
Option Strict On
Public Enum FilterExpressionStyleValue

	Filter
	Logical

End Enum

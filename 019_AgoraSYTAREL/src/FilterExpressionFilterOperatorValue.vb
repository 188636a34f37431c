' Nine filter comparison operators, implicitly numbered 0 to 8 starting from Equals.
Option Explicit On
Option Strict On
Public Enum FilterExpressionFilterOperatorValue

	[Equals]

	NotEqualTo

	GreaterThan
	LessThan
	Contains

	GreaterThanOrEqual
	LessThanOrEqual
	[Like]
	OnDate

End Enum

' Three filter data types, String, Boolean and DateTime, numbered 0 to 2.
Option Explicit On
Option Strict On
Public Enum FilterExpressionFilterStyleDataType

	[String]
	[Boolean]
	[DateTime]

End Enum

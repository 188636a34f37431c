' Field value kinds: Invalid 0, String 1, Numeric 2, DateTime 3.
Option Explicit On
Option Strict On
Public Enum VbmUdfStyle
	Invalid = 0

	[String] = 1
	Numeric = 2
	DateTime = 3
End Enum

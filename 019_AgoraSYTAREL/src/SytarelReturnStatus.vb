' Outcome codes: Failed 0, Succeeded 1, CriticalError 2, Cancelled 4; no member has value 3.
Option Explicit On
Option Strict On

Public Enum SytarelReturnStatus

	Failed
	Succeeded
	CriticalError
	Cancelled = 4

End Enum

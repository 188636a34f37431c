' Schema check outcomes: only 1 means success, while 0 and 2 are both failures.
Option Explicit On
Option Strict On
Public Enum VbmSchemaVersionCheckResult

	FailedWithContinueAttempt = 0
	Succeeded = 1
	FailedAndUnableToContinue = 2

End Enum

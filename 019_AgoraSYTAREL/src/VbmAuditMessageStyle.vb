' Audit message kinds numbered from IsInvalid at 0 to ReminderSent at 8.
Option Explicit On
Option Strict On
Public Enum VbmAuditMessageStyle

	IsInvalid = 0
	Created
	Deleted
	Changed
	Added
	Transferred
	Dispatched
	Received
	ReminderSent

End Enum

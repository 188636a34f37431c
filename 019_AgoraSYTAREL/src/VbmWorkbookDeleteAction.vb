' Workbook delete choice: 0 deletes ledger data and 1 preserves it.
Option Explicit On
Option Strict On
Public Enum VbmWorkbookDeleteAction

	DeleteLedgerData = 0
	PreserveLedgerData = 1

End Enum

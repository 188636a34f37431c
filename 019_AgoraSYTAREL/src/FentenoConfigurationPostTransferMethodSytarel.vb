' Post-transfer choices: None is 0, and three balancing variants take 1 to 3.
Option Explicit On
Option Strict On
Public Enum FentenoConfigurationPostTransferMethodSytarel

	None = 0

	BalanceByWorksheet = 1
	BalanceByLedger = 2
	BalanceByWorksheetConsolidated = 3

End Enum

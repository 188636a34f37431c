Option Explicit On
Option Strict On
''' <summary>
''' What happens to the ledger balances after a transfer (FentenoConfigurationPostTransferMethod
''' Value): nothing, the old or the new balance rolled over, or left to Fenteno.
''' </summary>
Public Enum FentenoConfigurationPostTransferMethodValue

	None = 0
	RollOverOldBalance = 1
	RollOverNewBalance = 2
	MetByFenteno = 3

End Enum

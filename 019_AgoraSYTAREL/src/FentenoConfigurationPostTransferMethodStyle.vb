Option Explicit On
Option Strict On
Public Enum FentenoConfigurationPostTransferMethodStyle

	''' <summary>
	''' SytarelControlled is 0 and is what an unset value holds.
	''' </summary>
	SytarelControlled = 0
	FentenoControlled = 1

End Enum

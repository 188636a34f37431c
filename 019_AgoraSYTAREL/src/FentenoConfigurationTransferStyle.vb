' Two transfer styles numbered 1 and 2; no member has value 0.
Option Explicit On
Option Strict On
Public Enum FentenoConfigurationTransferStyle

	DirectlyFromDataSend = 1
	SytarelExtensionModule = 2

End Enum

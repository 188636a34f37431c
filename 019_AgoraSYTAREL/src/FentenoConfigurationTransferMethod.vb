' A single transfer method value, IsVisionXlDataSend, numbered 0.
Option Explicit On
Option Strict On
Public Enum FentenoConfigurationTransferMethod

	IsVisionXlDataSend = 0

End Enum

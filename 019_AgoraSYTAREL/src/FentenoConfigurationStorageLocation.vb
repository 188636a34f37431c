' A single storage location value, InConnectionDatabase, numbered 1.
Option Explicit On
Option Strict On
Public Enum FentenoConfigurationStorageLocation

	[InConnectionDatabase] = 1

End Enum

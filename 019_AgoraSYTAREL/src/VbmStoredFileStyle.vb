' Stored file kinds: Invalid 0, Ice 1, Doc 2.
Option Explicit On
Option Strict On
Public Enum VbmStoredFileStyle

	Invalid = 0
	Ice = 1
	Doc = 2

End Enum

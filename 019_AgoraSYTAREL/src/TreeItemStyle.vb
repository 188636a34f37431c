' Tree item kinds numbered 0 to 5, with 0 meaning invalid.
Option Explicit On
Option Strict On
Public Enum TreeItemStyle

	Invalid = 0

	Connection = 1
	Budget = 2
	Group = 3
	Workbook = 4
	StoredFile = 5

End Enum

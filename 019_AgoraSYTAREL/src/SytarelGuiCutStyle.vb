' Cut operation kinds numbered 0 to 3, with 0 meaning invalid.
Option Explicit On
Option Strict On

Public Enum SytarelGuiCutStyle

	IsInvalid = 0
	IsMoveOrReorder = 1
	IsCopyStructure = 2
	IsCopyStructureAndWorkbooks = 3

End Enum

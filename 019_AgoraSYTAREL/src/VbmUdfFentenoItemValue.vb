' Holds one value string and three associated data strings.
Option Explicit On
Option Strict On
Public Structure VbmUdfFentenoItemValue

	Public Value As String

	Public FentenoData1 As String
	Public FentenoData2 As String
	Public FentenoData3 As String

End Structure

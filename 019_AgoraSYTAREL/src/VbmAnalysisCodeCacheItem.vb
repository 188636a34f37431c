' Pairs a profile guid and a field guid with a cached list of result strings.
Option Explicit On
Option Strict On
Public Structure VbmAnalysisCodeCacheItem

	Public ProfileGuid As String
	Public UdfGuid As String
	Public Result As List(Of String)

End Structure

' Holds an integer version and language, plus a user name and password.
Option Explicit On
Option Strict On
Public Structure VbmAutomationApplicationDetail

	Public Version As Integer
	Public UserName As String
	Public Password As String
	Public Language As Integer

End Structure

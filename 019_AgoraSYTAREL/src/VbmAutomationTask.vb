' One task: a name, a connection code, and the guid and kind of its target object.
Option Explicit On
Option Strict On
Public Structure VbmAutomationTask

	Public Name As String
	Public ConnectionCode As String

	Public ObjectGuid As String
	Public ObjectType As VbmBudgetObjectStyle

End Structure

' Twenty-two form choices, implicitly numbered 0 to 21 from Backup to GridView, so inserting a
' member shifts every later value.
Option Explicit On
Option Strict On
Public Enum FormControllerShowStyle

	Backup
	BudgetGroupManager
	BudgetManager
	ContactManager
	DispatchToFileSystem
	DispatchViaEmail
	FilterBasicManager
	BudgetSecurityManager
	UserSecurityManager
	ProfileManager
	ReceiveFromFileSystem
	Restore
	TransferManager
	ValidationManager
	WorkbookManager
	WorkbookUtilityManager
	StatusCodeManager
	Reminders
	WorkbookTemplates
	UserDefinedFieldManager
	StoredFile
	GridView

End Enum

Option Explicit On
Option Strict On
''' <summary>
''' Each block counts up from its explicit start. Examples: DispatchPath = 4, DateDue = 5,
''' ProfileSuperfieldName3 = 1004, ProfileFentenoValue5 = 1024, ContactFacsimile = 2005,
''' BudgetIsAudit = 3002, FileProcessingStatus = 5007. A block may gain members only up to the start
''' of the next one; for example the profile names block stops at 1019 because 1020 starts the
''' fenteno values.
''' </summary>
Public Enum FilterExpressionFilterStyleValue

	'budget group or budget field names
	[Name] = 1

	'budget group or budget type (iadjustment, iMerge, etc.)
	[Type]

	'budget group or workbook field names
	[DataSendFileName]
	[DispatchPath]

	'budget group or workbook due date
	[DateDue]

	'profile field names
	[ProfileName] = 1001
	[ProfileSuperfieldName1]
	[ProfileSuperfieldName2]
	[ProfileSuperfieldName3]

	'profile field fenteno data values
	[ProfileFentenoValue1] = 1020
	[ProfileFentenoValue2]
	[ProfileFentenoValue3]
	[ProfileFentenoValue4]
	[ProfileFentenoValue5]

	'contact field names
	[ContactName] = 2001
	[ContactEmail]
	[ContactDescription]
	[ContactTelephone]
	[ContactFacsimile]

	'budget drop down fields
	[BudgetVersion] = 3001
	[BudgetIsAudit]

	''''''''''''''''''''''''''''''''''''''''''''''''''''
	'budget group drop down fields
	''''''''''''''''''''''''''''''''''''''''''''''''''''
	[GroupIsAdjustment] = 4001

	''''''''''''''''''''''''''''''''''''''''''''''''''''
	'workbook drop down fields
	''''''''''''''''''''''''''''''''''''''''''''''''''''
	[FileStatus] = 5001
	[FileComments]
	[FileDateDispatched]
	[FileDateReceived]
	[FileDateValidated]
	[FileDateTransferred]
	[FileProcessingStatus]

	[WorksheetTransferFileName] = 6001

	''''''''''''''''''''''''''''''''''''''''''''''''''''
	'user drop down fields
	''''''''''''''''''''''''''''''''''''''''''''''''''''
	[SecurityUserName] = 9001

	''''''''''''''''''''''''''''''''''''''''''''''''''''
	'budget group or budget user-defined fields
	''''''''''''''''''''''''''''''''''''''''''''''''''''
	[UserDefinedField] = 10001

End Enum

' Holds four field names: header, last, workbook id and worksheet id.
Option Explicit On
Option Strict On
Public Structure SytarelExtensionModuleDataSendMandatoryData

	Public HeaderFieldName As String
	Public LastFieldName As String
	Public WorkbookIdFieldName As String
	Public WorksheetIdFieldName As String

End Structure

''' <summary>
''' Gathers one handler object per database table behind a single object, so callers reach every
''' table through one reference that shares one connection index. The constructor only passes the
''' connection index to the base class. No table handler exists until InitialiseTableHandlers runs,
''' so before that call every property returns Nothing. InitialiseTableHandlers builds each handler
''' from the same ConnectionIndex, and the read-only properties then hand out those stored
''' instances. Calling it a second time replaces all handlers with new objects, and references taken
''' earlier keep pointing at the old ones.
''' </summary>
Public Class DatabaseHandlerEnvironmentTableHandler
	Inherits DatabaseHandlerBase


	''' <summary>
	''' Each field below holds one table handler. Nothing assigns these fields except
	''' InitialiseTableHandlers, and the properties only read them.
	''' </summary>
	Private _TableHandlerSystem As DatabaseHandlerSystem
	Private _TableHandlerProfile As DatabaseHandlerProfile

	''' <summary>
	''' The budget-related handlers are declared in a different order from the one in which they are
	''' created. No handler reads another during creation, so either order gives the same result.
	''' </summary>
	Private _TableHandlerBudget As DatabaseHandlerBudget
	Private _TableHandlerBudgetGroup As DatabaseHandlerBudgetGroup
	Private _TableHandlerBudgetFile As DatabaseHandlerBudgetFile
	Private _TableHandlerBudgetWorkbook As DatabaseHandlerBudgetWorkbook
	Private _TableHandlerStatus As DatabaseHandlerStatus
	Private _TableHandlerBudgetSetupFile As DatabaseHandlerBudgetSetupFile
	Private _TableHandlerBudgetFileWorkbookFileHelper As DatabaseHandlerBudgetFileHelperWorkbook
	Private _TableHandlerBudgetWorksheet As DatabaseHandlerBudgetWorksheet
	Private _TableHandlerContact As DatabaseHandlerContact
	Private _TableHandlerUser As DatabaseHandlerUser
	Private _TableHandlerBudgetUser As DatabaseHandlerBudgetUser
	Private _TableHandlerBudgetTable As DatabaseHandlerBudgetTable
	Private _TableHandlerProfileExtend As DatabaseHandlerProfileExtend
	Private _TableHandlerAuditing As DatabaseHandlerAudit
	Private _TableHandlerSystemMessage As DatabaseHandlerSystemMessage
	Private _TableHandlerWorkbookTransferValues As DatabaseHandlerBudgetWorkbookTransferValues
	Private _TableHandlerNotes As DatabaseHandlerNotes
	Private _TableHandlerWorkbookTemplates As DatabaseHandlerWorkbookTemplate
	Private _TableHandlerUserDefinedFields As DatabaseHandlerUserDefinedField
	Private _TableHandlerUserDefinedFieldsBudgetItemValue As DatabaseHandlerUserDefinedFieldBudgetItemValue
	Private _TableHandlerUserDefinedFieldsBudgetItemMap As DatabaseHandlerUserDefinedFieldBudgetItemMap
	Private _TableHandlerUserDefinedFieldValues As DatabaseHandlerUserDefinedFieldValue
	Private _TableHandlerUserDefinedFieldFentenoItemMap As DatabaseHandlerUserDefinedFieldFentenoItemMap
	Private _TableHandlerStoredFile As DatabaseHandlerStoredFile
	Private _TableHandlerBudgetFileStoredFile As DatabaseHandlerBudgetFileHelperStoredFile

	''' <summary>
	''' Passes the index on together with an empty string as the second base argument. No table
	''' handler is created here, so a caller must run InitialiseTableHandlers before using any
	''' property, or it gets Nothing.
	''' </summary>
	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New(ConnectionIndex, "")
	End Sub

	''' <summary>
	''' Every handler is built from the ConnectionIndex value read at the moment of this call, so
	''' all of them share one connection. None of these assignments depends on another, so they can
	''' be reordered, but a handler type added later needs its line here or its property stays
	''' Nothing.
	''' </summary>
	Public Sub InitialiseTableHandlers()
		_TableHandlerSystem = New DatabaseHandlerSystem(ConnectionIndex)
		_TableHandlerProfile = New DatabaseHandlerProfile(ConnectionIndex)

		_TableHandlerBudget = New DatabaseHandlerBudget(ConnectionIndex)
		_TableHandlerBudgetGroup = New DatabaseHandlerBudgetGroup(ConnectionIndex)
		_TableHandlerBudgetFile = New DatabaseHandlerBudgetFile(ConnectionIndex)
		' The worksheet handler is created before the workbook handler. This does not matter,
		' because neither constructor is given the other.
		_TableHandlerBudgetWorksheet = New DatabaseHandlerBudgetWorksheet(ConnectionIndex)
		_TableHandlerBudgetWorkbook = New DatabaseHandlerBudgetWorkbook(ConnectionIndex)
		_TableHandlerStatus = New DatabaseHandlerStatus(ConnectionIndex)
		_TableHandlerBudgetSetupFile = New DatabaseHandlerBudgetSetupFile(ConnectionIndex)
		_TableHandlerBudgetFileWorkbookFileHelper = New DatabaseHandlerBudgetFileHelperWorkbook(ConnectionIndex)

		_TableHandlerContact = New DatabaseHandlerContact(ConnectionIndex)
		_TableHandlerUser = New DatabaseHandlerUser(ConnectionIndex)
		_TableHandlerBudgetUser = New DatabaseHandlerBudgetUser(ConnectionIndex)
		_TableHandlerBudgetTable = New DatabaseHandlerBudgetTable(ConnectionIndex)
		_TableHandlerProfileExtend = New DatabaseHandlerProfileExtend(ConnectionIndex)
		_TableHandlerAuditing = New DatabaseHandlerAudit(ConnectionIndex)
		_TableHandlerSystemMessage = New DatabaseHandlerSystemMessage(ConnectionIndex)
		_TableHandlerWorkbookTransferValues = New DatabaseHandlerBudgetWorkbookTransferValues(ConnectionIndex)
		_TableHandlerNotes = New DatabaseHandlerNotes(ConnectionIndex)
		_TableHandlerWorkbookTemplates = New DatabaseHandlerWorkbookTemplate(ConnectionIndex)

		' The user-defined-field handlers are created together, but each gets its own instance
		' with the same connection index.
		_TableHandlerUserDefinedFields = New DatabaseHandlerUserDefinedField(ConnectionIndex)
		_TableHandlerUserDefinedFieldsBudgetItemValue = New DatabaseHandlerUserDefinedFieldBudgetItemValue(ConnectionIndex)
		_TableHandlerUserDefinedFieldsBudgetItemMap = New DatabaseHandlerUserDefinedFieldBudgetItemMap(ConnectionIndex)
		_TableHandlerUserDefinedFieldValues = New DatabaseHandlerUserDefinedFieldValue(ConnectionIndex)
		_TableHandlerUserDefinedFieldFentenoItemMap = New DatabaseHandlerUserDefinedFieldFentenoItemMap(ConnectionIndex)
		_TableHandlerStoredFile = New DatabaseHandlerStoredFile(ConnectionIndex)
		_TableHandlerBudgetFileStoredFile = New DatabaseHandlerBudgetFileHelperStoredFile(ConnectionIndex)
	End Sub


	''' <summary>
	''' Each property returns the stored instance rather than building a new one. Any state kept
	''' inside a handler is therefore shared by every caller until InitialiseTableHandlers replaces
	''' it.
	''' </summary>
	Public ReadOnly Property System() As DatabaseHandlerSystem
		Get
			Return _TableHandlerSystem
		End Get
	End Property

	Public ReadOnly Property Profile() As DatabaseHandlerProfile
		Get
			Return _TableHandlerProfile
		End Get
	End Property

	Public ReadOnly Property Budget() As DatabaseHandlerBudget
		Get
			Return _TableHandlerBudget
		End Get
	End Property


	Public ReadOnly Property BudgetGroup() As DatabaseHandlerBudgetGroup
		Get
			Return _TableHandlerBudgetGroup
		End Get
	End Property

	Public ReadOnly Property BudgetFile() As DatabaseHandlerBudgetFile
		Get
			Return _TableHandlerBudgetFile
		End Get
	End Property


	Public ReadOnly Property BudgetWorkbook() As DatabaseHandlerBudgetWorkbook
		Get
			Return _TableHandlerBudgetWorkbook
		End Get
	End Property


	''' <summary>
	''' The public name FileStatus differs from the field _TableHandlerStatus and from the type
	''' DatabaseHandlerStatus. Search by the type when tracing its callers.
	''' </summary>
	Public ReadOnly Property FileStatus() As DatabaseHandlerStatus
		Get
			Return _TableHandlerStatus
		End Get
	End Property

	Public ReadOnly Property BudgetSetupFile() As DatabaseHandlerBudgetSetupFile
		Get
			Return _TableHandlerBudgetSetupFile
		End Get
	End Property

	''' <summary>
	''' Exposes the workbook helper handler stored in _TableHandlerBudgetFileWorkbookFileHelper
	''' under a shorter public name.
	''' </summary>
	Public ReadOnly Property BudgetFileWorkbookFile() As DatabaseHandlerBudgetFileHelperWorkbook
		Get
			Return _TableHandlerBudgetFileWorkbookFileHelper
		End Get
	End Property

	Public ReadOnly Property BudgetWorksheet() As DatabaseHandlerBudgetWorksheet
		Get
			Return _TableHandlerBudgetWorksheet
		End Get
	End Property

	Public ReadOnly Property Contact() As DatabaseHandlerContact
		Get
			Return _TableHandlerContact
		End Get
	End Property

	Public ReadOnly Property User() As DatabaseHandlerUser
		Get
			Return _TableHandlerUser
		End Get
	End Property


	Public ReadOnly Property BudgetUser() As DatabaseHandlerBudgetUser
		Get
			Return _TableHandlerBudgetUser
		End Get
	End Property

	Public ReadOnly Property BudgetTable() As DatabaseHandlerBudgetTable
		Get
			Return _TableHandlerBudgetTable
		End Get
	End Property

	Public ReadOnly Property ProfileExtend() As DatabaseHandlerProfileExtend
		Get
			Return _TableHandlerProfileExtend
		End Get
	End Property

	''' <summary>
	''' The public name Auditing returns the DatabaseHandlerAudit instance.
	''' </summary>
	Public ReadOnly Property Auditing() As DatabaseHandlerAudit
		Get
			Return _TableHandlerAuditing
		End Get
	End Property

	Public ReadOnly Property SystemMessage() As DatabaseHandlerSystemMessage
		Get
			Return _TableHandlerSystemMessage
		End Get
	End Property

	Public ReadOnly Property WorkbookTransferValues() As DatabaseHandlerBudgetWorkbookTransferValues
		Get
			Return _TableHandlerWorkbookTransferValues
		End Get
	End Property
	Public ReadOnly Property Notes() As DatabaseHandlerNotes
		Get
			Return _TableHandlerNotes
		End Get
	End Property

	''' <summary>
	''' Templates returns the workbook template handler, stored in the plural-named field
	''' _TableHandlerWorkbookTemplates.
	''' </summary>
	Public ReadOnly Property Templates() As DatabaseHandlerWorkbookTemplate
		Get
			Return _TableHandlerWorkbookTemplates
		End Get
	End Property

	Public ReadOnly Property UserDefinedFields() As DatabaseHandlerUserDefinedField
		Get
			Return _TableHandlerUserDefinedFields
		End Get
	End Property
	Public ReadOnly Property UserDefinedFieldsBudgetItemValue() As DatabaseHandlerUserDefinedFieldBudgetItemValue
		Get
			Return _TableHandlerUserDefinedFieldsBudgetItemValue
		End Get
	End Property
	Public ReadOnly Property UserDefinedFieldsBudgetItemMap() As DatabaseHandlerUserDefinedFieldBudgetItemMap
		Get
			Return _TableHandlerUserDefinedFieldsBudgetItemMap
		End Get
	End Property
	''' <summary>
	''' The property is named UserDefinedFieldsValues while its field is
	''' _TableHandlerUserDefinedFieldValues. Both refer to the one
	''' DatabaseHandlerUserDefinedFieldValue instance.
	''' </summary>
	Public ReadOnly Property UserDefinedFieldsValues() As DatabaseHandlerUserDefinedFieldValue
		Get
			Return _TableHandlerUserDefinedFieldValues
		End Get
	End Property
	''' <summary>
	''' Returns the handler stored in _TableHandlerUserDefinedFieldFentenoItemMap, under the name as
	''' written.
	''' </summary>
	Public ReadOnly Property UserDefinedFieldsFentenoItemMap() As DatabaseHandlerUserDefinedFieldFentenoItemMap
		Get
			Return _TableHandlerUserDefinedFieldFentenoItemMap
		End Get
	End Property

	Public ReadOnly Property StoredFile() As DatabaseHandlerStoredFile
		Get
			Return _TableHandlerStoredFile
		End Get
	End Property

	''' <summary>
	''' Returns the stored-file helper for budget files. Like every other property here, it is
	''' Nothing until InitialiseTableHandlers has run.
	''' </summary>
	Public ReadOnly Property BudgetFileStoredFile() As DatabaseHandlerBudgetFileHelperStoredFile
		Get
			Return _TableHandlerBudgetFileStoredFile
		End Get
	End Property

End Class

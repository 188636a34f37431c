Imports System.Drawing
Imports System.Windows.Forms


''' <summary>
'''' This class contains common UI functions and constants
''' </summary>
''' <remarks></remarks>
Public module CommonUIBase
	
	Private _agora as Gateway.csAgora
	Private _isInitialised as Boolean
	Private _referenceProvider as CommonUIReferenceProvider

	Private sub CheckInitialised
		If Not _isInitialised Then
			throw new Exception("Not initialised")	
		End If
	End sub
	
	''' <summary>
	''' Every member that calls CheckInitialised fails until this has run. Calling it again
	''' replaces the gateway for all callers, since the module holds one shared copy.
	''' </summary>
	Public Sub Initialise (ByRef agora As Gateway.csAgora)
       	_agora = agora
       	_isInitialised = true	
	End Sub
	
       Public ReadOnly Property oAgora() As Gateway.csAgora
           Get
           	CheckInitialised()
               Return _agora
           End Get
       End Property

	''' <summary>
       ''' Allows other applications to supply DTOs for reuse by Common UI
       ''' </summary>
       ''' <value></value>
       ''' <remarks></remarks>
       Public Property ReferenceProvider() As CommonUIReferenceProvider
       	Get
       		CheckInitialised()
       		Return _ReferenceProvider
       	End Get
       	Set
       		' Setting also requires Initialise first, so a provider cannot be registered
       		' before the gateway.
       		CheckInitialised()
       		_ReferenceProvider = Value
       	End Set
       End Property		
       
       ''' <summary>
	''' Check the csDtoQueryFeedbackList if it contains Feedback then display it
	''' </summary>
	''' <param name="Feedback"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CheckFeedback(ByVal feedback As Engine.csDtoQueryFeedBackList, ByVal isShowMessage As Boolean) As Boolean
		Dim i As Integer

		' When feedback or its Item array is Nothing, the function ends without a Return and
		' so yields False. A non-Nothing Item array counts as feedback even when it is empty,
		' giving True with no message shown.
		If Not feedback Is Nothing Then
			If Not feedback.Item Is Nothing Then
				' With isShowMessage False the caller only learns that feedback exists.
				' Nothing is displayed and the gateway is not read, so this path works before
				' Initialise.
				If Not isShowMessage Then
					Return True
				End If

				For i = 0 To feedback.Item.Length - 1
					' Reading oAgora here throws if Initialise has not been called.
					MsgBox(feedback.Item(i).UserMessage, MsgBoxStyle.Critical, oAgora.Culture.TransMes("@DRE_T_ERRDESC"))
				Next

				Return True
			End If
		End If
	End Function
   	
   	''' <summary>
	''' Check the csDtoQueryFeedbackList if it contains Feedback then display it
	''' Note that this overloaded fucntion will always display all feedback
	''' </summary>
	''' <param name="Feedback"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CheckFeedback(ByVal feedback As Engine.csDtoQueryFeedBackList) As Boolean
		Return CheckFeedback(feedback, True)
	End Function

	''' <summary>
	'''' Returns the translated text for the given language key
	''' </summary>
	''' <param name="languageKey"></param>
	''' <param name="otherText">Allows tokens in language text to be replaced by supplied paramters</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Translate(ByVal languageKey As String, ByVal ParamArray otherText() As String) As String
		' This check sits outside the Try, so an uninitialised module throws instead of
		' quietly returning the key.
		CheckInitialised
		Try
			' Only up to five replacement tokens are passed on. With six or more no case
			' matches and the untranslated key is returned.
			Select Case otherText.Length
				Case 0
					Return oAgora.Culture.TransMes(languageKey)
				Case 1
					Return oAgora.Culture.TransMes(languageKey, otherText(0))
				Case 2
					Return oAgora.Culture.TransMes(languageKey, otherText(0), otherText(1))
				Case 3
					Return oAgora.Culture.TransMes(languageKey, otherText(0), otherText(1), otherText(2))
				Case 4
					Return oAgora.Culture.TransMes(languageKey, otherText(0), otherText(1), otherText(2), otherText(3))
				Case 5
					Return oAgora.Culture.TransMes(languageKey, otherText(0), otherText(1), otherText(2), otherText(3), otherText(4))
			End Select
		Catch

		End Try
		
		' Reached when a translation call throws, because the Catch swallows it, and also when
		' the token count has no case.
		Return languageKey
		
	End Function

	''' <summary>
	'''' Translates the Language for the supplied form
	''' </summary>
	''' <param name="frm"></param>
	''' <remarks></remarks>
	Public Sub TranslateForm(ByVal frm As Form)	
		CheckInitialised
		_Agora.Culture.TransWindowsForm(frm)
   	End Sub

	''' <summary>
	'''' Translates the Language for the supplied control
	''' </summary>
	''' <param name="c"></param>
	''' <remarks></remarks>
	Public Sub TranslateControl(ByVal c As Control)
		CheckInitialised
		' Only the child collection of c is passed for translation, not c itself.
		_Agora.Culture.TransWindowsControls(c.Controls)
   	End Sub

	''' <summary>
	'''' Convert csAlchemyConstant field item datatype to string
	''' </summary>
	''' <param name="dataType"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ConvertFieldItemDataTypeToImageKey(ByVal dataType As Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE) As String

		Select Case dataType
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_STRING
				Return "datatypeString"
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_CURRENCY
				Return "datatypeCurrency"
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_PERIOD
				Return "datatypePeriod"
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_DECIMAL, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_INTEGER, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_LONG, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_SHORT, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_SINGLE
				Return "datatypeNumber"
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_DATE, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_DATE_CALENDAR, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_DATE_FISCAL
				Return "datatypeDate"
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_TIME, _
				Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_TIMESTAMP
				Return "datatypeTime"
			Case Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_PERCENT
				Return "datatypePercent"
			Case Else
				' Types with no icon get an empty key.
				Return ""
		End Select

	End Function

	''' <summary>
	'''' Displays a message box with supplied message, caption and default options using the translation engine
	''' </summary>
	''' <param name="text"></param>
	''' <returns></returns>
	''' <remarks>
	''' Displays a message on the screen with a button for the END USER to select an option
	''' The following options are available for parameter One (X$):
	''' vbOKOnly Displays only the OK button (default)
	''' vbOKCancel Displays OK and Cancel buttons
	''' vbAbortRetryIgnore Displays Abort, Retry and Ignore buttons
	''' vbYesNoCancel Displays Yes, No and Cancel buttons
	''' vbYesNo Displays Yes and No buttons
	''' vbRetryCancel Displays Retry and Cancel buttons
	''' vbCritical Displays Critical Message icon x
	''' vbQuestion Displays Warning Query icon ?
	''' vbExclamation Displays Warning Message icon exclamation (!)
	''' vbInformation Displays Information Message icon i
	''' vbDefaultButton1 æ2 æ3 The first, second or third button is the default
	''' vbApplicationModal All applications are suspended until the user replies to this msgbox function
	''' vbSystemModal All applications are suspended until the user replies to this msgbox function
	''' The first group of values (0-5) describes the number and type of buttons displayed in the dialog box;
	''' the second group (16,32,48,64) describes the icon style; the third group (0,256,512) determines
	''' which is the default button. Add the values for the three groups to produce a final value for the Style
	''' argument. The Style of the Message Box can influence the Response value</remarks>
	Public Function CommonMessageBox(ByVal text As String) As DialogResult
		Return CommonMessageBox(text, "", MessageBoxButtons.OK, MessageBoxIcon.None)
	End Function

	''' <summary>
	'''' Displays a message box with supplied message and caption and default options using the translation engine
	''' </summary>
	''' <param name="text"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CommonMessageBox(ByVal text As String, ByVal caption As String) As DialogResult
		Return CommonMessageBox(text, caption, MessageBoxButtons.OK, MessageBoxIcon.None)
	End Function

	''' <summary>
	'''' Displays a message box with supplied message, caption and buttons using the translation engine
	''' </summary>
	''' <param name="text"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CommonMessageBox(ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons) As DialogResult
		Return CommonMessageBox(text, caption, buttons, MessageBoxIcon.None)
	End Function

	''' <summary>
	'''' Displays a message box with supplied message, caption, buttons and icon using the translation engine
	''' </summary>
	''' <param name="text"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CommonMessageBox(ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As DialogResult
		Dim choices as New List(Of String)
		Dim result As Integer
		Dim Cancel As Integer = 0
		Dim defaultChoice As Integer = -1
		Dim image as System.Drawing.Icon = Nothing

		Select Case buttons

			Case MessageBoxButtons.AbortRetryIgnore
				choices.Add("@ABORT &A")
				choices.Add("&Retry")
				choices.Add("&Ignore")

			Case MessageBoxButtons.OK
				choices.Add("@OK&")
				defaultChoice = 0

			Case MessageBoxButtons.OKCancel
				choices.Add("@OK&")
				choices.Add("@CANCEL&")
				defaultChoice = 1

			Case MessageBoxButtons.RetryCancel
				choices.Add("&Retry")
				choices.Add("@CANCEL&")
				defaultChoice = 1

			Case MessageBoxButtons.YesNo
				choices.Add("@YES &Y")
				choices.Add("@NO &N")

			Case MessageBoxButtons.YesNoCancel
				choices.Add("@YES &Y")
				choices.Add("@NO &N")
				choices.Add("@CANCEL&")
				defaultChoice = 2

		End Select

		Select Case icon

			Case MessageBoxIcon.Asterisk
				image = SystemIcons.Asterisk

			Case MessageBoxIcon.Error, MessageBoxIcon.Stop
				image = SystemIcons.Error

			Case MessageBoxIcon.Exclamation
				image = SystemIcons.Exclamation

			Case MessageBoxIcon.Hand
				image = SystemIcons.Hand

			Case MessageBoxIcon.Information
				image = SystemIcons.Information

			' No icon leaves image as Nothing.
			Case MessageBoxIcon.None

			Case MessageBoxIcon.Question
				image = SystemIcons.Question

			Case MessageBoxIcon.Warning
				image = SystemIcons.Warning

		End Select

		Dim msgForm As New MessageBoxForm(text, caption,choices, image, defaultChoice, Cancel)
		result = msgForm.Show()

		' Each index returned by the form is read by its position in the choices list built
		' above. Adding or reordering a button there must be matched here.
		Select Case buttons
			Case MessageBoxButtons.AbortRetryIgnore
				Select Case result
					Case 0 : Return DialogResult.Abort
					Case 1 : Return DialogResult.Retry
					Case 2 : Return DialogResult.Ignore
				End Select

			Case MessageBoxButtons.OK
				Select Case result
					Case 0 : Return DialogResult.OK
				End Select

			Case MessageBoxButtons.OKCancel
				Select Case result
					Case 0 : Return DialogResult.OK
					Case 1 : Return DialogResult.Cancel
				End Select

			Case MessageBoxButtons.RetryCancel
				Select Case result
					Case 0 : Return DialogResult.Retry
					Case 1 : Return DialogResult.Cancel
				End Select

			Case MessageBoxButtons.YesNo
				Select Case result
					Case 0 : Return DialogResult.Yes
					Case 1 : Return DialogResult.No
				End Select

			Case MessageBoxButtons.YesNoCancel
				Select Case result
					Case 0 : Return DialogResult.Yes
					Case 1 : Return DialogResult.No
					Case 2 : Return DialogResult.Cancel
				End Select

		End Select

		' Any index with no mapping for the chosen buttons is returned as Cancel. This
		' includes an OK-only box returning anything other than 0.
		Return DialogResult.Cancel

	End Function

End Module

Public class GeneralLookup
	'**************************************************************************
	'  NOTES
	'  GeneralLookup wraps the window based lookups
	'    GenerlLookupForm         - Detail driven by an Agora DTO
	'    HierarchyLookupForm      - Detail driven by an Agora DTO
	'
	'**************************************************************************
	' Member Variables
	'**************************************************************************
	Dim _WinGeneral As GeneralLookupForm
	Dim _WinHierarchy As HierarchyLookupForm
	Dim _Agora As Gateway.csAgora
	'**************************************************************************
	' Constructors
	'**************************************************************************
	Sub New(ByRef Agora As Gateway.csAgora)
		' The lookup keeps its own gateway reference and does not go through CommonUIBase, so
		' it works whether or not Initialise was called.
		_Agora = Agora
	End Sub

	'**************************************************************************
	' Functions and Methods
	'**************************************************************************

	Public Function Show(ByRef SQLstatment As String, ByVal CodePath As String, ByRef Lookup As Engine.csDtoLookup) As Boolean
		Dim OFeedbacks As Engine.csDtoQueryFeedBackList
		Dim lp As Integer


		Try
			Dim OItemTest As New Engine.csDtoQueryItem
			'-------------------------------------------------------------------------------------
			OFeedbacks = _Agora.Fenteno.Query.ConvertSQLToQuery(SQLstatment, OItemTest)

			' Conversion feedback is shown without a caption or style and the lookup is
			' abandoned. The query item is only used when conversion reported nothing.
			If Not OFeedbacks.Item Is Nothing Then
				For lp = 0 To OFeedbacks.Item.Length - 1
					MsgBox(OFeedbacks.Item(lp).UserMessage)
				Next
				Return False
			End If

			'-------------------------------------------------------------------------------------
			Return Show(OItemTest, CodePath, Lookup)
		Catch ex As Exception
			' The report names this class and method. The lookup then returns False rather
			' than rethrowing.
			_Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
			Return False
		End Try

	End Function
	Public Function Show(ByRef Query As Engine.csDtoQueryItem, ByVal CodePath As String, ByRef Lookup As Engine.csDtoLookup) As Boolean
		Dim Reload As Boolean
		Dim OFeedbacks As Engine.csDtoQueryFeedBackList
		Dim lp As Integer

		Try
			'-------------------------------------------------------------------------------------
			'
			'-------------------------------------------------------------------------------------
			If Lookup Is Nothing Then
				Reload = True
			'
			ElseIf Lookup.Details Is Nothing Then
				Reload = True
			End If

			'
			If Reload Then
				' Trim turns Nothing into an empty string, so a missing CodePath loads the
				' lookup by table. Any other value loads it for that field path.
				If Trim(CodePath) = "" Then
					OFeedbacks = _Agora.Fenteno.Table.LookupGet(Query, Lookup, False)
				Else

					OFeedbacks = _Agora.Fenteno.Query.FieldLookupGet(Query, CodePath, Lookup)
				End If

				' Any feedback from the fetch stops the lookup. Every message is shown and
				' False is returned before a dialog opens.
				If Not OFeedbacks.Item Is Nothing Then
					For lp = 0 To OFeedbacks.Item.Length - 1
						MsgBox(OFeedbacks.Item(lp).UserMessage, MsgBoxStyle.Information, _Agora.Culture.TransMes("@DRE_T_ERRDESC"))
					Next
					Return False
				End If
			End If
			'-------------------------------------------------------------------------------------
			'
			'-------------------------------------------------------------------------------------
			Return ShowAny(Query, Lookup)
		Catch ex As Exception
			_Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

			Return False
		End Try

	End Function

	Private Function ShowAny(ByRef Query As Engine.csDtoQueryItem, ByRef Lookup As Engine.csDtoLookup) As Boolean
		Dim locCategory As Engine.csDtoLookup.LS_LOOKUP_CATEGORY

		Try

			'*-------------------------------------------------------------------------------------------
			'  Step 1: Show lookup detail
			'*-------------------------------------------------------------------------------------------
			locCategory = Lookup.Category
			Select Case locCategory
				Case Engine.csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_DYNAMIC

					Return ShowDynamic(Query, Lookup)

				Case Engine.csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_FIXED

					Return ShowFixed(Lookup)

				Case Engine.csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_HIERARCHY

					Return ShowHierarchy(Query, Lookup)

				' Both hierarchy categories open the same tree dialog.
				Case Engine.csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_HIERARCHY_POPULATE

					Return ShowHierarchy(Query, Lookup)

				' The raw values 211 and 200 are matched alongside the mask categories and,
				' like them, open the list dialog.
				Case Engine.csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_MASK_DYNAMIC, _
					Engine.csDtoLookup.LS_LOOKUP_CATEGORY.LS_LOOKUP_CATEGORY_MASK_MAIN, _
					211

					Return ShowDynamic(Query, Lookup)

				Case 200
					Return ShowDynamic(Query, Lookup)
				' An unrecognised category returns False without any message.
				Case Else
					Return False
			End Select

		Catch ex As Exception
			_Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
			Return False
		End Try

	End Function
	Public Function ShowFixed(ByRef Lookup As Engine.csDtoLookup) As Boolean
		Try

			' A fixed lookup is shown in the list dialog with no query. If an exception is
			' reported here, the function ends without a Return and yields False.
			Return ShowDynamic(Nothing, Lookup)
		Catch ex As Exception
			_Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
		End Try
	End Function

	Public Function ShowDynamic(ByRef Query As Engine.csDtoQueryItem, ByRef Lookup As Engine.csDtoLookup) As Boolean
		Dim lp As Integer
		Try
			'*-------------------------------------------------------------------------------------------
			'  Step 1: Create Lookup FOrm
			'*-------------------------------------------------------------------------------------------
			_WinGeneral = New GeneralLookupForm
			_WinGeneral.Lookup = Lookup
			_WinGeneral._Agora = _Agora
			_WinGeneral.Query = Query
			' Keeps the selection visible while the control does not have focus.
			_WinGeneral.LvLookup.HideSelection = False

			_WinGeneral.ShowDialog()

			' On cancel the copy step below is skipped and True is never returned.
			If _WinGeneral.Cancelled Then
				Return False
			End If

			'*-------------------------------------------------------------------------------------------
			' Now we have to build the result
			'*-------------------------------------------------------------------------------------------

			For lp = 0 To UBound(_WinGeneral.Lookup.Value)
				' Values are copied element by element into the caller's own array, so
				' Lookup.Value must be at least as long as the form's Value array. A shorter
				' array raises an exception, which is reported and makes the result False.
				Lookup.Value(lp) = _WinGeneral.Lookup.Value(lp)
			Next

			'*-------------------------------------------------------------------------------------------
			Return True
		Catch ex As Exception
			_Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
			Return False
		Finally
			If Not _WinGeneral Is Nothing Then _WinGeneral.Dispose()
		End Try

	End Function
	Public Function ShowHierarchy(ByRef Query As Engine.csDtoQueryItem, ByRef Lookup As Engine.csDtoLookup) As Boolean
		'
		Try
			'*-------------------------------------------------------------------------------------------
			'  Step 1: Create Lookup FOrm
			'*-------------------------------------------------------------------------------------------
			_WinHierarchy = New HierarchyLookupForm
			_WinHierarchy.Lookup = Lookup
			_WinHierarchy._Agora = _Agora
			_WinHierarchy.Query = Query
			' Lookup.Value must already hold an element 0, and its trimmed text becomes the
			' tree's starting filter.
			_WinHierarchy.FilterValue = Trim(Lookup.Value(0))
			_WinHierarchy.ShowDialog()

			If _WinHierarchy.Cancelled Then
				Return False
			End If

			'*-------------------------------------------------------------------------------------------
			' Now we have to build the result
			'*-------------------------------------------------------------------------------------------
			Lookup.SelectionList = _WinHierarchy.Lookup.SelectionList

			' Value(0) receives the picked entry and Value(1) is always cleared, so
			' Lookup.Value needs at least two elements here.
			Lookup.Value(0) = _WinHierarchy.Lookup.Value(0)
			Lookup.Value(1) = ""

			Return True
		Catch ex As Exception
			_Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
			Return False
		Finally
			If Not _WinHierarchy Is Nothing Then _WinHierarchy.Dispose()
		End Try

	End Function
End Class

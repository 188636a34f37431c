' Translates the captions, fonts and access-key markers of a Windows Forms UI from tag keys stored
' on forms and controls, looking each key up through JetTranslateGetRecord in a database that is
' opened on demand. TranslateFormNET drives one form: it picks a character set, applies fonts,
' sets the caption from the form's Tag and hands each child control to type-specific helpers.
' TranslateGetText turns tags such as "@key", "@key+extra" or "@key &letters" into text, fills
' "%%1" placeholders and lets TranslateShortCutOverride place the "&" marker. Lang, ec.Translation
' and a warning counter are shared across calls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports System.Globalization
Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals
	
	''' <summary>
	''' Translates a whole form in place and, when its fonts cannot be applied, switches
	''' ec.Translation to another language so that later calls use a different one.
	''' </summary>
	Sub TranslateFormNET(ByRef PassForm As System.Windows.Forms.Form)
		
		Dim ctl As System.Windows.Forms.Control
		Dim WorkStr As String
		Dim FontChartSet As Short
		Dim TxtSplit(2) As String
		
		' Reset first, so that a value left by an earlier form does not count as a problem with
		' this one.
		Lang.FontProblem = 0
		
		Try
			
			If ec.TransSetWindowToForeground Then
				WindowSetForeGround(ec.PassForm.Handle.ToInt32)
			End If
			
			
			' The character set for the current language is stored as a string on that language's
			' Lang entry before any font is applied.
			FontChartSet = FormulaOneDefaultCharSet(ec.Translation)
			Lang.Item(ec.Translation).TransChartSet = CStr(FontChartSet)
			
			
			' A True result from TranslateFormNETFontSet leads to the FontProblem block. Japanese
			' gets one retry with Font and FontP replaced by fixed names, but only when Font holds
			' the compared value; any other Japanese font name carries on without a retry. Every
			' other language jumps straight to FontProblem.
			If TranslateFormNETFontSet(PassForm.Font) Then
				Select Case ec.Translation
					Case LS_LANGUAGE.JAPANESE
						If Lang.Item(ec.Translation).Font = "‚l‚r ‚oƒSƒVƒbƒN" Then
							' Keep the configured names so they can be restored if the retry also
							' fails.
							TxtSplit(1) = Lang.Item(ec.Translation).Font
							TxtSplit(2) = Lang.Item(ec.Translation).FontP
							Lang.Item(ec.Translation).FontP = "MS Gothic"
							Lang.Item(ec.Translation).Font = "MS PGothic"
							If TranslateFormNETFontSet(PassForm.Font) Then
								Lang.Item(ec.Translation).Font = TxtSplit(1)
								Lang.Item(ec.Translation).FontP = TxtSplit(2)
								GoTo FontProblem
							End If
						End If
					Case Else
						GoTo FontProblem
				End Select
			End If
			
			' The form caption comes from a string Tag; an empty lookup result leaves the existing
			' caption alone.
			If TypeName(PassForm.Tag) = "String" Then
				WorkStr = TranslateGetText(PassForm.Tag)
				If WorkStr <> "" Then
					' An "&" followed by a letter removes every ampersand, so the caption shows no
					' access-key marker.
					If WorkStr Like "*&[A-z]*" Then
						WorkStr = VB.Replace(WorkStr, "&", "")
					End If
					PassForm.Text = WorkStr
					' A caption starting with "???" is taken as a sign that the text could not be
					' shown in the system code page. The shared counter stops this message, and
					' the font message, once it passes 3.
					If Left(PassForm.Text, 3) = "???" Then
						If Not ec.SilentRunning And _TranslateFormNETWarningDoneCount <= 3 Then
							_TranslateFormNETWarningDoneCount = _TranslateFormNETWarningDoneCount + 1
							MsgBox("Please check the Control Panel Regional and Language Settings" & vbLf & "and change the default language for Non-Unicode programs.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Languages")
						End If
					End If
				End If
			End If
			
			FontChartSet = FormulaOneDefaultCharSet(ec.Translation)
			Lang.Item(ec.Translation).TransChartSet = CStr(FontChartSet)
			
			If TypeName(PassForm.Tag) = "String" Then
				If InStr(PassForm.Tag, "//MIDI") = 0 Then
					Try
					Catch
					End Try
				End If
			End If
			
			' Menu errors are swallowed so that the controls below are still translated.
			Try
				
				'UPGRADE_WARNING: Couldn't resolve default property of object PassForm.Menu. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object PassForm.Menu.MenuItems. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If Not PassForm.Menu Is Nothing Then
					If Not PassForm.Menu.MenuItems Is Nothing Then
						TranslateFormNETMenuSet((PassForm.Menu))
					End If
				End If
			Catch excep As Exception ' exception intended (for end users)
				' should not need this code here.
				' just for old versions of VB
			End Try
			
			' Each top-level control gets its text and font, then a handler chosen by its type
			' name, and is recursed into when it has children. An exception in one control is
			' swallowed, so the remaining controls are still processed.
			For	Each ctl In PassForm.Controls
				
				Try
					
					TranslateFormNETTextSet(ctl)
					TranslateFormNETFontSet(ctl.Font)
					Select Case TypeName(ctl)
						Case "MenuStrip"
							TranslateFormNETMenuStripSet(ctl)
						Case "ToolStrip"
							TranslateFormNETToolStripSet(ctl)
						Case "ComboBox"
							TranslateFormNETComboBox(ctl)
						Case "ListView"
							TranslateFormNETListView(ctl)
					End Select
					If ctl.Controls.Count > 0 Then
						TranslateFormNETNest(ctl)
					End If
					
				Catch
					
				End Try
				
			Next ctl
			
			' The success path leaves here. Only the GoTo jumps and an exception caught by the
			' outer Try reach the FontProblem block.
			Exit Sub
			
		Catch excep As Exception ' exception intended (for end users)
			' if we throw an error ... then we are not going to get very far
		End Try
		
FontProblem: 
		If Lang.FontProblem = 0 And Not ec.SilentRunning And _TranslateFormNETWarningDoneCount <= 3 Then
			_TranslateFormNETWarningDoneCount = _TranslateFormNETWarningDoneCount + 1
			MsgBox("Sorry, but your computer does not support the required fonts", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Font Error")
		End If
		' Stores the language plus one, so that 0 keeps meaning that no problem was found. English
		' with LanguageDebug off falls back to OTHER_4; any other language falls back to English.
		Lang.FontProblem = ec.Translation + 1
		If ec.Translation = LS_LANGUAGE.ENGLISH And ec.LanguageDebug = 0 Then
			ec.Translation = LS_LANGUAGE.OTHER_4
		Else
			ec.Translation = LS_LANGUAGE.ENGLISH
		End If
		
	End Sub
	
	Sub TranslateForm(ByRef ForceDisplay As Boolean)
		
	End Sub
	
	Sub TransLateFormReplaceFontCheck()
		
	End Sub
	
	Function TranslateMesPlus(ByRef TagText As String) As String
		
		Dim StartString As String
		Dim EndString As String
		Dim ResultText As String
		
		StartString = ""
		EndString = ""
		ResultText = ""
		
		Dim Pos As Integer
		Dim Pos1 As Integer
		
		Pos = InStr(TagText, "+")
		If Pos > 1 And Pos <> Len(TagText) Then
			Pos1 = InStr(TagText, "@")
			Select Case Pos1
				Case 0 '' Not present ... so TranslateMes decides NEXT
					''UPGRADE_WARNING: Couldn't resolve default property of object TranslateMesPlus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					TranslateMesPlus = TranslateMes(TagText)
					Exit Function
				Case Is < Pos
					StartString = Trim(Left(TagText, Pos - 1))
					EndString = Mid(TagText, Pos + 1)
					' A "@" inside the tail, as in "@A+3 @B", keeps "3 " and appends the
					' translation of "@B".
					Pos = InStr(EndString, "@")
					If Pos Then
						' From here on, a runtime error in this function resumes at the next
						' statement instead of propagating.
						On Error Resume Next
						EndString = Left(EndString, Pos - 1) & TranslateMes(Mid(EndString, Pos))
					End If
					If InStr(TranslateGetText(StartString), "%%1") Then
						''UPGRADE_WARNING: Couldn't resolve default property of object TranslateMesPlus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						TranslateMesPlus = TranslateMes(StartString, EndString)
					Else
						''UPGRADE_WARNING: Couldn't resolve default property of object TranslateMesPlus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						TranslateMesPlus = TranslateMes(StartString) & EndString
					End If
					Exit Function
				Case Is > Pos
					StartString = Trim(Mid(TagText, Pos1))
					If InStr(TranslateGetText(StartString), "%%1") Then
						''UPGRADE_WARNING: Couldn't resolve default property of object TranslateMesPlus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						TranslateMesPlus = TranslateMes(StartString, Left(TagText, Pos - 1))
					Else
						''UPGRADE_WARNING: Couldn't resolve default property of object TranslateMesPlus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						TranslateMesPlus = Left(TagText, Pos - 1) & TranslateMes(StartString)
					End If
			End Select
		Else
			''UPGRADE_WARNING: Couldn't resolve default property of object TranslateMesPlus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TranslateMesPlus = TranslateMes(TagText)
		End If
		
	End Function
	
	''' <summary>
	''' Splits "KEY+12" into KeyCode "KEY" and AddText "12". Only KeyCode is trimmed, so "KEY + 12"
	''' gives AddText " 12". When "+" is missing, first or last, KeyCode is the whole tag and
	''' AddText is empty.
	''' </summary>
	Sub TranslatePlusBreakUp(ByRef TagText As String, ByRef KeyCode As String, ByRef AddText As String)
		
		Dim PlusPos As Short
		
		PlusPos = CShort(InStr(TagText, "+"))
		KeyCode = TagText
		' AddText is cleared up front because it is ByRef and may still hold a caller's earlier
		' value.
		AddText = "" ''Might be passed by a reference & only partly treated
		If PlusPos > 1 And PlusPos <> Len(TagText) Then
			KeyCode = Trim(Left(TagText, PlusPos - 1))
			AddText = Mid(TagText, PlusPos + 1)
		End If
		
	End Sub
	
	''' <summary>
	''' Returns True after logging a warning and resetting the stored value to 0 when it is not one
	''' of the listed character sets; listed values return False unchanged.
	''' </summary>
	Function FormulaOneCharSetCheckForErrors(ByRef LangIndex As csEngineConstants.LS_LANGUAGE) As Boolean
		
		Select Case Lang.Item(LangIndex).FormulaOneCharSet
			Case 0, 2, 128
				GoTo FormulaOneCharSetCheckForErrorsExit
			Case 129, 134, 136, 255
				GoTo FormulaOneCharSetCheckForErrorsExit
			Case 130, 177
				GoTo FormulaOneCharSetCheckForErrorsExit
			Case 178, 161, 162, 163, 222, 238, 204, 77, 186
				GoTo FormulaOneCharSetCheckForErrorsExit
			Case Else
				LogMessage("WARNING", "Invalid Formula One Char Set " & CStr(Lang.Item(LangIndex).FormulaOneCharSet))
				Lang.Item(LangIndex).FormulaOneCharSet = 0
				FormulaOneCharSetCheckForErrors = True
				Exit Function
		End Select
		
FormulaOneCharSetCheckForErrorsExit: 
		
		FormulaOneCharSetCheckForErrors = False
		
	End Function
	
	''' <summary>
	''' A nonzero character set stored on the language entry wins. Otherwise fixed values apply for
	''' the East Asian languages and Greek. Every other language uses the culture override, or 0
	''' when there is none. An exception is logged through WindowDebug, and the function then
	''' returns 0.
	''' </summary>
	Function FormulaOneDefaultCharSet(ByRef Translation As csEngineConstants.LS_LANGUAGE) As Short
		
		Try
			
			' The culture is read only on the first call; later culture changes are not seen
			' because the flag stays set.
			If Not _FormulaOneDefaultCharSet_LocalInfoObtained Then
				_FormulaOneDefaultCharSet_LocalInfoObtained = True
				Dim languageName As String
				languageName = Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName
				' Under a Japanese UI culture, languages without a fixed value get 128, the same
				' value the Japanese case returns.
				If languageName = "ja" Then
					_FormulaOneDefaultCharSet_LocalInfoOverride = 128
				End If
			End If
			
			''UPGRADE_WARNING: Couldn't resolve default property of object FormulaOneDefaultCharSet. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Lang.Item(Translation).FormulaOneCharSet Then 'Means Not the default char set
				'UPGRADE_WARNING: Couldn't resolve default property of object FormulaOneDefaultCharSet. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				FormulaOneDefaultCharSet = Lang.Item(Translation).FormulaOneCharSet
				Exit Function
			End If
			
			Select Case Translation
				Case LS_LANGUAGE.JAPANESE
					FormulaOneDefaultCharSet = 128
				Case LS_LANGUAGE.CHINESE_S
					FormulaOneDefaultCharSet = 134
				Case LS_LANGUAGE.CHINESE_T
					FormulaOneDefaultCharSet = 136
				Case LS_LANGUAGE.KOREAN
					FormulaOneDefaultCharSet = 130
				Case LS_LANGUAGE.GREEK
					FormulaOneDefaultCharSet = 161
				Case LS_LANGUAGE.SPANISH, LS_LANGUAGE.FRENCH, LS_LANGUAGE.ITALIAN, LS_LANGUAGE.INDONESIAN
					If _FormulaOneDefaultCharSet_LocalInfoOverride Then
						FormulaOneDefaultCharSet = _FormulaOneDefaultCharSet_LocalInfoOverride
					Else
						FormulaOneDefaultCharSet = 0
					End If
				Case Else
					If _FormulaOneDefaultCharSet_LocalInfoOverride Then
						FormulaOneDefaultCharSet = _FormulaOneDefaultCharSet_LocalInfoOverride
					Else
						FormulaOneDefaultCharSet = 0
					End If
			End Select
			
		Catch ex As Exception
			WindowDebug(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
		End Try
		
	End Function
	
	''' <summary>
	''' Returns "" for an empty tag or one not starting with "@", and "***" when the database cannot
	''' be opened. Otherwise the key is looked up and "+" and shortcut parts are applied.
	''' </summary>
	Function TranslateGetText(ByRef TagText As String) As String
		
		Dim KeyText As String
		Dim TagKey As String
		Dim KeyCode As String
		Dim AddText As String
		Dim FinalText As String
		Dim ShortCutLetters As String
		Dim AtPos As Integer
		Dim ShortcutPresent As Boolean
		Dim p As Integer
		
		If TagText = "" Then
			TranslateGetText = ""
			Exit Function
		End If
		
		KeyText = ""
		ShortCutLetters = ""
		
		If Not jet.IsOpen Then
			If JetEngineDatabaseOpen() Then
				TranslateGetText = "***"
				Exit Function
			End If
		End If
		
		AddText = ""
		KeyCode = ""
		FinalText = ""
		If Left(TagText, 1) = "@" Then
			' The key ends where a LE_TAG_START marker begins, or failing that a LE_TAG_REF_HELP
			' marker, so any trailing tag sections are excluded.
			p = InStr(1, TagText, LE_TAG_START)
			If p = 0 Then
				p = InStr(1, TagText, LE_TAG_REF_HELP)
			End If
			If p Then
				TagKey = Trim(Mid(TagText, 2, p - 2))
			Else
				TagKey = Trim(Mid(TagText, 2))
			End If
			' " &" separates the key from the shortcut letters: "@SAVE &S" gives TagKey "SAVE" and
			' ShortCutLetters "S".
			If InStr(TagKey, " &") Then
				ShortcutPresent = True
				ShortCutLetters = Trim(Mid(TagKey, InStr(TagKey, " &") + 2))
				TagKey = RTrim(Left(TagKey, InStr(TagKey, " &")))
			End If
			' For "@TOTAL+@UNIT", KeyText is the text for TOTAL and AddText starts with "@". AtPos
			' is then 1, so AddText becomes the text for UNIT alone. A prefix such as "5 @UNIT"
			' would be kept in front of it.
			If InStr(TagKey, "+") Then
				
				TranslatePlusBreakUp(TagKey, KeyCode, AddText)
				JetTranslateGetRecord(KeyCode, KeyText)
				AtPos = InStr(AddText, "@")
				If AtPos Then
					KeyCode = RTrim(Mid(AddText, AtPos + 1))
					JetTranslateGetRecord(KeyCode, FinalText)
					If AtPos - 1 > 0 Then
						AddText = Left(AddText, AtPos - 1) & FinalText
					Else
						AddText = FinalText
					End If
				End If
				''  IF % keycode present in translated Text - let the replacement place be defined
				If ec.LanguageDebug Then
					TranslateGetText = KeyText & "+" & AddText
				Else
					If InStr(KeyText, "%%1") Then
						TranslateGetText = VB.Replace(KeyText, "%%1", AddText)
					Else
						TranslateGetText = KeyText & AddText
					End If
				End If
			Else
				JetTranslateGetRecord(TagKey, KeyText)
				TranslateGetText = KeyText
			End If
			If ShortcutPresent Then
				TranslateGetText = TranslateShortCutOverride(TranslateGetText, ShortCutLetters)
			End If
		Else
			TranslateGetText = ""
		End If
	End Function
	
	''' <summary>
	''' Places one "&amp;" access-key marker in translated text, guided by ShortCutLetters. Its
	''' first character is the preferred letter, "-" means strip the markers, and a "[nn=X,…]"
	''' section gives per-language letters. Because ShortCutLetters is ByRef, removing the bracket
	''' section also changes the caller's variable.
	''' </summary>
	Function TranslateShortCutOverride(ByRef xCurrentText As String, ByRef ShortCutLetters As String) As String
		
		Dim p As Short
		Dim TextMidCharacter, TextTempResult As String
		Dim MapMidCharacter As String
		Dim ShortcutFound As Boolean
		Dim FinalText, CurrentKey As String
		Dim j As Short
		Dim KeyArray() As String
		Dim ShortCutLettersFound As String
		Dim LanguageKeys As String
		
		ShortCutLettersFound = VB.Left(ShortCutLetters, 1)
		
		TextTempResult = xCurrentText
		
		If InStr(TextTempResult, "&") Then
			' For Chinese and Japanese, everything from "(&" onward is cut. Other languages drop
			' each "&" but keep a literal "& " by swapping it for a placeholder first.
			If ShortCutLettersFound = "-" Then
				Select Case ec.Translation
					Case LS_LANGUAGE.JAPANESE, LS_LANGUAGE.CHINESE_S, LS_LANGUAGE.CHINESE_T
						p = CShort(InStr(TextTempResult, "(&"))
						If p Then TextTempResult = VB.Left(TextTempResult, p - 1)
					Case Else
						TextTempResult = VB.Replace(TextTempResult, "& ", "{and_space}")
						TextTempResult = VB.Replace(TextTempResult, "&", "")
						TextTempResult = VB.Replace(TextTempResult, "{and_space}", "& ")
				End Select
				TranslateShortCutOverride = TextTempResult : Exit Function
			End If
			' A plain "&X" marker written by the translator is kept for languages other than
			' English, unless bracketed overrides are present. In those two cases it is removed so
			' it can be placed again.
			If InStr(TextTempResult, "&") <> 0 And InStr(TextTempResult, "(&") = 0 AndAlso InStr(TextTempResult, "& ") = 0 Then
				If ec.Translation = LS_LANGUAGE.ENGLISH OrElse InStr(ShortCutLetters, "[") <> 0 Then
					TextTempResult = VB.Replace(TextTempResult, "&", "")
				Else
					TranslateShortCutOverride = TextTempResult : Exit Function
				End If
			End If
		End If
		
		If ShortCutLettersFound = "" Or ShortCutLettersFound = "-" Then
			TranslateShortCutOverride = TextTempResult : Exit Function
		End If
		
		' East Asian languages use the "(&X)" form: an existing four-character group is replaced,
		' or one is appended with the letter in upper case.
		Select Case ec.Translation
			Case LS_LANGUAGE.JAPANESE, LS_LANGUAGE.CHINESE_S, LS_LANGUAGE.CHINESE_T, LS_LANGUAGE.KOREAN
				
				p = CShort(InStr(TextTempResult, "(&"))
				If p Then
					MapMidCharacter = Mid(TextTempResult, p, 4)
					TranslateShortCutOverride = VB.Replace(TextTempResult, MapMidCharacter, "(&" & UCase(ShortCutLettersFound) & ")")
				Else
					TranslateShortCutOverride = TextTempResult & "(&" & UCase(ShortCutLettersFound) & ")"
				End If
				Exit Function
		End Select
		
		p = CShort(InStr(ShortCutLetters, "["))
		If p Then
			LanguageKeys = Mid(ShortCutLetters, p + 1)
			p = CShort(InStr(LanguageKeys, "]"))
			If p = 0 Then
				TranslateShortCutOverride = xCurrentText
				Exit Function
			End If
			LanguageKeys = Left(LanguageKeys, p - 1)
			ShortCutLetters = VB.Replace(ShortCutLetters, "[" & LanguageKeys & "]", "")
			KeyArray = Split(LanguageKeys, ",")
			For p = 0 To UBound(KeyArray)
				' Entries must be two digits, "=" and one letter; for example "05=R" selects R
				' when ec.Translation equals 5.
				If Trim(KeyArray(p)) Like "##[=][A-Z,a-z]" Then
					If Val(Left(Trim(KeyArray(p)), 2)) = ec.Translation Then
						ShortCutLettersFound = Right(Trim(KeyArray(p)), 1)
						Exit For
					End If
				End If
			Next p
		End If
		
		' The search tries an exact-case match first, then a match ignoring case. For "Save As",
		' letter "A" gives "Save &As", while letter "a" gives "S&ave As".
		ShortcutFound = False
		FinalText = ""
		For p = 1 To Len(TextTempResult)
			CurrentKey = Mid(TextTempResult, p, 1)
			If CurrentKey = ShortCutLettersFound And ShortcutFound = False Then
				ShortcutFound = True
				CurrentKey = "&" & CurrentKey
			End If
			FinalText = FinalText & CurrentKey
		Next p
		If ShortcutFound Then
			TranslateShortCutOverride = FinalText : Exit Function
		End If
		
		ShortcutFound = False
		FinalText = ""
		For p = 1 To Len(TextTempResult)
			CurrentKey = Mid(TextTempResult, p, 1)
			If UCase(CurrentKey) = UCase(ShortCutLettersFound) And ShortcutFound = False Then
				ShortcutFound = True
				CurrentKey = "&" & CurrentKey
			End If
			FinalText = FinalText & CurrentKey
		Next p
		If ShortcutFound Then
			TranslateShortCutOverride = FinalText : Exit Function
		End If
		
		' With no usable letters this returns the untouched input, not the copy with its markers
		' stripped.
		If Trim(ShortCutLetters) = "" Or Trim(ShortCutLetters) = vbNullChar Then
			TranslateShortCutOverride = xCurrentText
			Exit Function
		End If
		
		' Falls back to the remaining letters in order, from the second onward, taking the first
		' one found in the text.
		If Len(ShortCutLetters) > 1 Then
			For p = 2 To Len(ShortCutLetters)
				ShortcutFound = False
				FinalText = ""
				TextMidCharacter = Mid(ShortCutLetters, p, 1)
				For j = 1 To Len(TextTempResult)
					CurrentKey = Mid(TextTempResult, j, 1)
					If UCase(CurrentKey) = UCase(TextMidCharacter) And ShortcutFound = False Then
						ShortcutFound = True
						CurrentKey = "&" & CurrentKey
					End If
					FinalText = FinalText & CurrentKey
				Next j
				If ShortcutFound Then
					TranslateShortCutOverride = FinalText : Exit Function
				End If
			Next p
		End If
		
		' The last resort marks the first capital A–Z. Text without capitals is returned without a
		' marker.
		ShortcutFound = False
		FinalText = ""
		For p = 1 To Len(TextTempResult)
			CurrentKey = Mid(TextTempResult, p, 1)
			Select Case CurrentKey
				Case "A" To "Z"
					If ShortcutFound = False Then
						ShortcutFound = True
						CurrentKey = "&" & CurrentKey
					End If
			End Select
			FinalText = FinalText & CurrentKey
		Next p
		If ShortcutFound Then
			TranslateShortCutOverride = FinalText
		Else
			TranslateShortCutOverride = TextTempResult
		End If
		
	End Function
	
	''' <summary>
	''' The tooltip key is the text after the LE_TAG_REF_HELP marker, up to the next LE_TAG_START
	''' marker or the end of the tag. The start skips Len(LE_TAG_REPLACE_FONT) characters past the
	''' marker's position. Returns "" when no marker is found, and "***" when the database cannot be
	''' opened.
	''' </summary>
	Function TranslateGetToolTip(ByRef TagText As String) As String
		
		Dim AddText As String
		Dim WorkKey As String
		Dim StartPos As Short
		Dim EndPos As Short
		
		If TagText = "" Then
			TranslateGetToolTip = ""
			Exit Function
		End If
		
		TranslateGetToolTip = ""
		If Not jet.IsOpen Then  'Use this line also to test if DB is open
			If JetEngineDatabaseOpen() Then
				TranslateGetToolTip = "***"
				Exit Function
			End If
		End If
		
		StartPos = CShort(InStr(TagText, LE_TAG_REF_HELP))
		If StartPos = 0 Then Exit Function
		StartPos = StartPos + Len(LE_TAG_REPLACE_FONT)
		EndPos = CShort(Len(TagText))
		If StartPos > EndPos Then
			TranslateGetToolTip = ""
			Exit Function
		End If
		EndPos = InStr(StartPos, TagText, LE_TAG_START)
		If EndPos = 0 Then
			EndPos = CShort(Len(TagText) + 1)
		End If
		WorkKey = Mid(TagText, StartPos, EndPos - StartPos)
		' A key beginning with "@" is looked up, with at most 100 characters taken after the "@".
		' Other keys are returned as literal text.
		If Left(WorkKey, 1) = "@" Then
			AddText = Mid(WorkKey, 2, 100)
			JetTranslateGetRecord(AddText, WorkKey)
			' A "(&X)" group is removed whole, four characters, and then any remaining "&" before
			' a letter is dropped, because tooltips show no access keys.
			If WorkKey Like "*(&[A-z])*" Then
				StartPos = CShort(InStr(WorkKey, "(&"))
				If StartPos Then
					AddText = Mid(WorkKey, StartPos, Len("(&A)"))
					WorkKey = VB.Replace(WorkKey, AddText, "")
				End If
			End If
			If WorkKey Like "*&[A-z]*" Then
				WorkKey = VB.Replace(WorkKey, "&", "")
			End If
			TranslateGetToolTip = WorkKey
		Else
			TranslateGetToolTip = WorkKey
		End If
		
	End Function
	
	''' <summary>
	''' Only text whose first non-blank character is "@" is translated, using the trimmed text.
	''' Anything else is returned exactly as given, untrimmed.
	''' </summary>
	Function TransKeyCheck(ByRef Text As String) As String
		If Left(Trim(Text), 1) = "@" Then
			TransKeyCheck = TranslateMes(Trim(Text))
		Else
			TransKeyCheck = Text
		End If
	End Function
	
End Class

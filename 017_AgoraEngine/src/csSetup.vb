' Keeps settings as one text buffer of entries, each a line shaped CRLF @code:Typ=value, where Typ
' is a three-letter tag such as Int, Dbl or Str. The buffer is moved to and from a file or a
' string, behind a header of tag line, save time, file type and version. Commit turns a value into
' text by its runtime type, then adds its entry or replaces the one with the same code. Find and
' MoveNext move a cursor over the buffer, and SetupTransfer parses the entry under it into Code,
' Data and DataType. Load and LoadFromMyOwnBuffer replace the buffer but do not reset the cursor,
' so Find must run again before reading. Strings that contain a line feed are stored as blocks
' between @STARTBLOCK and @ENDBLOCK.
Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ProgId("RenverexSetup_NET.RenverexSetup")> Public Class csSetup

#Region "Variables/consts"

	''' <summary>
	''' The 1-based position, in SetupWork, of the CR that opens the current entry; 0 means there is
	''' no current entry, which is what Eof reports.
	''' </summary>
	Private SetupCurrent As Integer
	''' <summary>
	''' The whole entry list. Entries are found by searching for CRLF followed by @, so a buffer
	''' that holds entries starts with CRLF.
	''' </summary>
	Private SetupWork As String
	Private SetupCode As String
	''' <summary>
	''' Holds a VariantType value that describes SetupData after the last parse.
	''' </summary>
	Private SetupType As Short
	Private SetupData As Object
	Private SetupDate As Date
	Private SetupVersion As String
	Private SetupFileType As String

	' Marks the beginning of a setup file when writing to disk.
	Private Const SETUP_ID_TAG As String = "[RENVEREX SETUP FILE]"

	' The ':' in setup codes is always replaced with this when 
	' writing to disk.  The codes get restored when reading.
	Private Const SETUP_COLLON_TAG As String = "{CollenSt}"

	''' <summary>
	''' Each separator is filled on first use by formatting 1.2 and taking its second character, for
	''' example "," under a culture that uses a decimal comma.
	''' </summary>
	Private _ValDouble_DecSep As String = "" ' Contains decimal separator character
	Private _ValDouble_SepDone As Boolean ' Used to obtain decimal separator character just once
	Private _ValCurrency_DecSep As String = "" ' Contains decimal separator character
	Private _ValCurrency_SepDone As Boolean ' Used to obtain decimal separator character just once

#End Region

#Region " Private Functions "

	''' <summary>
	''' Replace any ':' in a setup code to allow us to save
	''' it in the Setup file
	''' </summary>
	Private Function CodeSafeFunc(ByVal Code As String) As String
		' SetupTransfer ends a code at the first ':' after the entry start, so a raw colon in a
		' code such as "a:b" would split it there.
		If InStr(Code, ":") <> 0 Then
			Return Replace(Code, ":", SETUP_COLLON_TAG)
		Else
			Return Code
		End If
	End Function

	''' <summary>
	''' Undo any changes performed by CodeSafeFunc()
	''' </summary>
	Private Function CodeSafeDeFunc(ByVal Code As String) As String
		If InStr(Code, SETUP_COLLON_TAG) <> 0 Then
			Return Replace(Code, SETUP_COLLON_TAG, ":")
		Else
			Return Code
		End If
	End Function

#End Region

#Region " Public Properties "

	Public ReadOnly Property Version() As String
		Get
			Version = SetupVersion
		End Get
	End Property
	Public ReadOnly Property FileType() As String
		Get
			FileType = SetupFileType
		End Get
	End Property
	Public ReadOnly Property LastSavedDate() As Date
		Get
			LastSavedDate = SetupDate
		End Get
	End Property
	Public ReadOnly Property Code() As String
		Get
			Code = SetupCode
		End Get
	End Property
	Public ReadOnly Property Data() As Object
		Get
			Data = SetupData
		End Get
	End Property
	Public ReadOnly Property DataType() As Short
		Get
			DataType = SetupType
		End Get
	End Property

	Public Property WorkSpace() As String
		Get
			WorkSpace = SetupWork
		End Get
		Set(ByVal Buffer As String)
			SetupWork = Buffer
		End Set
	End Property

#End Region

#Region " Public - General Functions "

	''' <summary>
	''' Removes every CR and LF anywhere in the text, not just those at the ends.
	''' </summary>
	Function StripLFandCR(ByVal Buffer As String) As String
		Dim RetBuff As String

		RetBuff = Buffer
		RetBuff = Replace(RetBuff, Chr(13), "")
		StripLFandCR = Replace(RetBuff, Chr(10), "")
	End Function

	Public Function ConvDateAllLanguages(ByVal DateValue As String) As Date
		Dim TmpStr As String

		' Expecting either:
		' yyyy-MM-dd 
		' or
		' yyyy.MM.dd (.net 'short' format alternative)
		' If any other formats was discovered, handle that here

		' If the date is in a fixed system format, return that
		If IsDate(DateValue) Then
			ConvDateAllLanguages = CDate(DateValue)
			Exit Function
		End If
		' Dots become dashes, so a yyyy.MM.dd value is tried again as yyyy-MM-dd.
		TmpStr = Replace(DateValue, ".", "-")

		If IsDate(TmpStr) Then
			ConvDateAllLanguages = CDate(TmpStr)
			Exit Function
		End If
		' When neither form parses, the default Date value is returned instead of an error.
		ConvDateAllLanguages = Nothing
	End Function

	''' <summary>
	''' Accepts either '.' or the culture's separator. Under a comma culture, "1.5" becomes "1,5"
	''' and parses to 1.5. If that fails, the raw text is tried, and last Val, which only knows '.',
	''' reads the leading numeric part. Blank input gives 0.
	''' </summary>
	Public Function ValDouble(ByVal Value As String) As Double
		If RTrim(Value) = "" Then
			ValDouble = 0
			Exit Function
		End If

		If _ValDouble_SepDone = False Then
			_ValDouble_SepDone = True
			_ValDouble_DecSep = Mid(Format(1.2, "0.0"), 2, 1)
		End If

		' Conversion errors are checked through Err.Number instead of being thrown.
		On Error Resume Next
		Err.Clear()

		If _ValDouble_DecSep <> "." Then
			ValDouble = CDbl(Replace(Value, ".", _ValDouble_DecSep))
			If Err.Number <> 0 Then
				Err.Clear()
				ValDouble = CDbl(Value)
				If Err.Number <> 0 Then
					ValDouble = Val(Replace(Value, _ValDouble_DecSep, "."))
					Exit Function
				End If
			End If
			Exit Function
		End If

		ValDouble = CDbl(Value)
		If Err.Number <> 0 Then
			ValDouble = Val(Replace(Value, _ValDouble_DecSep, "."))
		Else
			Exit Function
		End If
	End Function

	''' <summary>
	''' Uses the same three-step parse as ValDouble, with its own cached separator, and returns a
	''' Decimal.
	''' </summary>
	Public Function ValCurrency(ByVal Value As String) As Decimal
		If RTrim(Value) = "" Then
			ValCurrency = CDec(0)
			Exit Function
		End If

		If _ValCurrency_SepDone = False Then
			_ValCurrency_SepDone = True
			_ValCurrency_DecSep = Mid(Format(CDec(1.2), "0.0"), 2, 1)
		End If

		On Error Resume Next
		Err.Clear()

		If _ValCurrency_DecSep <> "." Then
			ValCurrency = CDec(Replace(Value, ".", _ValCurrency_DecSep))
			If Err.Number <> 0 Then
				Err.Clear()
				ValCurrency = CDec(Value)
				If Err.Number <> 0 Then
					ValCurrency = Val(Replace(Value, _ValCurrency_DecSep, "."))
					Exit Function
				End If
			End If
			Exit Function
		End If

		ValCurrency = CDec(Value)
		If Err.Number <> 0 Then
			ValCurrency = Val(Replace(Value, _ValCurrency_DecSep, "."))
		Else
			Exit Function
		End If
	End Function

#End Region

#Region " Public - CSV functions "

	''' <summary>
	''' Returns True when nothing was loaded (empty text, no leading tag, or a caught parse error)
	''' and False on success. Two layouts are read: the key=value layout from SaveToMyOwnBuffer, and
	''' a line-based layout like a saved file.
	''' </summary>
	Public Function LoadFromMyOwnBuffer(ByVal MySetupBuffer As String) As Boolean
		Dim From As Integer
		Dim FineTo As Integer

		If MySetupBuffer = "" Then
			LoadFromMyOwnBuffer = True
			Exit Function
		End If
		If Left(MySetupBuffer, Len(SETUP_ID_TAG)) <> SETUP_ID_TAG Then
			LoadFromMyOwnBuffer = True
			Exit Function
		End If


		' The key=value path runs only when all four keys are present. Each value runs to the next
		' CRLF, searched from where the previous value ended.
		If InStr(MySetupBuffer, "Date=") <> 0 And InStr(MySetupBuffer, "Buffer=") <> 0 And InStr(MySetupBuffer, "FileType=") <> 0 And InStr(MySetupBuffer, "Version=") <> 0 Then
			From = InStr(MySetupBuffer, "Date=") + Len("Date=")
			FineTo = InStr(From, MySetupBuffer, vbCrLf)
			SetupDate = ConvDateAllLanguages(Mid(MySetupBuffer, From, FineTo - From))
			From = FineTo

			From = InStr(From, MySetupBuffer, "FileType=") + Len("FileType=")
			FineTo = InStr(From, MySetupBuffer, vbCrLf)
			SetupFileType = Trim(Mid(MySetupBuffer, From, FineTo - From))
			From = FineTo

			From = InStr(From, MySetupBuffer, "Version=") + Len("Version=")
			FineTo = InStr(From, MySetupBuffer, vbCrLf)
			SetupVersion = Trim(Mid(MySetupBuffer, From, FineTo - From))
			From = FineTo

			From = InStr(From, MySetupBuffer, "Buffer=") + Len("Buffer=")
			' Buffer= comes last and takes all remaining text, which keeps the entry list's
			' leading CRLF.
			SetupWork = Mid(MySetupBuffer, From)
			Exit Function
		End If

		Try
			' In the line-based layout, the date, file type and version are the lines after the
			' tag, split on LF with any CR stripped.
			From = InStr(MySetupBuffer, vbLf) + Len(vbLf)
			FineTo = InStr(From, MySetupBuffer, vbLf)
			SetupDate = CDate(StripLFandCR(CStr(ConvDateAllLanguages(Mid(MySetupBuffer, From, FineTo - From)))))
			From = FineTo

			From = InStr(From, MySetupBuffer, vbLf) + Len(vbLf)
			FineTo = InStr(From, MySetupBuffer, vbLf)
			SetupFileType = StripLFandCR(Trim(Mid(MySetupBuffer, From, FineTo - From)))
			From = FineTo

			From = InStr(From, MySetupBuffer, vbLf) + Len(vbLf)
			FineTo = InStr(From, MySetupBuffer, vbLf)
			SetupVersion = StripLFandCR(Trim(Mid(MySetupBuffer, From, FineTo - From)))
			From = FineTo

			' The body starts at the first '@' after the version line, and a CRLF is put back in
			' front of it so that the first entry can be found.
			From = InStr(From, MySetupBuffer, "@")

			If From = 0 Then
				SetupWork = ""
				Exit Function
			End If

			SetupWork = vbCrLf & Mid(MySetupBuffer, From)
		Catch
			LoadFromMyOwnBuffer = True
		End Try

	End Function

#End Region

#Region " Public - Commands "

	''' <summary>
	''' Returns 0 on success, -1 when the first 40 characters do not start with the tag, or the
	''' runtime error number. The entry list is rebuilt from the lines after the four header lines.
	''' </summary>
	Public Function Load(ByVal Filename As String) As Integer
		Dim File As Short
		Dim IDStr As New VB6.FixedLengthString(40)
		Dim Buffer As String
		Dim FileIsOpen As Boolean

		On Error GoTo ErrorHandler
		' Clear setup workfile
		SetupWork = vbCrLf

		File = CShort(FreeFile())
		FileOpen(File, Filename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
		' A binary read of a fixed 40-character string checks the tag before the file is opened
		' for line input.
		FileGet(File, IDStr.Value)
		FileClose(File)

		If Left(Trim(IDStr.Value), Len(SETUP_ID_TAG)) <> SETUP_ID_TAG Then
			' Not a RENVEREX Setup file
			Load = -1
			Exit Function
		End If

		File = CShort(FreeFile())
		FileOpen(File, Filename, OpenMode.Input, , OpenShare.Shared)
		FileIsOpen = True

		Buffer = LineInput(File)
		' When the trimmed first line is not exactly the tag, the buffer stays a lone CRLF and 0
		' is still returned.
		If Trim(Buffer) = SETUP_ID_TAG Then
			Buffer = LineInput(File)
			SetupDate = ConvDateAllLanguages(Buffer)

			Buffer = LineInput(File)
			SetupFileType = Trim(Buffer)

			Buffer = LineInput(File)
			SetupVersion = Trim(Buffer)

			Do Until FileSystem.EOF(File)
				Buffer = LineInput(File)
				' Blank lines outside a block are dropped, including the one Save writes from the
				' body's leading CRLF.
				If Trim(Buffer) <> "" OrElse InStrRev(SetupWork, "@STARTBLOCK") > InStrRev(SetupWork, "@ENDBLOCK" & vbCrLf) Then
					SetupWork = SetupWork & Buffer & vbCrLf
				End If
			Loop
		End If

		FileClose(File)
		Load = 0
		Exit Function

ErrorHandler:
		Load = Err.Number

		On Error Resume Next
		If FileIsOpen Then FileClose(File)
	End Function

	''' <summary>
	''' Overwrites the file with the tag, the current time as yyyy-MM-dd HH:mm:ss, the given type
	''' and version, then the entry list. Returns 0 or the error number.
	''' </summary>
	Public Function Save(ByVal Filename As String, ByVal FileType As String, ByVal Version As String) As Integer
		Dim File As Short
		Dim FileIsOpen As Boolean
		On Error GoTo ErrorHandler

		File = CShort(FreeFile())
		FileOpen(File, Filename, OpenMode.Output)
		FileIsOpen = True

		' Write Start fo setup
		PrintLine(File, SETUP_ID_TAG)
		PrintLine(File, (Format(Today, "yyyy-MM-dd ") & Format(TimeOfDay, "HH\:mm\:ss")))
		PrintLine(File, FileType)
		PrintLine(File, Version)
		PrintLine(File, SetupWork)
		FileClose(File)
		Save = 0
		Exit Function

ErrorHandler:
		Save = Err.Number

		On Error Resume Next
		If FileIsOpen Then FileClose(File)
	End Function

	''' <summary>
	''' Its layout matches the key=value branch of LoadFromMyOwnBuffer.
	''' </summary>
	Public Function SaveToMyOwnBuffer(ByVal FileType As String, ByVal Version As String) As String
		Return (SETUP_ID_TAG & vbCrLf) & ("Date=" & Format(Today, "yyyy-MM-dd ") & Format(TimeOfDay, "HH\:mm\:ss") & vbCrLf) & ("FileType=" & FileType & vbCrLf) & ("Version=" & Version & vbCrLf) & ("Buffer=" & SetupWork)
	End Function

	''' <summary>
	''' Code, Data and DataType keep their values. The next Commit puts back the leading CRLF.
	''' </summary>
	Public Sub Clear()
		SetupWork = ""
		SetupCurrent = 0
		' FromOADate(0) is the OLE Automation zero date, used here as the empty value.
		SetupDate = Date.FromOADate(0)
		SetupFileType = ""
		SetupVersion = ""
	End Sub

	''' <summary>
	''' Returns True when the entry was not found. A blank code moves to the first entry instead.
	''' </summary>
	Public Function Find(ByVal Code As String) As Boolean
		If Trim(Code) = "" Then
			Find = SetupFindFirst()
			Exit Function
		End If
		Find = SetupFind(Code)
	End Function

	Public Function Eof() As Boolean
		Eof = (SetupCurrent = 0)
	End Function

	Public Sub MoveNext()
		If SetupCurrent = 0 Or SetupWork = "" Then Exit Sub

		' Starting two characters past the current CR skips its own CRLF, so the search lands on
		' the next entry's CRLF@.
		SetupCurrent = InStr(SetupCurrent + 2, SetupWork, vbCrLf & "@")

		If SetupCurrent <> 0 Then
			Dim Pos As Integer

			Pos = InStr(SetupCurrent, SetupWork, ":")
			If Pos <> 0 Then
				SetupCode = CodeSafeDeFunc(Mid(SetupWork, SetupCurrent + Len(vbCrLf & "@"), Pos - SetupCurrent - Len(vbCrLf & "@")))
			End If
		Else
			SetupCode = ""
		End If

		' With no next entry, SetupCurrent is 0 and SetupTransfer sets Data to "Not Found".
		SetupTransfer()
	End Sub

	''' <summary>
	''' When the code is absent, the result is "Error " followed by the code rather than Nothing.
	''' </summary>
	Public Function Read(ByVal Code As String) As Object
		If SetupFind(Code) Then
			Read = "Error " & Code
		Else
			Read = SetupData
		End If
	End Function

#End Region

#Region " Private - Worker Routines "

	''' <summary>
	''' Returns True for an empty buffer, for no entry, or for an entry with no ':'. SetupTransfer
	''' then parses whatever SetupCurrent points at.
	''' </summary>
	Private Function SetupFindFirst() As Boolean
		If SetupWork = "" Then
			SetupFindFirst = True
			SetupCurrent = 0
			Exit Function
		End If

		SetupCurrent = InStr(SetupWork, vbCrLf & "@")
		SetupFindFirst = (SetupCurrent = 0)

		If SetupCurrent <> 0 Then
			Dim Pos As Integer

			Pos = InStr(SetupCurrent, SetupWork, ":")
			If Pos = 0 Then
				SetupFindFirst = True
			Else
				SetupCode = CodeSafeDeFunc(Mid(SetupWork, SetupCurrent + Len(vbCrLf & "@"), Pos - SetupCurrent - Len(vbCrLf & "@")))
			End If
		Else
			SetupCode = ""
		End If
		SetupTransfer()
	End Function

	Private Function SetupFind(ByVal Code As String) As Boolean
		' The match includes the CRLF before the code and the ':' after it, so the code "Size"
		' does not match "@Sizes:".
		SetupCurrent = InStr(SetupWork, vbCrLf & "@" & CodeSafeFunc(Code) & ":")
		SetupCode = Code
		SetupFind = (SetupCurrent = 0)
		SetupTransfer()
	End Function

	Private Sub SetupTransfer()
		Dim FoundPos As Integer
		Dim FineTo As Integer
		Dim Workbuffer As String
		Dim SetupDataType As String

		On Error GoTo ErrorHandler

		If SetupCurrent = 0 Then
			SetupType = VariantType.String
			SetupData = "Not Found"
			Exit Sub
		End If

		FoundPos = InStr(SetupCurrent, SetupWork, ":")
		If FoundPos = 0 Then
			SetupData = "Formate Error (1)"
			Exit Sub
		End If

		SetupCode = CodeSafeDeFunc(Mid(SetupWork, SetupCurrent + 3, FoundPos - SetupCurrent - 3))
		If Mid(SetupWork, FoundPos + 4, 1) <> "=" Then
			SetupData = "Formate error (2)"
			Exit Sub
		End If

		FineTo = InStr(FoundPos, SetupWork, vbCrLf)
		If FineTo = 0 Then
			' An entry at the very end with no CRLF gets one, so its value has an end marker.
			SetupWork = SetupWork & vbCrLf
			FineTo = InStr(FoundPos, SetupWork, vbCrLf)
		End If

		Workbuffer = Mid(SetupWork, FoundPos + 5, FineTo - FoundPos - 5)
		SetupDataType = Mid(SetupWork, FoundPos + 1, 3)

		If SetupDataType = "Str" Then
			SetupType = VariantType.String
			SetupData = Workbuffer

			If SetupData = "@STARTBLOCK" Then
				' The block body lies between "@STARTBLOCK" CRLF and the CRLF before "@ENDBLOCK",
				' and BlockLen drops that last CRLF. An empty or unterminated block leaves Data as
				' "@STARTBLOCK".
				FoundPos = InStr(FoundPos + 5, SetupWork, "@STARTBLOCK")
				If FoundPos = 0 Then Exit Sub

				FoundPos = FoundPos + Len("@STARTBLOCK" & vbCrLf)

				FineTo = InStr(FoundPos, SetupWork, "@ENDBLOCK" & vbCrLf)
				If FineTo = 0 Then Exit Sub

				Dim BlockLen As Integer = FineTo - FoundPos - Len(vbCrLf)
				If BlockLen < 1 Then Exit Sub

				SetupData = Mid(SetupWork, FoundPos, BlockLen)
			End If

		ElseIf SetupDataType = "Int" Then
			' The Int and Lng tags map to 16-bit Short and 32-bit Integer.
			SetupType = VariantType.Short
			SetupData = CShort(Workbuffer)

		ElseIf SetupDataType = "Lng" Then
			SetupType = VariantType.Integer
			SetupData = CInt(Workbuffer)

		ElseIf SetupDataType = "Sng" Then
			SetupType = VariantType.Single
			' Single goes through ValDouble, so either decimal separator is accepted.
			SetupData = CSng(ValDouble(Workbuffer))

		ElseIf SetupDataType = "Dbl" Then
			SetupType = VariantType.Double
			SetupData = ValDouble(Workbuffer)

		ElseIf SetupDataType = "Cur" Then
			SetupType = VariantType.Decimal
			SetupData = ValCurrency(Workbuffer)

		ElseIf SetupDataType = "Dat" Then
			SetupType = VariantType.Date
			SetupData = CDate(Workbuffer)

		ElseIf SetupDataType = "Byt" Then
			SetupType = VariantType.Byte
			SetupData = CByte(Workbuffer)

		ElseIf SetupDataType = "Boo" Then
			SetupType = VariantType.Boolean
			SetupData = CBool(Workbuffer)

		Else
			SetupData = "Formate error (4)"
		End If
		Exit Sub

ErrorHandler:
		' Conversion failures, such as "70000" under Int, land here. SetupType keeps the type that
		' was chosen before the failure.
		SetupData = "Error " & Err.Number
	End Sub

#End Region

#Region " Public - Saving Routines "

	''' <summary>
	''' Values whose type has no tag below, and empty codes, leave the buffer untouched.
	''' </summary>
	Public Sub Commit(ByRef Code As String, ByRef Data As Object)
		Dim DataStr As String = ""
		Dim CodeStr As String = ""
		Dim DoReplace As Boolean
		Dim PosFrom As Integer

		Select Case VarType(Data)
			Case VariantType.String
				If InStr(CStr(Data), vbLf) <> 0 Then
					' Any LF makes the value a block, so multi-line text survives line-based
					' storage.
					DataStr = "Str=@STARTBLOCK" & (vbCrLf + Data + vbCrLf + "@ENDBLOCK")
				Else
					DataStr = "Str=" & Data
				End If

			Case VariantType.Byte
				DataStr = "Byt=" & Data

			Case VariantType.Short
				DataStr = "Int=" & Data

			Case VariantType.Integer
				DataStr = "Lng=" & Data

			Case VariantType.Single
				DataStr = "Sng=" & Data

			Case VariantType.Double
				DataStr = "Dbl=" & Data

			Case VariantType.Decimal
				DataStr = "Cur=" & Data

			Case VariantType.Date
				' Dates are written in a fixed form rather than the current culture's format.
				DataStr = "Dat=" & Format(Data, "yyyy-MM-dd HH\:mm\:ss")

			Case VariantType.Boolean
				' CShort(True) is -1, which CBool reads back as True.
				DataStr = "Boo=" & CShort(Data)

		End Select

		DoReplace = ((Code = "") Or (DataStr = ""))
		If DoReplace Then Exit Sub
		CodeStr = CodeSafeFunc(Code)

		DataStr = "@" & CodeStr & ":" & DataStr

		' A leading CRLF lets the first entry match the CRLF@code: search.
		If SetupWork = "" Then SetupWork = (vbCrLf)
		PosFrom = InStr(SetupWork, vbCrLf & "@" & CodeStr & ":")
		If PosFrom <> 0 Then
			Dim PosTo As Integer
			PosTo = InStr(PosFrom + 1, SetupWork, vbCrLf)
			' When no CRLF follows the old entry, its end cannot be found and the buffer is left
			' unchanged.
			If PosTo <= PosFrom + 1 Then Exit Sub
			If Mid(SetupWork, PosFrom, PosTo - PosFrom) = vbCrLf & "@" & CodeStr & ":Str=@STARTBLOCK" Then
				Dim PosEnd As Integer = InStr(PosTo, SetupWork, vbCrLf & "@ENDBLOCK" & vbCrLf)
				' For a block, PosTo moves to the CRLF after @ENDBLOCK, so the whole block is
				' replaced and that CRLF is kept.
				If PosEnd <> 0 Then PosTo = PosEnd + Len(vbCrLf & "@ENDBLOCK")
			End If
			' PosFrom is the CR of the old entry. Keeping PosFrom+1 characters keeps that CRLF,
			' and the old entry up to its next CRLF, or to the end of its block, is swapped.
			SetupWork = Left(SetupWork, PosFrom + 1) & DataStr & Mid(SetupWork, PosTo)
		Else
			' New entries go at the end, each followed by CRLF.
			SetupWork = SetupWork & DataStr & vbCrLf
		End If
	End Sub
#End Region

End Class

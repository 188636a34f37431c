Imports Agora.Engine.csEngineConstants

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals


	''' <summary>
	'''   Procedure to Include additional Files on current Files
	''' </summary>
	Public Function IncludeFileRead(ByRef Directory As String, ByRef ProductName As String, ByRef Buffer As String) As Boolean
		Const MaxNestingLevels As Short = 500

		Dim TempBuf2 As String
		Dim TempFile As Short
		Dim TempBuf As String
		Dim LineBuf As String

		Dim CmdPos As Integer

		Dim ClosePos As Integer
		Dim IgnoredParm As Integer

		Dim ControlCommand As String
		Dim IncludeFileName As String

		Dim NewBuf As String
		Dim Product As String

		Dim RetcodeError As Boolean

		Dim PregLoadBuf As String

		Dim Depth As Short


		IncludeFileRead = False

		' Matching is case-insensitive; with no tag present the function returns False and Buffer
		' is left untouched.
		If InStr(UCase(Buffer), UCase(LS_INCLUDE_FILE_TAG)) = 0 Then Exit Function

		On Error GoTo MainError

		' Get the Product Name for potential error messages 
		'    then change Buff, to add a CRLF so we can test for "include"
		'    in the last line
		'    when searching, and don't insert a CRLF for the last line
		Product = " Product =" & ProductName
		' The extra line end ensures a tag on the last line is still terminated like every other
		' line.
		NewBuf = Buffer & vbNewLine

		'Find start of command
		Do

			' Each pass rescans from the start, so tags brought in by included text are expanded
			' as well, and Depth bounds that nesting.
			CmdPos = InStr(UCase(NewBuf), UCase(LS_INCLUDE_FILE_TAG))
			If CmdPos = 0 Then Exit Do

			ClosePos = InStr(CmdPos, UCase(NewBuf), vbLf)
			' The line may end in CR, LF or CRLF, so the command stops at whichever comes first.
			IgnoredParm = InStr(CmdPos, UCase(NewBuf), vbCr)
			'If there is a Cr and the cr comes before the lf, then delimit by cr,
			'    Else leave it terminating on the Lf
			If ClosePos <> 0 And IgnoredParm <> 0 And IgnoredParm < ClosePos Then
				ClosePos = IgnoredParm
			End If

			'If At end of file then just take the rest of the buffer
			If ClosePos = 0 Then
				ClosePos = Len(NewBuf)
			End If
			' ControlCommand excludes the line terminator, so the line break around the tag is
			' kept after replacement.
			ControlCommand = Mid(NewBuf, CmdPos, ClosePos - CmdPos)

			'Access the Filename
			IncludeFileName = Trim(Mid(ControlCommand, Len(LS_INCLUDE_FILE_TAG) + 1))
			TempBuf = ""

			If ec.Logging Then LogMessage("IncludeFileRead", Product & " " & ControlCommand)
			If InStr(IncludeFileName, "{") <> 0 Then
				'Ignore if parm contains a { control character
				LogMessage("", "Filename was control tag which is not allowed")
				' The tag is removed from NewBuf without loading any file.
				NewBuf = Replace(NewBuf, ControlCommand, "", 1, -1, vbBinaryCompare)
				GoTo include_loop_end
			End If

			'Call the procedure that handles special file names
			'    first check for a special file name
			If IncludeFileReadNameGet(IncludeFileName, Directory, Product, Buffer) Then
				' Nothing to load - the include command is removed
			ElseIf UCase(Right(IncludeFileName, 4)) = ".LSX" Then

				TempBuf = ""

				RetcodeError = FileLoadAndDeCrypt(IncludeFileName, TempBuf, "", False, True)
				If RetcodeError Then SystemWarning("IncludeFileRead" & Product, "Alchemy Definition invalid encripted FileName after {IncludeFile} command " & IncludeFileName & vbLf & "Error=" & Err().Number & " " & Err().Description & vbLf & Buffer)
			Else           ' ELSE P2 Loop Start - Does not have .LSX filename

				TempBuf = ""
				PregLoadBuf = ""
				TempBuf2 = ""

				'Load The File using standard code 
				TempFile = FreeFile()
				' Opening a missing or locked file raises an error that goes to MainError.
				FileOpen(TempFile, IncludeFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

				Do Until EOF(TempFile) = True

					' Load Bits of The File into Temp Buffers
					LineBuf = LineInput(TempFile)

					' LineInput drops line terminators, so every included line ends with LF only.
					PregLoadBuf = PregLoadBuf & LineBuf & vbLf

					' Lines gather in small staging buffers before being added to TempBuf, so the
					' large string is rebuilt once per 16000 characters rather than once per line.
					If Len(PregLoadBuf) > 4000 Then
						TempBuf2 = TempBuf2 & PregLoadBuf
						PregLoadBuf = ""
						If Len(TempBuf2) > 16000 Then
							TempBuf = TempBuf & TempBuf2
							TempBuf2 = ""
						End If
					End If

				Loop

				TempBuf = TempBuf & TempBuf2 & PregLoadBuf


				FileClose(TempFile)
			End If         ' End Block P2 Loop end - Check for ls_x file name (Does not have .lsx file)

			' REPLACE IncludeTag above with TempBuf here
			NewBuf = Replace(NewBuf, ControlCommand, TempBuf, 1, -1, vbBinaryCompare)

			IncludeFileRead = True

include_loop_end:
			' Depth counts passes, not levels; 500 passes stop a file that includes itself.
			Depth += 1
			If Depth > MaxNestingLevels Then
				SystemWarning("IncludeFileRead" & Product, "Alchemy Definition endless loop while processing {IncludeFile} command " & vbLf & vbLf & Buffer)
				Exit Do
			End If
		Loop

		' Buffer changes only on this path; after an error it keeps its original text.
		Buffer = NewBuf

		If ec.Logging Then LogMessage("IncludeFileRead", "Finish")
		Exit Function

MainError:
		SystemWarning("IncludeFileRead" & Product, "Error " & Err().Number & " " & Err().Description & vbLf & vbLf & vbLf & Buffer)
		' TempFile may never have been opened, so errors from closing it are ignored.
		On Error Resume Next
		FileClose(TempFile)

	End Function

	''' <summary>
	'''   Is this one of the special files the engine deals with?
	''' </summary>
	Public Function IncludeFileReadNameGet(ByRef Filename As String, ByRef Directory As String, ByRef ProductDesc As String, ByRef Buffer As String) As Boolean

		Dim FileExists As Boolean
		Dim LsxFileExists As Boolean
		Dim LsxDtStamp As Date
		Dim DtStamp As Date

		If Filename = "" Then
			SystemWarning("IncludeFileReadNameGet" & ProductDesc, "Alchemy Definition is missing FileName after {IncludeFile} command" & vbLf & Buffer)
			Return True
			'It is a full path for this Alchemy Directory
		ElseIf InStr(Filename, "\") <> 0 Then
			' Other file so satisfactory use the original filename

			' It is just the control command that has relative positioning Directory reference
			' Add Path to the filename
		Else
			' A name with no backslash is taken as relative to Directory, which must therefore end
			' in a separator.
			Filename = Directory & Filename
		End If

		IncludeFileReadNameGet = False

		FileExists = FileExistsCheck(Filename) = LS_LIBRARY.FILE_EXISTS
		LsxFileExists = FileExistsCheck(Filename & ".LSX") = LS_LIBRARY.FILE_EXISTS

		If FileExists = False And LsxFileExists = False Then
			SystemWarning("AlchemyProductIncludeFile" & ProductDesc, "Alchemy Definition invalid FileName after {IncludeFile} command " & Filename & vbLf & vbLf & Buffer)
			Return True
		ElseIf FileExists = True And LsxFileExists = True Then
			LsxDtStamp = FileDateTime(Filename & ".LSX")
			DtStamp = FileDateTime(Filename)
			If LsxDtStamp > DtStamp Then
				Filename = Filename & ".LSX"
			End If
		ElseIf LsxFileExists Then
			Filename = Filename & ".LSX"
		End If

	End Function

	Public Function TerminalServerActive() As Boolean
		On Error GoTo MainError

		Dim Buf As String
		Dim Value As Integer

		Buf = ""


		'Get in the Reg
		Value = GetRegValue(Buf, "HKLM", "SYSTEM\CurrentControlSet\Control\Terminal Server", "TSAppCompat", csRegistryRootConstants.LS_WINDOWS_REGISTRY_TYPE_NUMBER)

		TerminalServerActive = (Value <> 0)

		Exit Function
MainError:
		Const LOG_NAME As String = "TerminalServerActive"

		TerminalServerActive = False
		LogMessage(LOG_NAME, "ERROR " & Err().Number & " " & Err().Description)

	End Function


	''' <summary>
	'''   Get a list of windows domain names:     
	'''  List array - return the list of domains
	'''   Count      - Return the number of domains found
	'''   Return     - false if the list was sucessfuly obtained
	''' </summary>
	Public Function WindowsGetDomains(ByRef List() As String, ByRef Count As Integer) As Boolean
		On Error GoTo ErrorHandler

		Dim DomainsGetADsObject As Object
		Dim DomainGetADsObject As Object

		Const LOG_NAME As String = "WindowsGetDomains"

		Count = 0
		LogMessage(LOG_NAME, "Start")

		' The WinNT: ADSI provider enumerates the visible domains; its absence raises an error
		' that is reported as "not supported".
		DomainsGetADsObject = GetObject("WinNT:")

		For Each DomainGetADsObject In DomainsGetADsObject
			If DomainGetADsObject.Class = "Domain" Then
				Count = Count + 1
				ReDim Preserve List(Count)
				List(Count) = DomainGetADsObject.Name
				If ec.Logging Then
					LogMessage("", DomainGetADsObject.Name)
				End If
			End If
		Next
		Exit Function
ErrorHandler:
		WindowsGetDomains = True
		LogMessage("WARNING", "WindowsGetDomains WinNT:// not supported  Error=" & Err().Number & " " & Err().Description)

	End Function

	''' <summary>
	'''   Get a list of windows users in a domain: 
	'''   DomainName - Name of windows Domain
	'''  List array  - return the list of users
	'''   Count      - Return the number of users found
	'''   Return     - false if the list was sucessfuly obtained
	''' </summary>
	Public Function WindowsGetDomainUsers(ByRef DomainName As String, ByRef List() As String, ByRef Count As Integer) As Boolean
		On Error GoTo ErrorHandler

		Dim DomainsGetADsObject As Object
		Dim DomainGetADsObject As Object

		Const LOG_NAME As String = "WindowsGetDomainUsers"

		Count = 0

		LogMessage(LOG_NAME, "Start")

		DomainsGetADsObject = GetObject("WinNT://" & DomainName)

		' The domain container holds several object classes, so only the "User" entries are kept.
		For Each DomainGetADsObject In DomainsGetADsObject
			If DomainGetADsObject.Class = "User" Then
				Count = Count + 1
				ReDim Preserve List(Count)
				List(Count) = DomainGetADsObject.Name
				If ec.Logging Then
					LogMessage("", DomainGetADsObject.Name)
				End If
			End If
		Next
		Exit Function
ErrorHandler:
		WindowsGetDomainUsers = True
		LogMessage("WARNING", "WindowsGetDomainUsers WinNT:// not supported  Error=" & Err().Number & " " & Err().Description)

	End Function


	''' <summary>
	'''   Get a list of windows groups in a domain: 
	'''   DomainName - Name of windows Domain
	'''  List array  - return the list of groups
	'''   Count      - Return the number of groups found
	'''   Return     - false if the list was sucessfuly obtained
	''' </summary>
	Public Function WindowsGetDomainGroups(ByRef DomainName As String, ByRef List() As String, ByRef Count As Integer) As Boolean
		On Error GoTo ErrorHandler

		Dim DomainsGetADsObject As Object
		Dim DomainGetADsObject As Object

		Const LOG_NAME As String = "WindowsGetDomainGroups"

		Count = 0

		LogMessage(LOG_NAME, "Start")

		DomainsGetADsObject = GetObject("WinNT://" & DomainName)

		For Each DomainGetADsObject In DomainsGetADsObject
			If DomainGetADsObject.Class = "Group" Then
				Count = Count + 1
				ReDim Preserve List(Count)
				List(Count) = DomainGetADsObject.Name
				If ec.Logging Then
					LogMessage("", DomainGetADsObject.Name)
				End If
			End If
		Next
		Exit Function
ErrorHandler:
		WindowsGetDomainGroups = True
		LogMessage("WARNING", "WindowsGetDomainGroups WinNT:// not supported  Error=" & Err().Number & " " & Err().Description)

	End Function

	''' <summary>
	'''   Get a list of windows users and groups in a domain: 
	'''   DomainName - Name of windows Domain
	'''  List array  - return the list of users and groups
	'''   Count      - Return the number of entries found
	'''   Return     - false if the list was sucessfuly obtained
	''' </summary>
	Public Function WindowsGetDomainGroupsAndUsers(ByRef DomainName As String, ByRef List() As String, ByRef Count As Integer) As Boolean
		On Error GoTo ErrorHandler

		Dim DomainsGetADsObject As Object
		Dim DomainGetADsObject As Object

		Const LOG_NAME As String = "WindowsGetDomainGroupsAndUsers"

		Count = 0
		LogMessage(LOG_NAME, "Start")

		DomainsGetADsObject = GetObject("WinNT://" & DomainName)

		For Each DomainGetADsObject In DomainsGetADsObject
			If DomainGetADsObject.Class = "Group" Or DomainGetADsObject.Class = "User" Then
				Count = Count + 1
				ReDim Preserve List(Count)
				List(Count) = DomainGetADsObject.Name
				If ec.Logging Then
					LogMessage("", DomainGetADsObject.Name)
				End If
			End If
		Next
		Exit Function
ErrorHandler:
		WindowsGetDomainGroupsAndUsers = True
		LogMessage("WARNING", "WindowsGetDomainGroupsAndUsers WinNT:// not supported  Error=" & Err().Number & " " & Err().Description)

	End Function

	''' <summary>
	'''   Return current windows user name - empty string if an error
	''' </summary>
	Public Function WindowsGetUserName() As String
		Dim ThisUserName As String
		Dim SlashPosn As Integer

		Try
			ThisUserName = Trim(System.Security.Principal.WindowsIdentity.GetCurrent().Name)

			' Strip the domain name from the front of the user name
			SlashPosn = InStrRev(ThisUserName, "\")
			If SlashPosn Then
				WindowsGetUserName = Mid(ThisUserName, SlashPosn + 1)
			Else
				WindowsGetUserName = ThisUserName
			End If
		Catch
			WindowsGetUserName = ""
		End Try
	End Function

	''' <summary>
	'''   Return current windows user domain - empty string if an error
	''' </summary>
	Public Function WindowsGetUserDomain() As String
		Dim ThisUserName As String
		Dim SlashPosn As Integer

		Try
			ThisUserName = Trim(System.Security.Principal.WindowsIdentity.GetCurrent().Name)

			SlashPosn = InStrRev(ThisUserName, "\")
			' With no backslash the whole name is returned as the domain.
			If SlashPosn Then
				WindowsGetUserDomain = Left(ThisUserName, SlashPosn - 1)
			Else
				WindowsGetUserDomain = ThisUserName
			End If
		Catch
			WindowsGetUserDomain = ""
		End Try
	End Function

	'Move dates between Alchemy 3 and Alchemy 4
	'Sun is yyyymmdd

	''' <summary>
	'''   Convert date to a date  (this is to test it is a date)
	''' </summary>
	Public Function ConvertDateString(ByVal Value As String) As Date
		On Error GoTo ReturnInvalidDate

		' Eight digits are read as yyyymmdd; string comparison works here because the bounds have
		' the same length.
		If Value Like "########" Then
			If Value < "10000101" Or Value > "22990101" Or Value = "18991229" Then
				' This value maps straight to OADate -1 rather than going through the yyyymmdd
				' conversion.
				If Value = "18991229" Then
					Return Date.FromOADate(-1)
				Else
					Return LE_DATE_IS_NULL
				End If
			Else
				Return DateConvFromSunFormat(Value)
			End If
		End If
		On Error GoTo ReturnInvalidDate
		If Value Like "######" Then
			' Six digits are split into pairs, so "aabbcc" is parsed as "aa-bb-cc".
			Return ConvDateAllLanguages(Left(Value, 2) & "-" & Mid(Value, 3, 2) & "-" & Right(Value, 2))
		End If
		Return ConvDateAllLanguages(Value)

ReturnInvalidDate:
		Return LE_DATE_IS_NULL

	End Function

	''' <summary>
	'''   Strip blank spaces, cr and Lf chars from the start of the passed variable (and possibly the end)
	''' </summary>
	Public Function StripCRLF(ByRef Buffer As String, ByRef StripCRLFFromEndAsWell As Boolean) As String
		' Trim removes only spaces, so the loops below handle tabs, CR and LF mixed with spaces.
		StripCRLF = Trim(Buffer)

		If StripCRLF = "" Then Exit Function
		Do
			Select Case Left(StripCRLF, 1)
				Case " ", vbLf, vbCr, vbTab
					StripCRLF = LTrim(Mid(StripCRLF, 2))

				Case Else
					Exit Do
			End Select
		Loop While StripCRLF <> ""
		'Are we required to strip carriage return from the end of the file and
		'    remove the cr and spaces from the end
		If StripCRLFFromEndAsWell = True Then
			Do
				Select Case Right(StripCRLF, 1)
					Case " ", vbLf, vbCr, vbTab
						StripCRLF = RTrim(Left(StripCRLF, Len(StripCRLF) - 1))

					Case Else
						Exit Do
				End Select
			Loop While StripCRLF <> ""
		End If

	End Function

	''' <summary>
	'''   Get the LIVE or backup server
	''' </summary>
	Public Function GetServerList(ByRef ServerType As LS_SERVER_LIST_TYPES, ByRef ServerList() As String, ByRef Count As Short) As Boolean


	End Function

	''' <summary>
	'''   if True Then Return Date & time Value in decimal format with a count value that is the number of microseconds
	''' </summary>
	Public Function UniqueIDCurrency(ByRef RandomizeMode As Boolean) As Decimal
Start:
		Dim TodayYYMMDDHHMMSSFF As String
		' The 14-character stamp loses its leading year digit and keeps 13 digits, which form the
		' integer part of the ID.
		TodayYYMMDDHHMMSSFF = Right(Format(Now, "yyMMddHHmmssff"), 13)

		If RandomizeMode = True Then
			_UniqueIDCurrency_Counter = Rnd()
			GoTo MakeReturnedIDValue
			'If Seconds part of the time has changed then reset counter
		ElseIf _UniqueIDCurrency_LastTimePortion <> TodayYYMMDDHHMMSSFF Then
			'Reset Counter for each session
			If ec.SessionThreadIndex = 0 Then
				_UniqueIDCurrency_Counter = 0.0001D
			Else
				' The start point is spread by session. For example, index 3 gives 3*100/10000 =
				' 0.03, and index 150 gives 150*10/10000 = 0.15.
				_UniqueIDCurrency_Counter = CDec(ec.SessionThreadIndex * xif(ec.SessionThreadIndex > 100, 10, 100)) / 10000
			End If
		Else
			_UniqueIDCurrency_Counter += 0.0001
			'Hold above the limit when the counter has run out and try again until the time changes
			If _UniqueIDCurrency_Counter > 0.9999 Then
				_UniqueIDCurrency_Counter = 1
				GoTo Start
			End If
		End If
MakeReturnedIDValue:
		_UniqueIDCurrency_LastTimePortion = TodayYYMMDDHHMMSSFF

		' The counter makes up the four decimal places. For example, a counter of 0.0002 appends
		' .0002 to the 13 time digits.
		Return CDec(TodayYYMMDDHHMMSSFF) + Decimal.Round(_UniqueIDCurrency_Counter, 4)

	End Function

	''' <summary>
	'''   Make a unique Number in the specified format using the Next procedure
	''' </summary>
	Public Function UniqueIDNumber() As Double
Start:
		Dim TodayYYMMDDHHMMSSFF As String
		' 12 time digits plus a 3-digit counter give 15 digits, which stays below 2^53, so the
		' Double holds the value exactly.
		TodayYYMMDDHHMMSSFF = Right(Format(Now, "yyMMddHHmmssff"), 12)

		If _UniqueIDNumber_LastTimePortion <> TodayYYMMDDHHMMSSFF Then
			_UniqueIDNumber_Counter = 0
		Else
			_UniqueIDNumber_Counter += 1
			If _UniqueIDNumber_Counter > 999 Then
				' Past 999 the counter is pushed above the limit, so each retry in the same
				' hundredth lands here again. Only a new hundredth resets the counter to 0, so
				' this waits until the clock moves.
				_UniqueIDNumber_Counter = 1000
				GoTo Start
			End If
		End If
		_UniqueIDNumber_LastTimePortion = TodayYYMMDDHHMMSSFF
		UniqueIDNumber = CDbl(TodayYYMMDDHHMMSSFF & Format(_UniqueIDNumber_Counter, "000"))

	End Function

	Public Function AlchemyMergeDirectory(ByVal Directory As String) As String
		Return Directory

	End Function

	''' <summary>
	'''    Make a Product list array for the Product lookup and a parallel array for the diretory
	''' </summary>
	Public Sub AlchemyDirectoryProductList(ByRef ProductList() As String, ByRef ProductDirectoryList() As String, ByRef ProductCount As Short, ByRef FileExtension As String, Optional ByRef BaseDirectory As String = "")
		Dim Directory As String = ""
		Dim TestPath As String
		Dim upperentriestempcache() As String
		Dim Upperentries As Short
		Dim DirIndex As Short
		Dim List As String = ""
		Dim ProductFileListTempcache() As String
		Dim ProductFileList As Short
		Dim x As Short
		Dim x2 As Short

		Try
			upperentriestempcache = {""}
			ProductFileListTempcache = {""}

			ProductCount = 0
			' List collects progress markers only, so the warning shows how far the scan got.
			List += "1"

			If BaseDirectory = "" Then
				Directory = AlchemyDirectoryGet(False, False)
			Else
				Directory = BaseDirectory
			End If

			'Find the teir directories
			List += "files_"
			FileDirectoryFiles(Directory, upperentriestempcache, Upperentries, True)

			'If there is only 1 baseucode directory and its name is LsAlchemy then its the Alchemy instal directory
			'    not the Base LsUnicode directory
			If Upperentries = 1 AndAlso upperentriestempcache(1) = "LsAlchemy" Then
				Directory = Directory & "LsAlchemy\"
				List += "ls_"
				FileDirectoryFiles(Directory, upperentriestempcache, Upperentries, True)
			End If

			List += "List[" & Upperentries & "]_"
			For DirIndex = 1 To Upperentries

				' Folders beginning "LsA" hold no products and are skipped.
				If upperentriestempcache(DirIndex) Like "LsA*" Then Continue For

				TestPath = Directory & upperentriestempcache(DirIndex)
				If FileExtension <> "" Then TestPath += "\*." & FileExtension

				List += DirIndex.ToString & "=" & TestPath & vbLf

				FileDirectoryFiles(TestPath, ProductFileListTempcache, ProductFileList, False)
				List += "+"
				For x = 1 To ProductFileList
					List += x.ToString
					ProductCount += 1
					ReDim Preserve ProductList(ProductCount)
					ReDim Preserve ProductDirectoryList(ProductCount)
					ProductList(ProductCount) = Directory & upperentriestempcache(DirIndex) & "\" & ProductFileListTempcache(x)
					ProductDirectoryList(ProductCount) = Directory & upperentriestempcache(DirIndex) & "\"
				Next
			Next
			List += "x"

			For x2 = 1 To ProductCount
				' Paths are groomed only after the full list has been built.
				ProductList(x2) = FilePathGroom(ProductList(x2), False)
				ProductDirectoryList(x2) = FilePathGroom(ProductDirectoryList(x2), False)
			Next

		Catch ex As Exception

			SystemWarning("AlchemyDirectoryProductList", ex.Message & vbLf & Directory & vbLf & List)

		End Try

	End Sub

End Class

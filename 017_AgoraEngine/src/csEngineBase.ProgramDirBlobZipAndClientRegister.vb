' Resolves and validates the program install folder from registry values, caches a few environment
' checks, and provides blob, zip and client-settings helpers to the rest of the engine. Most
' Boolean functions here return False on success and True on failure or cancel; callers must test
' them that way. Directory getters return paths with a trailing backslash, and SettingsBaseDirGet
' relies on ProgramDirSet storing the settings path as the install path plus "Settings\".
' ClientSystemDataRead must run its initialisation and database open before any ClientFind call it
' makes. The logging flag, Mono check and blob temp folder are each computed once and kept in
' private fields.
Option Compare Binary
Option Explicit On
Option Strict Off

Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Text
Imports System.IO
Imports Ls.Win.Cls
Imports agora.Constants
Imports agora.Controls
Imports agora.GlobalType
Imports agora.Util
Imports Agora.Win
Imports Xceed.Zip

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals
	
	''' <summary>
	''' Directory is ByRef, so a missing trailing backslash is added for the caller too. The result
	''' is True as soon as any one of the marker files exists in the folder.
	''' </summary>
	Function ProgramDirIsValid(ByRef Directory As String) As Boolean
		Dim Temp As String
		
		If Trim(Directory) = "" Then
			Return False
		End If
		
		' A bare drive such as "C:" is left without a backslash.
		If Right(Directory, 1) <> "\" And Right(Directory, 1) <> ":" Then
			Directory = Directory & "\"
		End If
		
		Temp = Directory.ToLower
		' Every "\settings\" segment is collapsed, so a path to the Settings subfolder is checked
		' at its parent: "C:\Agora\Settings" becomes "c:\agora\settings\" and then "c:\agora\".
		Temp = Replace(Temp, "\settings\", "\")
		
		'Quick check, may fail
		If FileExistsCheck(Temp & "LsDeveloper.txt") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "VSetup.exe") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "VSetupSQS.exe") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "LsMaint.exe") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "LsAgAlGn.exe") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "LsExec.exe") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "LsAgXLB.xla") = LS_LIBRARY.FILE_EXISTS Then Return True
		If FileExistsCheck(Temp & "LsAgoWrd.dot") = LS_LIBRARY.FILE_EXISTS Then Return True
		
		' None of the marker files was found.
		Return False
	End Function
	
	'96 Jetwork settings dir
	Function SettingsBaseDirGet() As String
		Dim Directory As String = ""
		Dim Temp As String = ""
		
		' Both directory getters set ec.Logging from the cached registry flag before they read the
		' registry.
		ec.Logging = EngineLoggingIsTurnedOnInRegistry
		RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "JetWorkFileDir", Directory)
		Directory = Trim(Directory)

		' The trailing backslash is added before the cut below, so "D:\Agora\Settings" becomes
		' "D:\Agora\Settings\" and then "D:\Agora\".
		If Right(Directory, 1) <> "\" And Right(Directory, 1) <> ":" And Directory <> "" Then
			Directory = Directory & "\"
		End If
		' The last Len("Settings\") = 9 characters are removed by length alone. This matches the
		' suffix that ProgramDirSet writes.
		If Directory <> "" Then
			' remove Settings\ as it should point to the Agora dir not the Settings dir
			Directory = Left(Directory, Len(Directory) - Len("Settings\"))
		End If
		Return Directory
	End Function
	
	'Returns the app install dir
	Function ProgramDirGet() As String
		Dim Directory As String = ""
		Dim Redone As Boolean
		
		ec.Logging = EngineLoggingIsTurnedOnInRegistry
		If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "ProgInstallDir", Directory) Then
			Redone = True
		End If
		
		Directory = Trim(Directory)
		
		' An empty value stays "" instead of becoming "\".
		If Right(Directory, 1) <> "\" And Right(Directory, 1) <> ":" And Directory <> "" Then
			Directory = Directory & "\"
		End If
		Return Directory
	End Function
	
	'Sets the app install dir
	Sub ProgramDirSet(ByRef Directory As String)
		' Parent keys are created before their child, and both values are committed after that.
		RegCreate(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\", "Vision")
		RegCreate(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\", "Vision\LsAgEg10")
		
		RegCommit(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "ProgInstallDir", Directory)
		' Pass Directory with its trailing backslash. For example, "C:\Agora\" stores
		' "C:\Agora\Settings\", which SettingsBaseDirGet later trims back.
		RegCommit(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "JetWorkFileDir", Directory & "Settings\")
	End Sub
	
	Function EngineLoggingIsTurnedOnInRegistry() As Boolean
		Dim Temp As String = ""
		
		' Only the first call reads the registry. Later calls return the stored result, even if
		' the value has since changed.
		If _EngineLoggingIsTurnedOnInRegistry_AlreadyDone Then
			EngineLoggingIsTurnedOnInRegistry = _EngineLoggingIsTurnedOnInRegistry_LastResult
		Else
			_EngineLoggingIsTurnedOnInRegistry_AlreadyDone = True
			EngineLoggingIsTurnedOnInRegistry = False
			' When RegFind returns True the result stays False. Only a False return has its text
			' tested with IsYes.
			If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "Logging", Temp) Then
				' nothing to be done here
			Else
				EngineLoggingIsTurnedOnInRegistry = IsYes(Temp)
			End If
			_EngineLoggingIsTurnedOnInRegistry_LastResult = EngineLoggingIsTurnedOnInRegistry
		End If
	End Function
	
	Private Function BlobIsFileAlreadyCompressed(ByRef Filename As String) As Boolean
		Dim pos As Short
		On Error Resume Next
		
		'Returns True if it is a known compressed file
		pos = InStrRev(Filename, ".")
		' pos is 0 when the name has no dot, so the result is False. For "Photo.jpg", pos is 6 and
		' the extension "JPG" matches.
		If pos Then
			BlobIsFileAlreadyCompressed = True
			Select Case UCase(Mid(Filename, pos + 1))
				Case "ARC", "ARJ", "B64", "BHX", "CAB", "GZ", "HQX", "LZH", "MIM", "TAR", "TAZ", "TGZ", "TZ", "UU", "UUE", "XXE", "Z", "ZIP", "RAR", "ICE"
					Return True
				' The empty case catches a name that ends in a dot.
				Case "JPEG", "JPG", ""
					Return True
					'Do not have to comprss.. all except "hmp" standards are stored in a compress format
				Case "AVI", "DIVX", "MOV"
					Return True
				Case "MP3", "OGG"
					Return True
			End Select
		End If
		' Extensions not listed, such as "TXT", reset the True set before the Select.
		BlobIsFileAlreadyCompressed = False
	End Function
	
	Function BlobTempDirectory(Optional ByRef CleanUp As Boolean = False) As String
		On Error Resume Next
		' Cleanup deletes the files and removes only the $ folder. Renverex and LsBlob stay.
		' Clearing the cache makes the next call build a new folder.
		If CleanUp Then
			' The cached path ends in a backslash, so "*.*" targets every file inside it. RmDir
			' only succeeds once the folder is empty, and its errors are skipped.
			If _BlobTempDirectoryBaseDir <> "" Then
				KillFile(_BlobTempDirectoryBaseDir & "*.*", False)
				RmDir(_BlobTempDirectoryBaseDir)
				_BlobTempDirectoryBaseDir = ""
			End If
			Return ""
		End If
		
		' MkDir errors on existing folders are ignored by On Error Resume Next. The path is
		' GetTempDir & "Renverex\LsBlob\$<id>\", unique per call of UniqueIDCurrency.
		If _BlobTempDirectoryBaseDir = "" Then
			_BlobTempDirectoryBaseDir = GetTempDir() & "Renverex"
			MkDir(_BlobTempDirectoryBaseDir)
			_BlobTempDirectoryBaseDir = _BlobTempDirectoryBaseDir & "\LsBlob"
			MkDir(_BlobTempDirectoryBaseDir)
			_BlobTempDirectoryBaseDir = _BlobTempDirectoryBaseDir & "\$" & UniqueIDCurrency(True) & "\"
			MkDir(_BlobTempDirectoryBaseDir)
		End If
		
		' Calls return the same cached folder until a CleanUp call clears it.
		BlobTempDirectory = _BlobTempDirectoryBaseDir
	End Function
	
	Function BlobDelete(ByVal Category As Integer, ByVal BlobID As Integer) As Boolean
		Dim sql As String
		
		On Error GoTo ErrorEncountered
		
		' Both values are Integers, so the text is purely numeric. For example, Category 3 and
		' BlobID 12 give "... WHERE Category = 3 AND BlobID = 12".
		sql = "DELETE FROM lasAG_BLOB WHERE Category = " & Category & " AND BlobID = " & BlobID
		ConnectExecuteIDbCommandPrimary(sql, True)
		
		Exit Function
ErrorEncountered: 
		' The result stays False on success and is True only when the delete raised an error.
		BlobDelete = True
		SystemWarning("BlobDelete", "Error " & Err.Number & " " & Err.Description & vbLf & "SQL=" & sql)
	End Function
	
	
	Function BlobRead(ByVal Category As Integer, ByVal BlobID As Integer, ByRef Other As Integer, ByRef FileSize As Integer, ByRef Filename As String, ByRef FileIsStringBuffer As Boolean) As Boolean
		
	End Function
	
	Private Function BlobGetStringFromFile(ByRef Filename As String) As String
		Dim FileNumber As Short
		Dim BlobString As LS_BLOB_STRING_STRUCT
		
		FileNumber = FreeFile
		FileOpen(FileNumber, Filename, OpenMode.Binary)
		' Record number -1 reads from the current position, which is the start of the newly opened
		' file.
		FileGet(FileNumber, BlobString, -1)
		FileClose(FileNumber)
		
		' Any file without the expected format id 9999 yields "" and a warning logged under
		' "BlobRead".
		If BlobString.FormatID <> 9999 Then
			BlobGetStringFromFile = ""
			SystemWarning("BlobRead", "Invalid string buffer blob format id " & BlobString.FormatID)
			Exit Function
		End If
		
		BlobGetStringFromFile = BlobString.Buffer
	End Function
	
	Function BlobUpdate(ByVal Category As Integer, ByVal BlobID As Integer, ByRef Other As Integer, ByRef Filename As String, ByRef FileNameIsStringBuffer As Boolean) As Boolean
		
	End Function
	
	Function BlobSave(ByRef Category As Integer, ByRef Other As Integer, ByRef Filename As String, ByRef BlobID As Integer, ByRef FileNameIsStringBuffer As Boolean) As Boolean
		
	End Function
	
	Function ZipFileCompress(ByRef ZipFileName As String, ByRef BasePath As String, ByRef FilesToProcess As String) As Boolean
		
		Dim ex As System.Exception
		
		Try
			' FilesToProcess may carry a folder and a mask. For example, "C:\Data\*.xml" zips only
			' the top level of "C:\Data" (recurse is False) with the filter "^.*\.xml$". A bare
			' mask falls back to BasePath.
			Dim SourceDir As String = System.IO.Path.GetDirectoryName(FilesToProcess)
			If SourceDir = "" Then SourceDir = BasePath
			Call New ICSharpCode.SharpZipLib.Zip.FastZip().CreateZip(ZipFileName, SourceDir, False, ZipFileMaskToFilter(System.IO.Path.GetFileName(FilesToProcess)))
			
			Return False
		Catch ex
			LogEvent("ZipFileCompress", "Zip error " & ex.Message & vbLf & ZipFileName, LS_LOG_CATEGORY.IS_ERROR)
			Return True
		End Try
	End Function
	
	''' <summary>
	''' Turns a file mask such as "*.xml" into the name filter of FastZip; "" or "*.*" takes all.
	''' </summary>
	Private Function ZipFileMaskToFilter(ByVal Mask As String) As String
		' Regex.Escape turns "*" into "\*" and "?" into "\?", and these are then widened to ".*"
		' and ".". The pattern is anchored at both ends, so "a?.txt" becomes "^a.\.txt$".
		If Mask = "" Or Mask = "*.*" Or Mask = "*" Then Return ""
		Return "^" & System.Text.RegularExpressions.Regex.Escape(Mask).Replace("\*", ".*").Replace("\?", ".") & "$"
	End Function
	
	Function ZipFileUnCompress(ByVal ZipFileName As String, ByVal UnzipToFolder As String, ByRef FilesToProcess As String, Optional ByRef SuppressErrorMessage As Boolean = True) As Boolean
		Dim ex As System.Exception
		
		Try
			' Here FilesToProcess is used whole as the mask, not split into a folder and a name.
			Call New ICSharpCode.SharpZipLib.Zip.FastZip().ExtractZip(ZipFileName, UnzipToFolder, ZipFileMaskToFilter(FilesToProcess))
			
			Return False
		Catch ex
			LogEvent("ZipFileUnCompress", "UnZip error " & ex.Message & vbLf & ZipFileName, LS_LOG_CATEGORY.IS_ERROR)
			' SuppressErrorMessage defaults to True, so the warning box only appears when a caller
			' passes False and the engine is not running silently.
			If Not SuppressErrorMessage And Not ec.SilentRunning Then
				SystemWarning("ZipFileUnCompress", "Error=" & ex.Message)
			End If
			Return True
		End Try
	End Function
	
	Function ZipDirectoryUnCompress(ByVal ZipFileName As String, ByVal UnzipToFolder As String, ByVal BasePath As String) As Boolean
		Dim ex As System.Exception
		
		Try
			' An empty filter extracts every entry.
			Call New ICSharpCode.SharpZipLib.Zip.FastZip().ExtractZip(ZipFileName, UnzipToFolder, "")
			
			Return False
		Catch ex
			LogEvent("ZipFileCompress", "Zip error " & ex.Message & vbLf & ZipFileName, LS_LOG_CATEGORY.IS_ERROR)
			Return True
		End Try
	End Function
	
	Function ZipDirectoryCompress(ByRef ZipFileName As String, ByRef BasePath As String) As Boolean
		
		Dim ex As System.Exception
		
		Try
			' Recurse is True and the filter is empty, so the whole BasePath tree is added.
			Call New ICSharpCode.SharpZipLib.Zip.FastZip().CreateZip(ZipFileName, BasePath, True, "")
			
			Return False
		Catch ex
			LogEvent("ZipFileCompress", "Zip error " & ex.Message & vbLf & ZipFileName, LS_LOG_CATEGORY.IS_ERROR)
			Return True
		End Try
	End Function
	
	Function ZipStringCompress(ByVal Data As String) As Byte()
		
		Dim Data2() As Byte
		
		' UTF-16 bytes are used, two per character. ZipStringDecompress must decode with the same
		' encoding.
		Data2 = System.Text.Encoding.Unicode.GetBytes(Data)
		Dim Packed As New System.IO.MemoryStream
		Using Deflater As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.DeflaterOutputStream(Packed)
			Deflater.Write(Data2, 0, Data2.Length)
		End Using
		' ToArray is read after the Using block because disposing the deflater writes its
		' remaining output. MemoryStream.ToArray still works after the stream has been closed.
		Return Packed.ToArray()
		
	End Function
	
	Function ZipStringDecompress(ByVal Data() As Byte) As String
		
		' Ret is replaced only after CopyTo completes. On any failure, the returned text is
		' decoded from this one-byte starting array rather than from partial output.
		Dim Ret() As Byte = {0}
		
		
		Try
			Dim Unpacked As New System.IO.MemoryStream
			Using Inflater As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(New System.IO.MemoryStream(Data))
				Inflater.CopyTo(Unpacked)
			End Using
			Ret = Unpacked.ToArray()
			
		Catch e As System.Exception
		End Try
		
		Return System.Text.Encoding.Unicode.GetString(Ret)
		
	End Function
	
	Function ClientSetupWindow(Optional ByVal LaunchConnectionWizard As Boolean = False) As Boolean
		
		On Error GoTo ErrorEncountered
		
		' Silent runs never show the window and report True, as a cancel does.
		If ec.SilentRunning Then Return True
		' This is set before ShowDialog so the form can read it when it opens.
		PassWin.BrowseStraightAway = LaunchConnectionWizard
		With FrmSetup.DefInstance
			.ShowDialog()
			' Cancelled is read before Dispose releases the form.
			ClientSetupWindow = .Cancelled
			
			.Dispose()
		End With
		Exit Function
		
ErrorEncountered: 
		SystemWarning("ClientSetupWindow", "Error " & Err.Number & " " & Err.Description)
		ClientSetupWindow = True
	End Function
	
	Function ClientDelete(ByRef Group As String, ByRef KeyID As String) As Boolean
		' The client-store helpers forward to the Jet calls unchanged and pass their results
		' through.
		ClientDelete = JetClientDelete(Group, KeyID)
	End Function
	
	Function ClientDeleteGroup(ByRef Group As String) As Boolean
		ClientDeleteGroup = JetClientDeleteGroup(Group)
	End Function
	
	Sub ClientSetData(ByRef Group As String, ByRef KeyID As String, ByRef DataText As String)
		JetClientSetData(Group, KeyID, DataText, False)
	End Sub
	
	Function ClientSystemDataRead() As Boolean
		Dim Temp As String = ""
		Dim Code As String
		Dim Lan As csEngineConstants.LS_LANGUAGE
		
		Try
			
			' Defaults are set before the database is opened. A failed open (True) returns True
			' without reading any settings.
			ec.Initialize()
			curHTree.Initialize()
			SystemDefaultsSet()
			
			If JetEngineDatabaseOpen() Then
				Return True
			End If
			
			' The logging flags are read first, so the version message below already follows them.
			ClientFind("LS_BUG", "Logging", Temp)
			ec.Logging = IsYes(Temp)
			ClientFind("LS_BUG", "LogMemory", Temp)
			ec.LoggingMemory = IsYes(Temp)
			
			ClientFind("LS_BUG", "LangCheck", Temp)
			ec.LanguageDebug = IsYes(Temp)
			LogMessage("ClientSystemDataRead", "Start LsEngine Version [" & LsEngineVersion() & "]")
			
			ConnectSettingsLoad()
			
			ClientFind("LS_SYS", "LastASCII", ec.LastASCII)
			' The String overload of xif is chosen here. An empty LastASCII falls back to
			' LE_LAST_ASCII.
			ec.LastASCII = xif(ec.LastASCII = "", LE_LAST_ASCII, ec.LastASCII)
			ClientFind("LS_SYS", "DefUserID", ec.DefaultUserID)
			ClientFind("LS_SYS", "AppInstallDir", ec.AppInstallDir)
			
			If Right(ec.AppInstallDir, 1) <> "\" Then
				ec.AppInstallDir = ec.AppInstallDir & "\"
			End If
			
			BrandingIconRemappingLoad()
			
			LangDefaultGet()
			
			Lang.Initialize()
			' Keys are prefixed with the two-digit language number and "_". For example, a
			' language whose value is 3 reads "03_Font", "03_FontFixed" and so on, for every value
			' from ENGLISH to GREEK.
			For Lan = csEngineConstants.LS_LANGUAGE.ENGLISH To csEngineConstants.LS_LANGUAGE.GREEK
				Code = Format(CInt(Lan), "00") & "_"
				
				ClientFind("LS_LAN", Code & "Font", Lang.Item(Lan).Font)
				ClientFind("LS_LAN", Code & "FontFixed", Lang.Item(Lan).FontP)
				ClientFind("LS_LAN", Code & "UserName", Lang.Item(Lan).UserName)
				ClientFind("LS_LAN", Code & "F1CharSet", Temp)
				Lang.Item(Lan).FormulaOneCharSet = ValCurrency(Temp)
				
				ClientSystemDataReadLang(Code & "YesNo", Lang.Item(Lan).YesNo)
				
				FormulaOneCharSetCheckForErrors(Lan)
			Next 
			
			LangDefaultsSet()
			
			Return False
		Catch e As Exception
			' The warning names the full type and method. Any exception ends with True, like a
			' failed open.
			SystemWarning(Me.GetType().FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
			Return True
		End Try
	End Function
	
	Private Sub ClientSystemDataReadLang(ByRef Code As String, ByRef Var As String)
		Dim pos As Short
		
		ClientFind("LS_LAN", Code, Var)
		' Only the first underscore becomes a space, and Var is changed in place. "Yes_No" becomes
		' "Yes No", and "A_B_C" becomes "A B_C".
		pos = InStr(Var, "_")
		If pos Then
			Mid(Var, pos, 1) = " "
		End If
	End Sub
	
	Function ClientFind(ByVal Group As String, ByVal KeyID As String, ByRef DataText As String) As Boolean
		ClientFind = JetClientFind(Group, KeyID, DataText)
	End Function
	
	Function ClientRegisterExists() As Boolean
		Dim Count As Integer
		Dim NoOneSystem As Boolean
		
		' The result is True when the database is already open, under Mono, or when the Access
		' file exists.
		If jet.IsOpen Then Return True
		
		EngineDatabaseInitialize()
		
		'IsMONO Has been tested and works
		If IsMONO Then Return True
		
		' The file is checked up to three times, with a browse prompt after each miss. A True from
		' the browse ends with False, and three misses fall through to the default False.
		For Count = 1 To 3
			If System.IO.File.Exists(jet.AccessFileName) Then
				Return True
			End If
			
			If EngineDatabaseBrowseForDir(True) Then
				Return False
			End If
		Next Count
	End Function
	
	Function ClientRegisterNotInstalled() As Boolean
		Dim Temp As String = ""
		
		' A database that cannot be opened is reported as False, not as "not installed". An
		' Installed value of Yes also falls through to False.
		If JetEngineDatabaseOpen() Then
			Return False
		End If
		
		ClientFind("LS_SYS", "Installed", Temp)
		If Not IsYes(Temp) Then
			LogMessage("ClientRegister", "Installed=No so install required")
			Return True
		End If
	End Function
	
	Sub IsMonoDebug(ByVal text As String, Optional ByVal Caption As String = "MONO")
		If IsMONO Then
			If Not ec.SilentRunning Then
				System.Windows.Forms.MessageBox.Show(text, Caption)
			End If
		End If
	End Sub
	
	Function IsMONO() As Boolean
		Dim monoRuntime As Type
		
		If _IsMONOCheckDone Then
			Return _IsMONOResult
		Else
			_IsMONOCheckDone = True
			
			' Type.GetType returns Nothing for this name outside the Mono runtime. The result is
			' cached after the first call.
			monoRuntime = Type.GetType("Mono.Runtime")
			If Not IsNothing(monoRuntime) Then
				_IsMONOResult = True
			Else
				_IsMONOResult = False
			End If
			
			Return _IsMONOResult
		End If
	End Function
	
	''' <summary>
	''' Both values are evaluated before the call, unlike the If operator. Overload resolution picks
	''' among the three versions by argument types.
	''' </summary>
	Function xif(ByVal Condition As Boolean, ByVal Value1 As Object, ByVal Value2 As Object) As Object
		
		If Condition Then
			xif = Value1
		Else
			xif = Value2
		End If
		
	End Function
	
	Function xif(ByVal Condition As Boolean, ByVal Value1 As String, ByVal Value2 As String) As String
		
		If Condition Then
			xif = Value1
		Else
			xif = Value2
		End If
		
	End Function
	
	''' <summary>
	''' When Condition is False, Value2 is converted from String to Integer under Option Strict Off,
	''' and non-numeric text raises an error.
	''' </summary>
	Function xif(ByVal Condition As Boolean, ByVal Value1 As Integer, ByVal Value2 As String) As Integer
		
		If Condition Then
			xif = Value1
		Else
			xif = Value2
		End If
		
	End Function
	
	Function CreateObjectVbScript(ByRef VbScriptObject As Object, ByRef AllowUI As Boolean) As Boolean
		
		Dim Temp As String = ""
		
		LogMessage("CreateObjectVbScript", "Start")
		CreateObjectVbScript = False
		' This runs before On Error Resume Next, so a failure to create the object reaches the
		' caller. Only the property settings below are tested through Err.
		VbScriptObject = CreateObject("MSScriptControl.ScriptControl")
		
		On Error Resume Next
		
		Err.Clear()
		VbScriptObject.Language = "VBScript"
		VbScriptObject.AllowUI = AllowUI
		
		If Err.Number Then
			LogMessage("ERROR", "CreateObjectVbScript OCX failed")
			CreateObjectVbScript = True
			' The "No" preset keeps the repair prompt on when the setting is absent.
			Temp = "No"
			ClientFind("LS_ALC", "VbScriptSupErr", Temp)
			' Once VbScriptSupErr is Yes, the repair prompt is skipped.
			If Not IsYes(Temp) Then
				Err.Clear()
				If Not ec.SilentRunning Then
					' vbOKCancel (1) plus vbAbortRetryIgnore (2) is 3, the value of vbYesNoCancel,
					' so the box offers Yes, No and Cancel and vbYes can be returned.
					If MsgBox("The VBScript files MSSCRIPT.OCX and VBSCRIPT.DLL may have been unregistered!" & vbLf & "Do you want to try and fix the problem now by registering them?", vbQuestion + vbOKCancel + vbAbortRetryIgnore, BrandingAppNameGet) = vbYes Then
						' Shell does not wait for Regsvr32, so each registration is given five
						' seconds before the next step.
						Shell(GetSystemDir & "Regsvr32.exe " & GetSystemDir & "vbscript.dll", AppWinStyle.NormalFocus)
						Thread.Sleep(5000)
						Shell(GetSystemDir & "Regsvr32.exe " & GetSystemDir & "msscript.ocx", AppWinStyle.NormalFocus)
						Thread.Sleep(5000)
						Err.Clear()
						' The result is reset so that a successful retry reports False. The
						' retried control always gets AllowUI True, whatever was passed.
						CreateObjectVbScript = False
						VbScriptObject = CreateObject("MSScriptControl.ScriptControl")
						VbScriptObject.Language = "VBScript"
						VbScriptObject.AllowUI = True
					End If
				End If
				
				' Err was cleared before the prompt, so this only sees errors from the repair
				' attempt. Declining the repair, or running silently, returns the True set above.
				If Err.Number Then
					LogMessage("ERROR", "Failed to Regsvr32 OCX")
					CreateObjectVbScript = True
					If Not ec.SilentRunning Then
						' vbDefaultButton2 makes No the default answer.
						If MsgBox("Sorry," & " but there still seems to be a problem with vbScript." & vbLf & TranslateMes("@DONT_SHOW_MSG", Nothing, Nothing, Nothing, Nothing, Nothing), vbYesNo + vbDefaultButton2, BrandingAppNameGet) = vbYes Then
							ClientSetData("LS_ALC", "VbScriptSupErr", "Yes")
						End If
					End If
				End If
			End If
		End If
		
		LogMessage("CreateObjectVbScript", "End")
	End Function
End Class

' Maps user-typed language keywords to engine language values and reads and writes a
' single-sign-on flag in the Windows registry. RegFind reads values through the managed Registry
' class, while RegCreate and RegCommit call the advapi32 functions declared below, with a hive
' constant as the root handle. UserLansaRioGlobalSecurityEnabled and
' UserLansaRioGlobalSecurityEnabledSet share one value under HKEY_LOCAL_MACHINE. The helpers
' report errors with True or nonzero results, not exceptions; only the setter throws.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports Agora.Engine

Public Class csUserSingleSignOn

    Private _Agora As csAgora
	
	''' <summary>
	''' The members without values count on from IS_ACTIVE, so INVALID_USER_MAPPING is 2 and
	''' MORE_THAN_ONE_GLOBAL_SECURITY_SERVICE_PRESENT is 6, leaving 7 and 8 unused before
	''' IS_CANCELLED.
	''' </summary>
	Public Enum LS_USER_SINGLE_SIGNON
		IS_INACTIVE = 0
		IS_ACTIVE = 1
		INVALID_USER_MAPPING
		USER_NOT_MAPPED
		USER_NOT_MAPPED_BUT_ADMIN
		USER_MAPPED_BUT_DOES_NOT_HAVE_ADMIN_RIGHTS
		MORE_THAN_ONE_GLOBAL_SECURITY_SERVICE_PRESENT
		IS_CANCELLED = 9
	End Enum
	
	'8 Win Windows 64-bit platforms the most common values for constants are:
	'static const DWORD HKEY_CLASSES_ROOT =                0x80000000;
	'static const DWORD HKEY_CURRENT_USER =                0x80000001;
	'static const DWORD HKEY_LOCAL_MACHINE =               0x80000002;
	'static const DWORD HKEY_USERS =                       0x80000003;
	'static const DWORD HKEY_PERFORMANCE_DATA =            0x80000004;
	'static const DWORD HKEY_CURRENT_CONFIG =              0x80000005;
	'static const DWORD HKEY_DYN_DATA =                    0x80000006;

	Private Const LS_WIN_REG_HKEY_LOCAL_MACHINE As Integer = &H80000002
	''' <summary>
	''' These are the only two hive values RegFind recognises, and RegCreate and RegCommit pass them
	''' to RegOpenKeyEx as predefined root handles.
	''' </summary>
	Private Const LS_WIN_REG_HKEY_CURRENT_USER As Integer = &H80000001
	
	'
	' Access rights specific to the key.
	'
	
	Private Const LS_WIN_REG_KEY_QUERY_VALUE As Short = &H1
	''' <summary>
	''' RegCreate asks only for KEY_CREATE_SUB_KEY (&amp;H4) and RegCommit only for KEY_SET_VALUE
	''' (&amp;H2), so each call requests only the right it uses.
	''' </summary>
	Private Const LS_WIN_REG_KEY_SET_VALUE As Short = &H2
	Private Const LS_WIN_REG_KEY_CREATE_SUB_KEY As Short = &H4
	Private Const LS_WIN_REG_KEY_ENUMERATE_SUB_KEYS As Short = &H8
	Private Const LS_WIN_REG_KEY_NOTIFY As Short = &H10
	Private Const LS_WIN_REG_KEY_CREATE_LINK As Short = &H20
	
	Private Const LS_WIN_REG_SYNCHRONIZE As Integer = &H100000

	'/*
	' * Interface Reserved KeyBits
	' */
	Private Const LS_WIN_REG_STANDARD_RIGHTS_ALL As Integer = &H1F0000
	Private Const LS_WIN_REG_KEY_ALL_ACCESS As Boolean = (LS_WIN_REG_STANDARD_RIGHTS_ALL Or LS_WIN_REG_KEY_QUERY_VALUE Or LS_WIN_REG_KEY_SET_VALUE Or LS_WIN_REG_KEY_CREATE_SUB_KEY Or LS_WIN_REG_KEY_ENUMERATE_SUB_KEYS Or LS_WIN_REG_KEY_NOTIFY Or LS_WIN_REG_KEY_CREATE_LINK) And Not LS_WIN_REG_SYNCHRONIZE
	
	'Value types
	Private Const LS_WIN_REG_READ_CONTROL As Integer = &H20000
	Private Const LS_WIN_REG_STANDARD_RIGHTS_READ As Integer = (LS_WIN_REG_READ_CONTROL)
	Private Const LS_WIN_REG_KEY_READ As Boolean = (LS_WIN_REG_STANDARD_RIGHTS_READ Or LS_WIN_REG_KEY_QUERY_VALUE Or LS_WIN_REG_KEY_ENUMERATE_SUB_KEYS Or LS_WIN_REG_KEY_NOTIFY) And Not LS_WIN_REG_SYNCHRONIZE
	
	''' <summary>
	''' These bind to the ANSI entry points, so String arguments are marshalled as ANSI text, and
	''' handles are held as 32-bit Integers.
	''' </summary>
	Declare Function RegOpenKeyEx Lib "advapi32.dll"  Alias "RegOpenKeyExA"(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As  Integer
	Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
	Declare Function RegQueryValueExString Lib "advapi32.dll"  Alias "RegQueryValueExA"(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
	Declare Function RegCreateKey Lib "advapi32.dll"  Alias "RegCreateKeyA"(ByVal hKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
	Declare Function RegSetValueEx Lib "advapi32.dll"  Alias "RegSetValueExA"(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpData As String, ByVal cbData As Integer) As Integer

    Friend Sub Initialize(ByRef pAgora As csAgora)

        _Agora = pAgora

    End Sub

	''' <summary>
	''' Returns True when the key or the value is absent and False when found, so callers treat True
	''' as "not found"; RValue is cleared first, so it is empty on every not-found path.
	''' </summary>
	Function RegFind(ByRef HKEY_CONST As Integer, ByRef Directory As String, ByRef KeyName As String, ByRef RValue As String) As Boolean

		Dim Regkey As RegistryKey = Nothing

		RValue = ""

		' Any other hive value leaves Regkey as Nothing and is reported as not found.
		Select Case HKEY_CONST
			Case LS_WIN_REG_HKEY_LOCAL_MACHINE
				' Opened read-only; OpenSubKey gives Nothing when Directory does not exist.
				Regkey = Registry.LocalMachine.OpenSubKey(Directory, False)
				
			Case LS_WIN_REG_HKEY_CURRENT_USER
				Regkey = Registry.CurrentUser.OpenSubKey(Directory, False)
				
		End Select

		If Regkey Is Nothing Then
			RegFind = True
		Else
			RegFind = False
			
			If Regkey.GetValue(KeyName) Is Nothing Then
				RegFind = True
			Else
				RegFind = False
				' CStr turns non-string values into text, for example a DWORD of 5 becomes "5".
				RValue = CStr(Regkey.GetValue(KeyName))
			End If
			Regkey.Close()
		End If

	End Function
	
	''' <summary>
	''' Returns -1 if Directory cannot be opened with create rights, otherwise the Win32 status from
	''' RegCreateKey, where 0 means the subkey now exists.
	''' </summary>
	Function RegCreate(ByRef HKEY_CONST As Integer, ByRef Directory As String, ByRef KeyName As String) As Short
		Dim RegKey_ As Integer
		Dim Ret_ As Integer
		Dim KeyResult As Integer
		Dim Value_ As Integer
		
		If RegOpenKeyEx(HKEY_CONST, Directory, 0, LS_WIN_REG_KEY_CREATE_SUB_KEY, RegKey_) <> 0 Then
			RegCreate = -1
		Else
			Value_ = 1
			RegCreate = RegCreateKey(RegKey_, KeyName, KeyResult)
			' The new key's handle is released at once; only creation matters here.
			If RegCreate = 0 Then Ret_ = RegCloseKey(KeyResult)
		End If
		
		' Close the register
		Ret_ = RegCloseKey(RegKey_)
		
	End Function
	''' <summary>
	''' Returns True on failure, either when Directory cannot be opened for writing or when
	''' RegSetValueEx returns a nonzero status.
	''' </summary>
	Function RegCommit(ByRef HKEY_CONST As Integer, ByRef Directory As String, ByRef KeyName As String, ByRef RValue As String) As Boolean
		Dim RegKey_ As Integer
		Dim Ret_ As Integer
		Dim Value_ As Integer
		
		If RegOpenKeyEx(HKEY_CONST, Directory, 0, LS_WIN_REG_KEY_SET_VALUE, RegKey_) <> 0 Then
			RegCommit = True
		Else
			Value_ = 1
			' Type 1 is REG_SZ, so the value is stored as a string; the size passed is the
			' character count of RValue.
			RegCommit = RegSetValueEx(RegKey_, KeyName, 0, Value_, RValue, Len(RValue)) <> 0
		End If
		
		' Close the register
		Ret_ = RegCloseKey(RegKey_)
		
	End Function
	''' <summary>
	''' A missing key or value gives DefaultValueIfNotFound; a value that is present is True only if
	''' its first character is Y in either case.
	''' </summary>
	Function UserLansaRioGlobalSecurityEnabled(ByVal DefaultValueIfNotFound As Boolean) As Boolean
		Dim RValue As String
		Dim RValueBoo As Boolean
		
		RValue = ""
		RValueBoo = False
		
		If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "LansaRioGlobalSecurityEnabled", RValue) Then
			UserLansaRioGlobalSecurityEnabled = DefaultValueIfNotFound
		Else
			' "yes" and "Y" give True, "No" gives False, and " Y" gives False because Left takes
			' the space and Trim leaves an empty string.
			If UCase(Trim(Left(RValue, 1))) = "Y" Then
				UserLansaRioGlobalSecurityEnabled = True
			Else
				UserLansaRioGlobalSecurityEnabled = False
			End If
		End If
		
	End Function
	''' <summary>
	''' Builds an eight-digit hex check string from two character-code sums; an empty ID gives
	''' "00000000".
	''' </summary>
	Private Function UserLansaRioGlobalSecurityCRC(ByVal UniqueGlobalSecurityID As String) As String
		
		Dim I As Integer
		Dim CRCLow As Integer
		Dim CRCHigh As Integer
		
		UserLansaRioGlobalSecurityCRC = ""
		
		' CRCLow subtracts and CRCHigh adds the 1-based position to each character code, so
		' reordered characters give a different result.
		For I = 1 To Len(UniqueGlobalSecurityID)
			CRCLow = CRCLow + Asc(Mid(UniqueGlobalSecurityID, I, 1)) - I
			CRCHigh = CRCHigh + Asc(Mid(UniqueGlobalSecurityID, I, 1)) + I
			
		Next 
		
		' For "AB": CRCLow = (65-1)+(66-2) = 128 = &H80 and CRCHigh = (65+1)+(66+2) = 134 = &H86,
		' giving "00800086"; Right keeps only the last four hex digits of each sum.
		UserLansaRioGlobalSecurityCRC = Right("0000" & Hex(System.Math.Abs(CRCLow)), 4) & Right("0000" & Hex(System.Math.Abs(CRCHigh)), 4)
		
	End Function

	''' <summary>
	''' Writes under HKEY_LOCAL_MACHINE, which needs rights to set values there; a failed write
	''' raises InvalidOperationException, not a return flag.
	''' </summary>
	Sub UserLansaRioGlobalSecurityEnabledSet(ByVal Value As Boolean)
		Dim hkey As Integer
		Dim app_name As String
		hkey = LS_WIN_REG_HKEY_LOCAL_MACHINE
		app_name = "Software\Vision\LsAgEg10"
		
		' The value is written as "Yes" or "No", which matches the first-letter test in
		' UserLansaRioGlobalSecurityEnabled.
		If RegCommit(hkey, app_name, "LansaRioGlobalSecurityEnabled", IIf(Value, "Yes", "No")) Then
			Throw New InvalidOperationException("Unable to write the LansaRioGlobalSecurityEnabled registry value.")
		End If
		
	End Sub

    ''' <summary>
    ''' Returns False when the keyword is recognised and Language has been set, and True when it is
    ''' not recognised, in which case Language is left unchanged.
    ''' </summary>
    Public Function LangCodePageConvert(ByVal Keyword As String, ByRef Language As csEngineConstants.LS_LANGUAGE) As Boolean

        ' Apostrophes and all spaces are removed and the text is uppercased, so " en-gb " becomes
        ' "EN-GB" and "'de'" becomes "DE".
        Dim ConvertTo As String = Replace(Trim(Replace(Keyword.ToUpper, "'", "")), Space(1), "")
        LangCodePageConvert = False

        ' NB You need to approve every language you pass so it can be checked at a higher level!
        Select Case ConvertTo
            ' Exact codes are tried first; numeric forms run 0 to 15, with two-digit forms only
            ' for 00 to 09.
            Case "0", "00", "ENGLISH", "EN", "EN-US", "EN-AU", "EN-GB"
                Language = csEngineConstants.LS_LANGUAGE.ENGLISH
            Case "1", "01", "JAPANESE", "JA", "JP"
                Language = csEngineConstants.LS_LANGUAGE.JAPANESE
            Case "2", "02", "SPANISH", "Español".ToUpper, "ES"
                Language = csEngineConstants.LS_LANGUAGE.SPANISH
            Case "3", "03", "GERMAN", "Deutsch".ToUpper, "DE"
                Language = csEngineConstants.LS_LANGUAGE.GERMAN
            Case "4", "04", "FRENCH", "Français".ToUpper, "FR"
                Language = csEngineConstants.LS_LANGUAGE.FRENCH
            Case "5", "05", "ITALIAN", "Italiano".ToUpper, "IT"
                Language = csEngineConstants.LS_LANGUAGE.ITALIAN
            Case "6", "06", "CHINESE_S", "CHS", "ZH-CHS", "ZH-CN"
                Language = csEngineConstants.LS_LANGUAGE.CHINESE_S
            Case "7", "07", "CHINESE_T", "CHT", "ZH-TW", "ZH-CHT", "ZH-HK"
                Language = csEngineConstants.LS_LANGUAGE.CHINESE_T
            Case "8", "08", "KOREAN", "KR", "KO"
                Language = csEngineConstants.LS_LANGUAGE.KOREAN
            Case "9", "09", "INDONESIAN", "ID"
                Language = csEngineConstants.LS_LANGUAGE.INDONESIAN
            Case "10", "GREEK", "EL"
                Language = csEngineConstants.LS_LANGUAGE.GREEK
            Case "11", "PORTUGUESE", "PT"
                Language = csEngineConstants.LS_LANGUAGE.PORTUGUESE
            Case "12", "OTHER_1", "O1"
                Language = csEngineConstants.LS_LANGUAGE.OTHER_1
            Case "13", "OTHER_2", "O2"
                Language = csEngineConstants.LS_LANGUAGE.OTHER_2
            Case "14", "OTHER_3", "O3"
                Language = csEngineConstants.LS_LANGUAGE.OTHER_3
            Case "15", "OTHER_4", "O4"
                Language = csEngineConstants.LS_LANGUAGE.OTHER_4
            Case Else
                ' Prefix fallback for regional tags not listed above, for example "EN-NZ" gives
                ' ENGLISH and "ZH-CHT-X" gives CHINESE_S because "ZH-C*" matches before "ZH-T*" is
                ' tried; "ZH-SG" matches nothing.
                Select Case True
                    Case ConvertTo Like "EN*"
                        Language = csEngineConstants.LS_LANGUAGE.ENGLISH
                    Case ConvertTo Like "JP*", ConvertTo Like "JA*"
                        Language = csEngineConstants.LS_LANGUAGE.JAPANESE
                    Case ConvertTo Like "ES*"
                        Language = csEngineConstants.LS_LANGUAGE.SPANISH
                    Case ConvertTo Like "DE*"
                        Language = csEngineConstants.LS_LANGUAGE.GERMAN
                    Case ConvertTo Like "FR*"
                        Language = csEngineConstants.LS_LANGUAGE.FRENCH
                    Case ConvertTo Like "IT*"
                        Language = csEngineConstants.LS_LANGUAGE.ITALIAN
                    Case ConvertTo Like "ZH-C*"
                        Language = csEngineConstants.LS_LANGUAGE.CHINESE_S
                    Case ConvertTo Like "ZH-T*"
                        Language = csEngineConstants.LS_LANGUAGE.CHINESE_T
                    Case ConvertTo Like "KO*"
                        Language = csEngineConstants.LS_LANGUAGE.KOREAN
                    Case ConvertTo Like "ID*"
                        Language = csEngineConstants.LS_LANGUAGE.INDONESIAN
                    Case ConvertTo Like "EL*"
                        Language = csEngineConstants.LS_LANGUAGE.GREEK
                    Case ConvertTo Like "PT*"
                        Language = csEngineConstants.LS_LANGUAGE.PORTUGUESE
                    Case Else
                        ' Unrecognised keyword, so Language keeps whatever value the caller passed
                        ' in.
                        Return True
                End Select

                ' A prefix match counts as success, the same as the exact cases, which return the
                ' False set at the start.
                Return False

        End Select

    End Function

End Class

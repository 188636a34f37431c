' Reads and writes rows of the Jet configuration table, maps language keywords to LS_LANGUAGE
' values, and supplies string and date helpers that depend on language. JetConfigSetData works out
' whether to update or insert, and it leaves _JetConfigDR closed. JetConfigTransfer then steps
' through whatever reader is open in _JetConfigDR, and JetConfigGroupEof reports when that reader
' has closed. LangDefaultSet and LangDefaultGet keep ec.Translation in a client setting as a
' two-digit string, and LangCodePageConvert accepts that form. The UniCode string helpers count
' plain characters and take 1-based positions, like VB's Len and Mid.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Math
Imports System.IO
Imports Xceed.Zip
Imports Xceed.FileSystem
Imports Xceed.Compression


Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    '-
    '- Jet Config table
    '-


    '----------------------------------------------
    Public Function JetConfigTransfer() As Boolean
        '----------------------------------------------
        _JetConfigGroup = ""
        ' All five fields are cleared first, so once the rows run out callers see empty strings
        ' rather than the previous row.
        _JetConfigType = ""
        _JetConfigCode = ""
        _JetConfigValue = ""
        _JetConfigDescription = ""
        ' The result is inverted: False means a row was loaded, and True means the end was
        ' reached.
        If _JetConfigDR.Read Then
            _JetConfigGroup = RTrim(_JetConfigDR(0))
            _JetConfigType = RTrim(_JetConfigDR(1))
            _JetConfigCode = RTrim(_JetConfigDR(2))
            _JetConfigValue = RTrim(_JetConfigDR(3))
            _JetConfigDescription = RTrim(_JetConfigDR(4))
            Return False
        Else
            ' Closing at end of data is what makes JetConfigGroupEof report True afterwards.
            sql_IDataReaderClose(_JetConfigDR)
            Return True
        End If
    End Function


    '------------------------------------------
    Public Function JetConfigGroupEof() As Boolean
        '------------------------------------------
        Try
            ' If the reader is Nothing, IsClosed throws, and the Catch treats that as end of data.
            JetConfigGroupEof = _JetConfigDR.IsClosed
        Catch
            JetConfigGroupEof = True
        End Try
    End Function


    '------------------------------------------------
    Public Function JetConfigGroupMoveNext() As Boolean
        '------------------------------------------------
        JetConfigTransfer()
    End Function


    '-----------------------------------------------------------------------------------------------
    Public Function JetConfigSetData(ByVal Group As String, ByVal xType As String, ByVal Code As String, ByVal Description As String, ByVal DataText As String) As Boolean
        '-----------------------------------------------------------------------------------------------
        'Returns True on error
        Dim SQL As String = "", RowsUpdated As Integer
        ' Returns True on any failure, including a failed open, an over-long key field, an
        ' exception, or no affected row.
        Dim Parameter1 As IDbDataParameter, Parameter2 As IDbDataParameter, Parameter3 As IDbDataParameter, Parameter4 As IDbDataParameter, Parameter5 As IDbDataParameter

        Dim SearchSQL As String
        Try
            'Security check
            If Not jet.IsOpen Then
                ' JetEngineDatabaseOpen also returns True on failure, so that failure is passed
                ' straight back to the caller.
                If JetEngineDatabaseOpen() Then Return True
            End If
            '....all parameters must be no longer than the column widths
            '....so that sql does not truncate data in the table
            If Len(Group.Trim) > 12 Then
                ' Limits are checked on the trimmed values: Group 12, Type 12, Code 30,
                ' Description 60. DataText has no limit here.
                SystemWarning("LsJet", "Group name is too long in JetConfigSetData [" & Group & "]")
                Return True
            End If
            If Len(xType.Trim) > 12 Then
                SystemWarning("LsJet", "Code name is too long in JetConfigSetData [" & xType & "]")
                Return True
            End If
            If Len(Code.Trim) > 30 Then
                SystemWarning("LsJet", "Code name is too long in JetConfigSetData [" & Code & "]")
                Return True
            End If
            If Len(Description.Trim) > 60 Then
                SystemWarning("LsJet", "Description name is too long in JetConfigSetData [" & Description & "]")
                Return True
            End If
            ' The key values are placed into the WHERE text through sql_Quote, not through
            ' parameters. The same clause is reused for the existence check and for the UPDATE.
            SearchSQL = "WHERE [##GROUP##]='" & sql_Quote(Group.Trim) & "'" _
                     & " AND [##TYPE##] ='" & sql_Quote(xType.Trim) & "'" _
                     & " AND [##CODE##] ='" & sql_Quote(Code.Trim) & "'"
            SQL = "SELECT * FROM [##Config##] " & SearchSQL
            SQL = sql_StoreFilter(SQL)
            ' Any reader still open from an earlier enumeration is dropped, because _JetConfigDR
            ' is reused for the existence check.
            sql_IDataReaderClose(_JetConfigDR)
            _JetConfigDR = sql_IDataReaderOpen(jet.db.IdbConnection, SQL)
            ' If a row already exists for this Group/Type/Code, it is updated in place. Otherwise
            ' a new row is inserted.
            If _JetConfigDR.Read Then
                SQL = "UPDATE [##Config##]" _
                    & " SET [##GROUP##] = @p1, [##TYPE##] = @p2, [##CODE##] = @p3, [##Text##] = @p4, [##Description##] = @p5 " _
                    & SearchSQL
                SQL = sql_StoreFilter(SQL)
            Else
                ' No column list is given, so the five values fill the table's columns in table
                ' order. @p1 to @p5 must match that layout.
                SQL = "INSERT INTO [##Config##]" _
                    & " VALUES(" _
                    & " @p1, @p2, @p3, @p4, @p5" _
                    & " )"
                SQL = sql_StoreFilter(SQL)
            End If
            ' The check reader is closed before the command is run on the same connection.
            sql_IDataReaderClose(_JetConfigDR)
            jet.db.IdbCommand.CommandText = SQL
            'MDB prepare command mode
            Parameter1 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p1", "GROUP", "", System.Data.DbType.String, True)
            Parameter2 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p2", "TYPE", "", System.Data.DbType.String, False)
            Parameter3 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p3", "CODE", "", System.Data.DbType.String, False)
            Parameter4 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p4", "Text", "", System.Data.DbType.String, False)
            Parameter5 = sql_IDbParameterAdd(jet.db.IdbCommand, "@p5", "Description", "", System.Data.DbType.String, False)
            Parameter1.Value = Group.Trim
            Parameter2.Value = xType.Trim
            Parameter3.Value = Code.Trim
            'Data text can have potentially significant leading spaces.
            Parameter4.Value = RTrim(DataText)
            Parameter5.Value = Description.Trim
            RowsUpdated = jet.db.IdbCommand.ExecuteNonQuery
            ' ExecuteNonQuery returns the affected row count. For example, 1 gives False (success)
            ' and 0 gives True (error).
            JetConfigSetData = RowsUpdated = 0
        Catch ex As Exception
            ' The reader is closed here as well, so a failure part way through does not leave it
            ' open.
            sql_IDataReaderClose(_JetConfigDR)
            SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message & SQL)
            Return True
        End Try
    End Function


    '--------------------------------------------------------------------------------------------------
    Public Function LangCodePageConvert(ByVal Keyword As String, ByRef Language As LS_LANGUAGE) As Boolean
        '--------------------------------------------------------------------------------------------------
        'RETURNS TRUE ON An ERROR
        Dim LanguageKeyword As String = Replace(Trim(Replace(Keyword.ToUpper, "'", "")), Space(1), "")

        ' On failure the ByRef Language is left as it was, and only True is returned.
        LangCodePageConvert = False
        ' The keyword has been uppercased, stripped of apostrophes and trimmed, and all spaces
        ' removed. For example, "'en-us'" becomes "EN-US" and "zh cn" becomes "ZH-CN".
        Select Case LanguageKeyword
            ' Numeric codes 0 to 9 also accept a zero-padded form, which matches what
            ' LangDefaultSet writes with "00".
            Case "0", "00", "ENGLISH", "EN", "EN-US", "EN-AU", "EN-GB"
                Language = LS_LANGUAGE.ENGLISH
            Case "1", "01", "JAPANESE", "JA", "JP"
                Language = LS_LANGUAGE.JAPANESE
            ' The accented native name is uppercased at run time, so the normalized keyword
            ' "ESPAÑOL" matches.
            Case "2", "02", "SPANISH", "Español".ToUpper, "ES"
                Language = LS_LANGUAGE.SPANISH
            Case "3", "03", "GERMAN", "Deutsch".ToUpper, "DE"
                Language = LS_LANGUAGE.GERMAN
            Case "4", "04", "FRENCH", "Français".ToUpper, "FR"
                Language = LS_LANGUAGE.FRENCH
            Case "5", "05", "ITALIAN", "Italiano".ToUpper, "IT"
                Language = LS_LANGUAGE.ITALIAN
            Case "6", "06", "CHINESE_S", "CHS", "ZH-CHS", "ZH-CN"
                Language = LS_LANGUAGE.CHINESE_S
            Case "7", "07", "CHINESE_T", "CHT", "ZH-TW", "ZH-CHT", "ZH-HK"
                Language = LS_LANGUAGE.CHINESE_T
            Case "8", "08", "KOREAN", "KR", "KO"
                Language = LS_LANGUAGE.KOREAN
            Case "9", "09", "INDONESIAN", "ID"
                Language = LS_LANGUAGE.INDONESIAN
            ' From 10 upward only the bare number matches. For example, "010" falls through to the
            ' prefix checks and fails.
            Case "10", "GREEK", "EL"
                Language = LS_LANGUAGE.GREEK
            Case "11", "PORTUGUESE", "PT"
                Language = LS_LANGUAGE.PORTUGUESE
            Case "12", "OTHER_1", "O1"
                Language = LS_LANGUAGE.OTHER_1
            Case "13", "OTHER_2", "O2"
                Language = LS_LANGUAGE.OTHER_2
            Case "14", "OTHER_3", "O3"
                Language = LS_LANGUAGE.OTHER_3
            Case "15", "OTHER_4", "O4"
                Language = LS_LANGUAGE.OTHER_4
            ' "DEFAULT" is matched exactly before the prefix checks, so it maps to the current
            ' translation and not to German through "DE*".
            Case "DEFAULT"
                Language = ec.Translation
            Case Else
                ' Unlisted variants fall back to a prefix match. For example, "EN-NZ" gives
                ' English, while "ZH-SG" matches neither Chinese prefix and returns True.
                Select Case True
                    Case LanguageKeyword Like "EN*"
                        Language = LS_LANGUAGE.ENGLISH
                    Case LanguageKeyword Like "JP*", LanguageKeyword Like "JA*"
                        Language = LS_LANGUAGE.JAPANESE
                    Case LanguageKeyword Like "ES*"
                        Language = LS_LANGUAGE.SPANISH
                    Case LanguageKeyword Like "DE*"
                        Language = LS_LANGUAGE.GERMAN
                    Case LanguageKeyword Like "FR*"
                        Language = LS_LANGUAGE.FRENCH
                    Case LanguageKeyword Like "IT*"
                        Language = LS_LANGUAGE.ITALIAN
                    Case LanguageKeyword Like "ZH-C*"
                        Language = LS_LANGUAGE.CHINESE_S
                    Case LanguageKeyword Like "ZH-T*"
                        Language = LS_LANGUAGE.CHINESE_T
                    Case LanguageKeyword Like "KO*"
                        Language = LS_LANGUAGE.KOREAN
                    Case LanguageKeyword Like "ID*"
                        Language = LS_LANGUAGE.INDONESIAN
                    Case LanguageKeyword Like "EL*"
                        Language = LS_LANGUAGE.GREEK
                    Case LanguageKeyword Like "PT*"
                        Language = LS_LANGUAGE.PORTUGUESE
                    Case Else
                        Return True
                End Select
        End Select
    End Function


    '-----------------------------
    Public Sub LangDefaultSet()
        '-----------------------------
        ClientSetData("LS_LAN", "Default", Format(ec.Translation, "00"))
    End Sub


    '-----------------------------
    Public Sub LangDefaultGet()
        '-----------------------------
        Dim S As String = ""

        ' Reads the string stored by LangDefaultSet, such as "03", which converts to 3 and becomes
        ' the current translation.
        ClientFind("LS_LAN", "Default", S)
        Lang.Default_Renamed = CShort(ValCurrency(S))
        ec.Translation = Lang.Default_Renamed
    End Sub


    '----------------------------------------------------------------------------------------------------
    Public Function LangConvDateDay(ByVal WeekDaySun1ToSat7 As Short, ByVal ShortFormat As Boolean) As String
        '----------------------------------------------------------------------------------------------------
        If ShortFormat Then
            ' Choose is 1-based, so 1 gives Sunday and 7 gives Saturday. An index outside 1 to 7
            ' makes Choose return Nothing.
            LangConvDateDay = Choose(WeekDaySun1ToSat7, "Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat")
        Else
            ' Full day names go through TranslateMes as "@"-prefixed keys, so the text comes out
            ' in the active translation.
            LangConvDateDay = TranslateMes("@" & Choose(WeekDaySun1ToSat7, "SUNDAY", "MONDAY", "TUESDAY", "WEDNESDAY", "THURSDAY", "FRIDAY", "SATURDAY"))
        End If
    End Function


    '---------------------------------------------------------------------------------------------
    Public Function LangConvDateMonth(ByVal Month1to12 As Short, ByVal ShortFormat As Boolean) As String
        '---------------------------------------------------------------------------------------------
        If ShortFormat Then
            ' Choose picks by 1-based month. A value outside 1 to 12 gives Nothing.
            LangConvDateMonth = Choose(Month1to12, "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec")
        Else
            LangConvDateMonth = Choose(Month1to12, "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec")
        End If
    End Function


    '------------------------------------------------
    Public Function OEMtoANSI(ByVal OEMStr As String) As String
        '-------------------------------------------------
        OEMtoANSI = OEMStr
    End Function


    '-------------------------------------------------
    Public Function ANSItoOEM(ByVal AnsiStr As String) As String
        '-------------------------------------------------
        ANSItoOEM = AnsiStr
    End Function


    '-------------------------------------------------------------------
    Public Function ConvDateAllLanguages(ByVal DateValue As String) As DateTime
        '-------------------------------------------------------------------
        'In Japanese vbshortdate is like mm.dd.yy but thet doesn't convert
        'So it's converted here
        Dim S As String
        ' The string is tried as given first. If that fails, dots become dashes, so "12.31.99" is
        ' tried as "12-31-99".
        If IsDate(DateValue) Then
            ' The string is converted to DateTime using the current culture.
            ConvDateAllLanguages = DateValue
        Else
            S = Replace(DateValue, ".", "-")
            If IsDate(S) Then
                ConvDateAllLanguages = S
            Else
                ' A string that cannot be parsed either way returns the LE_DATE_IS_NULL marker
                ' instead of throwing.
                ConvDateAllLanguages = LE_DATE_IS_NULL
            End If
        End If
    End Function


    '------------------------------------------------------------------------------
    Public Function UniCodeStringLimitLength(ByVal Text As String, ByVal Length As Integer) As String
        '------------------------------------------------------------------------------
        'Pass in the widest string that will be a perfectly ordinary string, not a stream
        UniCodeStringLimitLength = Text
        ' Empty text, or a Length below 1, is returned unchanged and not truncated.
        If Text = "" Or Length < 1 Then
            'do nothing
        Else
            ' Only text longer than Length is cut. For example, "ABCDEF" with Length 4 becomes
            ' "ABCD".
            If UniCodeStringLen(Text) > Length Then
                'if the ascii chars are too long then truncate it
                UniCodeStringLimitLength = UniCodeStringMid(Text, 1, Length)
            End If
        End If
    End Function


    '-------------------------------------------------------------------------------------
    Public Function UniCodeStringMid(ByVal Text As String, ByVal Start As Integer, ByRef Length As Integer) As String
        '-------------------------------------------------------------------------------------
        'Return the substring
        '-------------------------------------------------------------------------------------
        If Text = "" Or Start < 1 Or Length < 1 Then
            ' Empty text, Start below 1 or Length below 1 gives "". A Start past the end also
            ' gives "", through Mid.
            UniCodeStringMid = ""
        Else
            UniCodeStringMid = Mid(Text, Start, Length)
        End If
    End Function


    '----------------------------------------------------------
    Public Function UniCodeStringLen(ByVal Text As String) As Integer
        '----------------------------------------------------------
        'VB version just returns the length
        '----------------------------------------------------------
        If Text = "" Then
            ' Nothing compares equal to "" in VB, so a Nothing string counts as 0.
            UniCodeStringLen = 0
        Else
            UniCodeStringLen = Len(Text)
        End If
    End Function


    '-------------------------------------------------------------------------------------
    Public Sub UniCodeStringSetMid(ByRef Text As String, ByRef Start As Integer, ByRef Length As Integer, ByRef ReplaceText As String)
        '-------------------------------------------------------------------------------------
        'Replace the Mid section
        '-------------------------------------------------------------------------------------
        If Text = "" Or Start < 1 Or Length < 1 Then
            ' Invalid arguments clear Text completely; they do not leave it as it was.
            Text = ""
        Else
            ' A Start past the end leaves Text unchanged. The Mid statement never changes the
            ' length: "ABCDEF" with Start 3, Length 2 and "XYZ" becomes "ABXYEF".
            If Start <= Len(Text) Then
                Mid(Text, Start, Length) = ReplaceText
            End If
        End If
    End Sub


    '----------------------------------------------
    Public Sub LangDefaultsSet()
        '----------------------------------------------
        Dim i As LS_LANGUAGE, Font As String, FontP As String
        ' Walks every language from ENGLISH to OTHER_4 and fills only the fields that are blank,
        ' so calling it again keeps any values already set.
        For i = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.OTHER_4
            Select Case i
                ' Japanese gets its own pair of font names. Every other language gets the same
                ' fallback pair.
                Case LS_LANGUAGE.JAPANESE
                    Font = "‚l‚r ‚oƒSƒVƒbƒN"
                    FontP = "‚l‚r ƒSƒVƒbƒN"
                Case Else
                    Font = "MS Sans Serif"
                    FontP = "Courier New"
            End Select
            If Trim(Lang.Item(i).Font) = "" Then
                Lang.Item(i).Font = Font
            End If
            If Trim(Lang.Item(i).FontP) = "" Then
                Lang.Item(i).FontP = FontP
            End If
            If Trim(Lang.Item(i).UserName) = "" Then
                ' A blank display name is filled from LangNumberToText for that language number.
                Lang.Item(i).UserName = LangNumberToText(i)
            End If
            If Trim(Lang.Item(i).YesNo) = "" Then
                Lang.Item(i).YesNo = "YN"
            End If
        Next
        ' Sets LE_LAST_ASCII only when ec.LastASCII is still empty.
        ec.LastASCII = xif(ec.LastASCII = "", LE_LAST_ASCII, ec.LastASCII)
    End Sub


End Class

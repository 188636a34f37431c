' Converts language names to and from LS_LANGUAGE values, reads number-format settings from the
' current culture, and trims API strings at their first null. It also loads, saves and deletes
' report period and date defaults as server registry entries whose keys start with
' LS_REPORT_PERIOD_DATE_TAG. ReportPrdDateUpdate packs each entry into fixed-width text fields
' that ReportPrdDateLoad parses back into curreptpd. The SQL helpers wrap ADO.NET command and
' reader calls. sql_TableSchemaSet builds a catalog query for the primary connection's engine,
' fills its user-name placeholders through sql_TableSchemaGetUserName, and appends each matching
' table to gTableSchema.
Option Compare Binary
Option Explicit On

Imports System.Data
Imports System.Data.OleDb
Imports Agora.Engine.Constants
Imports System.Runtime.InteropServices
Imports System.Data.Common

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

    ''PERFORMANCE CRITICAL

    ' langToTextToNumber will return the language number for the language text passed to the procedure
    Public Function LangTextToNumber(ByRef Language As String) As LS_LANGUAGE
        Dim I As Short, J As LS_LANGUAGE
        ''Perform a Case Translation For an implicit call
        Select Case Trim(UCase(Language))
            ' Fixed names are matched after trimming and upper-casing, so " english " gives
            ' ENGLISH; only "ALL" gives IS_ALL.
            Case "ENGLISH" : J = LS_LANGUAGE.ENGLISH
            Case "JAPANESE" : J = LS_LANGUAGE.JAPANESE
            Case "SPANISH" : J = LS_LANGUAGE.SPANISH
            Case "GERMAN" : J = LS_LANGUAGE.GERMAN
            Case "FRENCH" : J = LS_LANGUAGE.FRENCH
            Case "ITALIAN" : J = LS_LANGUAGE.ITALIAN
            Case "CHINESE_S" : J = LS_LANGUAGE.CHINESE_S
            Case "CHINESE_T" : J = LS_LANGUAGE.CHINESE_T
            Case "KOREAN" : J = LS_LANGUAGE.KOREAN
            Case "INDONESIAN" : J = LS_LANGUAGE.INDONESIAN
            Case "GREEK" : J = LS_LANGUAGE.GREEK
            Case "PORTUGUESE" : J = LS_LANGUAGE.PORTUGUESE
            ' "OTHER 1" keeps its space, matching the "Other 1" text that LangNumberToText
            ' produces, so the two functions round-trip.
            Case "OTHER 1" : J = LS_LANGUAGE.OTHER_1
            Case "OTHER 2" : J = LS_LANGUAGE.OTHER_2
            Case "OTHER 3" : J = LS_LANGUAGE.OTHER_3
            Case "OTHER 4" : J = LS_LANGUAGE.OTHER_4
            Case "ALL" : J = LS_LANGUAGE.IS_ALL
            Case Else
                'no translation required
                For I = 0 To 15
                    ' For any other text, the registry slot index of the first matching UserName
                    ' is cast directly to LS_LANGUAGE.
                    If Trim(UCase(Language)) = Trim(UCase(Lang.Item(I).UserName)) Then
                        J = CType(I, LS_LANGUAGE) : Return J
                    End If
                Next
                ' Unmatched text, including an empty string, falls back to ENGLISH instead of
                ' raising an error.
                J = LS_LANGUAGE.ENGLISH
        End Select
        Return J
    End Function

    ' LangNumberToText converts language number back to text
    Public Function LangNumberToText(ByRef Language As LS_LANGUAGE) As String

        '' Perform a Case Translation For an implicit call
        Select Case Language
            ' Returns fixed names whatever the registry holds; because LangTextToNumber matches
            ' case-insensitively, each result converts back to the same value.
            Case LS_LANGUAGE.ENGLISH : LangNumberToText = "English"
            Case LS_LANGUAGE.JAPANESE : LangNumberToText = "Japanese"
            Case LS_LANGUAGE.SPANISH : LangNumberToText = "Spanish"
            Case LS_LANGUAGE.GERMAN : LangNumberToText = "German"
            Case LS_LANGUAGE.FRENCH : LangNumberToText = "French"
            Case LS_LANGUAGE.ITALIAN : LangNumberToText = "Italian"
            Case LS_LANGUAGE.CHINESE_S : LangNumberToText = "Chinese_S"
            Case LS_LANGUAGE.CHINESE_T : LangNumberToText = "Chinese_T"
            Case LS_LANGUAGE.KOREAN : LangNumberToText = "Korean"
            Case LS_LANGUAGE.INDONESIAN : LangNumberToText = "Indonesian"
            Case LS_LANGUAGE.GREEK : LangNumberToText = "Greek"
            Case LS_LANGUAGE.PORTUGUESE : LangNumberToText = "Portuguese"
            Case LS_LANGUAGE.OTHER_1 : LangNumberToText = "Other 1"
            Case LS_LANGUAGE.OTHER_2 : LangNumberToText = "Other 2"
            Case LS_LANGUAGE.OTHER_3 : LangNumberToText = "Other 3"
            Case LS_LANGUAGE.OTHER_4 : LangNumberToText = "Other 4"
            Case LS_LANGUAGE.IS_ALL : LangNumberToText = "All"
            ' Any value not listed, such as a registry-only slot, is reported as "English".
            Case Else : LangNumberToText = "English"
        End Select

    End Function

    'LangNumberToText2 converts language number back to text (Uses language registry)
    Public Function LangNumberToText2(ByRef Language As LS_LANGUAGE) As String
        ' IS_ALL is answered without touching Lang; every other value is used directly as an index
        ' into Lang.Item, so it must be a valid slot.
        If Language = LS_LANGUAGE.IS_ALL Then Return "All"
        Return Lang.Item(CInt(Language)).UserName
    End Function

    'LangTextToNumber2 converts language text to its local value number (Uses language registry)
    Public Function LangTextToNumber2(ByRef Language As String) As LS_LANGUAGE
        Dim I As Short

        ' Only registry UserNames are compared here, unlike LangTextToNumber, which tries the
        ' fixed names first.
        For I = 0 To 15
            If Trim(UCase(Language)) = Trim(UCase(Lang.Item(I).UserName)) Then
                Return CType(I, LS_LANGUAGE)
            End If
            If Trim(UCase(Language)) = Trim(UCase(Lang.Item(I).UserName)) Then
                Return CType(I, LS_LANGUAGE)
            End If
        Next

        ' With no matching registry name the result is ENGLISH.
        Return LS_LANGUAGE.ENGLISH

    End Function


    ''Takes a string and checks of the strings first character against YES characters
    Public Function IsYes(ByRef Text As String) As Boolean
        ' Only the first character of the trimmed, upper-cased text counts: " no" gives False,
        ' "Oui" gives True, and an empty or blank string gives False.
        Select Case UCase(Left(Trim(Text), 1))
            Case "N", "", "0", "F"
                Return False
            Case "Y", "O", "S", "J", "1", "-", "T"
                Return True
            ' Any first character not listed, such as "X", is also treated as yes.
            Case Else
                Return True
        End Select
    End Function
    'returns what contextRegionals of num
    Public Function LangLocalInfo(ByVal InfoFlag As LS_LOCALE) As String
        ' The current culture's NumberFormatInfo is cached on the first call, so later culture
        ' changes are not seen by this function.
        If _LangLocalInfoNumber Is Nothing Then _LangLocalInfoNumber = System.Globalization.NumberFormatInfo.CurrentInfo
        Select Case InfoFlag
            Case LS_LOCALE.SDECIMAL : LangLocalInfo = _LangLocalInfoNumber.NumberDecimalSeparator
            Case LS_LOCALE.SCURRENCY : LangLocalInfo = _LangLocalInfoNumber.CurrencySymbol
            Case LS_LOCALE.ICURRDIGITS : LangLocalInfo = CStr(_LangLocalInfoNumber.CurrencyDecimalDigits)
            Case LS_LOCALE.SMONDECIMALSEP : LangLocalInfo = _LangLocalInfoNumber.CurrencyDecimalSeparator
            Case LS_LOCALE.SMONTHOUSANDSEP : LangLocalInfo = _LangLocalInfoNumber.CurrencyGroupSeparator
            ' Unsupported flags return "??" rather than throwing.
            Case Else : LangLocalInfo = "??"
        End Select

    End Function

    'takes a null terminated string from an API call and converts it to a VB String
    Public Function LPSTRtoVBSTR(ByRef strn As String) As String
        Dim I As Short, Len1 As Short
        LPSTRtoVBSTR = ""
        Len1 = Len(strn)
        For I = 1 To Len1
            If (Mid(strn, I, 1) = vbNullChar) Then Exit For
        Next
        If (I > 1) Then LPSTRtoVBSTR = Left(strn, I - 1)
    End Function

    '''Loads general Report Period Date Variables from the current registry location
    Public Function ReportPrdDateLoad() As Boolean
        Dim dr As IDataReader = Nothing
        With curreptpd
            ' The list starts with room for 5 entries and is filled from index 1, because Count is
            ' incremented before each store.
            .Max = 5
            .Count = 0
            .Current = 0

            ReDim .Item(.Max)

            ' When ServerRegisterFind returns True, the function returns True at once and leaves
            ' Count at 0.
            If ServerRegisterFind(LS_REPORT_PERIOD_DATE_TAG & "*", , , , dr) = True Then Return True

            Do While ServerRegisterEof(dr) <> True
                .Count = CShort(.Count + 1)
                ''Resize List
                If .Count > .Max Then
                    ' Capacity grows in steps of 5 once Count passes Max, keeping existing
                    ' entries.
                    .Max = CShort(.Max + 5) : ReDim Preserve .Item(.Max)
                End If

                With .Item(.Count)
                    ' Len of the tag plus "*" is 9, so Mid starts just after the 8-character
                    ' "RPT-PDT-" prefix: "RPT-PDT-SALES" gives "SALES".
                    .Code = Mid(curServerReg.KeyID, Len(LS_REPORT_PERIOD_DATE_TAG & "*"))

                    ' Dtext2 holds a use flag digit followed by a 7-digit period, as
                    ' ReportPrdDateUpdate writes it. "10012345" gives period 12345 with UsePeriod
                    ' True. Anything shorter than 8 characters means no period.
                    If Len(Trim(curServerReg.Dtext2)) < Len("Fyyyyppp") Then
                        .CurrentPeriod = 0
                        .UsePeriod = False
                    Else
                        .CurrentPeriod = CInt(Val(Mid(Trim(curServerReg.Dtext2), 2)))
                        ' A stored period earlier than ec.PeriodStart is replaced by the current
                        ' year followed by 001.
                        If .CurrentPeriod < ec.PeriodStart Then 'old period checked
                            ' this may load a period prior to the system default
                            ' This is by design as the report period defaults can vary according to the report selected date
                            .CurrentPeriod = CInt(Val(CStr(Year(Now())) & "001"))
                        End If
                        .UsePeriod = (Left(Trim(curServerReg.Dtext2), 1) = "1")
                    End If

                    ' Dtext3 holds a flag digit plus yyyyMMdd, 9 characters in all. Anything
                    ' shorter falls back to Now with UseDate False.
                    If Len(Trim(curServerReg.Dtext3)) < Len("FyyyyMMdd") Then
                        .CurrentDate = Now
                        .UseDate = False
                    Else
                        .CurrentDate = DateUnPack(Mid(Trim(curServerReg.Dtext3), 2))
                        .UseDate = (Left(Trim(curServerReg.Dtext3), 1) = "1")
                    End If

                    ' Dtext1 holds a 3-digit category, a sign and a 4-digit offset. Val reads the
                    ' sign, so "002-0003" gives category 2 and offset -3.
                    If Len(Trim(curServerReg.Dtext1)) < Len("Cat+xxxx") Then
                        .DateCategory = LS_CAL_DATE.IS_TODAY
                        .DateOffset = 0
                    Else
                        .DateCategory = CType(Val(Left(Trim(curServerReg.Dtext1), 3)), LS_CAL_DATE)
                        .DateOffset = CShort(Val(Mid(Trim(curServerReg.Dtext1), 4, 5)))
                    End If

                    ' This runs only after category and offset are parsed, so DateCalRelative
                    ' receives the stored values or the IS_TODAY and 0 defaults.
                    DateCalRelative(Now, .CurrentDate, .DateCategory, .DateOffset)
                    .UserID = Trim(curServerReg.Dtext4)
                    ' Dlong holds an OLE Automation date; ReportPrdDateUpdate stores it through
                    ' CInt, so it carries whole days only.
                    .Updated = DateTime.FromOADate(CDbl(curServerReg.Dlong))
                End With
                ServerRegisterMoveNext(dr)
            Loop

        End With
        Return False
    End Function

    '''Updates general Report Period Date Variables in the current registry location
    Public Sub ReportPrdDateUpdate(ByRef Code As String, ByRef UsePeriod As Boolean, ByRef CurrentPeriod As Integer, ByRef UseDate As Boolean, ByRef CurrentDate As Date, ByRef DateCategory As LS_CAL_DATE, ByRef DateOffset As Short)
        Dim Dtext1, Dtext2, Dtext3 As String
        ' Category 2 with offset -3 gives "002-0003", the layout ReportPrdDateLoad splits at
        ' character 4.
        Dtext1 = Format(DateCategory, "000") & xif(DateOffset < 0, "-", "+") & Format(Math.Abs(DateOffset), "0000")
        ' CInt(True) is -1, so Math.Abs turns the flag into 1; period 12345 with the flag on gives
        ' "10012345".
        Dtext2 = (Math.Abs(CInt(UsePeriod))) & Format(CurrentPeriod, "0000000")
        Dtext3 = (Math.Abs(CInt(UseDate))) & Format(CurrentDate, "yyyyMMdd")
        ' The key is the tag plus the trimmed code, the same key ReportPrdDateLoad lists and
        ' ReportPrdDateDelete removes.
        ServerRegisterCommit(LS_REPORT_PERIOD_DATE_TAG & Trim(Code), CInt(Now.ToOADate), Dtext1, Dtext2, Dtext3, CurUser.Code)
    End Sub

    '''Deletes general Report Period Date Variables in the current registry location
    Public Sub ReportPrdDateDelete(ByRef Code As String)
        ServerRegisterDelete(LS_REPORT_PERIOD_DATE_TAG & Trim(Code))
    End Sub

    ''' <summary>
    ''' Prefix shared by every report period date registry key; ReportPrdDateLoad strips it by
    ''' length.
    ''' </summary>
    Private Const LS_REPORT_PERIOD_DATE_TAG As String = "RPT-PDT-"

#Region " Standard SQL Procedures "
    ''
    ''Function opens an iDataReader on the supplied connection object and query
    ''
    Public Function sql_IDataReaderOpen(ByRef dbConnection As IDbConnection, ByVal SQLcmd As String) As IDataReader
        Dim dbCommand As IDbCommand
        ''
        ''Create a DataBase Command Object
        dbCommand = dbConnection.CreateCommand()
        ' The connection must already be open for ExecuteReader, and the caller owns the returned
        ' reader and must close it, for example with sql_IDataReaderClose.
        dbCommand.CommandText = SQLcmd
        dbCommand.CommandType = CommandType.Text
        Return dbCommand.ExecuteReader()
    End Function
    ''
    ''Function Executes a dbConnection SQL query and returns the a count of the rows affected
    Public Overloads Function sql_IDbCommandExecute(ByRef dbCommand As System.Data.IDbCommand, ByVal SQLcmd As String) As Integer
        sql_IDbCommandExecute = Nothing
        ''
        ''Execute the DataBase Command Object
        dbCommand.CommandText = SQLcmd
        dbCommand.CommandType = CommandType.Text
        ' The caller's command is reused; its text is overwritten, but any parameters already
        ' attached stay bound.
        Return dbCommand.ExecuteNonQuery()
    End Function

    Public Function sql_IDbParameterAdd(ByRef dbCommand As System.Data.IDbCommand, ByVal ParmName As String, ByVal SourceColumn As String, ByVal Value As Object, Optional ByVal DataType As DbType = DbType.String, Optional ByVal ClearParms As Boolean = False) As System.Data.Common.DbParameter
        Dim Parmx As System.Data.Common.DbParameter
        ' Pass ClearParms True on the first parameter of a new statement. Otherwise parameters
        ' accumulate in call order, which sets the binding order for providers that bind by
        ' position.
        If ClearParms Then dbCommand.Parameters.Clear()
        'Create a DataBase Data Parameter object and return
        Parmx = dbCommand.CreateParameter
        Parmx.ParameterName = ParmName
        Parmx.SourceColumn = SourceColumn
        Parmx.DbType = DataType
        Parmx.Value = Value
        dbCommand.Parameters.Add(Parmx)
        Return Parmx
    End Function

    Public Sub sql_IDataReaderClose(ByRef lcDR As IDataReader)
        Try
            ' A Nothing or already closed reader is skipped, and any exception from Close is
            ' swallowed.
            If lcDR Is Nothing Then Exit Sub
            If lcDR.IsClosed = False Then lcDR.Close()
        Catch
            'May not be bad, may have been closed before executing an sql update / delete statement
        End Try
    End Sub

    Public Function sql_TableSchemaGetUserName() As String
        Dim dRead As IDataReader = Nothing
        Try
            Dim SQLSelect As String = ""
            Dim result As String = ""
            ' The query depends on the primary connection's engine; engines not listed return ""
            ' without querying.
            Select Case curcon.Item(curcon.PrimaryIndex).Engine
                Case LS_CONNECTION.IS_MSSQL
                    SQLSelect = "SELECT USER"
                Case LS_CONNECTION.IS_ORACLE
                    SQLSelect = "select username,default_tablespace from user_users"
                Case LS_CONNECTION.IS_MYSQL
                    ' MySQL keeps a connection's tables in its database, the schema that
                    ' sql_TableSchemaSet looks in first.
                    SQLSelect = "SELECT DATABASE()"
                Case Else : Return ""
            End Select
            ConnectOpenIDataReaderPrimary(dRead, SQLSelect)
            ' With no row returned the result is "".
            If dRead.Read = False Then Return ""
            result = sql_Quote(Trim(dRead(0)))
            ' An empty name becomes one space, so "" from this function only signals an
            ' unsupported engine, no row, or an error.
            If result = "" Then result = Space(1)
            Return result

        Catch
            ' Any error yields ""; the Finally block still closes the reader.
            Return ""
        Finally
            sql_IDataReaderClose(dRead)
        End Try
    End Function

    ''' <summary>
    ''' Appends rows to gTableSchema and never sets its own result, so every path returns False;
    ''' callers read the outcome from gTableSchema.
    ''' </summary>
    Public Function sql_TableSchemaSet(ByVal TableMask As String) As Boolean
        Dim SQLSelect As String = ""
        Dim dRead As IDataReader = Nothing
        Dim UserName As String = ""
        Try
            ' *********************************************************************************************************
            ' With Oracle 9i when both SELECT and ALTER roles are granted to the user
            ' SELECT ON ALL_TABLES will list all of the tables that the user has access too
            ' before the query was (INFORMATION_SCHEMA.TABLES where table_type='BASE TABLE'
            ' make sure if new databases are added the view will work
            ' *********************************************************************************************************
            Dim eq As String = ""
            ' Quotes are doubled so the mask stays inside its SQL literal. A mask containing "%"
            ' uses LIKE, so "CUST%" becomes LIKE 'CUST%'; any other mask uses an exact "=".
            Dim SafeMask As String = Replace(TableMask, "'", "''")
            If InStr(TableMask, "%") <> 0 Then eq = "LIKE " Else eq = "= "
            Select Case curcon.Item(curcon.PrimaryIndex).Engine
                Case LS_CONNECTION.IS_ORACLE
                    ' Oracle gets four UNION ALL branches: tables owned by the connection user,
                    ' tables owned by others, then sequences in the same order. The mask is
                    ' upper-cased.
                    SQLSelect = "SELECT TABLE_NAME,'' TABLE_CATALOG,OWNER " & _
                        " FROM ALL_TABLES WHERE TABLE_NAME " & eq & " '" & UCase(SafeMask) & "' AND OWNER = '{UserName}'" & vbLf
                    SQLSelect = SQLSelect & "UNION ALL" & vbLf
                    SQLSelect = SQLSelect & "SELECT TABLE_NAME,'' TABLE_CATALOG,OWNER " & _
                        " FROM ALL_TABLES WHERE TABLE_NAME " & eq & " '" & UCase(SafeMask) & "' AND OWNER <> '{UserName}'" & vbLf
                    SQLSelect = SQLSelect & "UNION ALL" & vbLf
                    SQLSelect = SQLSelect & "SELECT SEQUENCE_NAME,'',SEQUENCE_OWNER " & _
                        "FROM ALL_SEQUENCES WHErE SEQUENCE_NAME " & eq & " '" & UCase(SafeMask) & "' AND SEQUENCE_OWNER  = '{UserName}'" & vbLf
                    SQLSelect = SQLSelect & "UNION ALL" & vbLf
                    SQLSelect = SQLSelect & "SELECT SEQUENCE_NAME,'',SEQUENCE_OWNER " & _
                        "FROM ALL_SEQUENCES WHErE SEQUENCE_NAME " & eq & " '" & UCase(SafeMask) & "' AND SEQUENCE_OWNER  <> '{UserName}'" & vbLf
                Case LS_CONNECTION.IS_MSSQL
                    'Ver 2004.09.29
                    SQLSelect = "SELECT TABLE_NAME,TABLE_CATALOG,TABLE_SCHEMA FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME " _
                        & eq & " '" & SafeMask & "'"
                    ' The single-schema query is reused twice, once restricted to the user's
                    ' schema and once excluding it, joined by UNION ALL.
                    SQLSelect = SQLSelect + " AND TABLE_SCHEMA = '{UserName}'" & vbLf & "UNION ALL" & vbLf & SQLSelect & " AND TABLE_SCHEMA <> '{UserName}'"

                Case LS_CONNECTION.IS_DB2
                    SQLSelect = "SELECT TABNAME,'',TABSCHEMA  FROM SYSCAT.TABLES WHERE TABNAME  " _
                        & eq & " '" & SafeMask.ToUpper & "'"
                    ' DB2 compares the schema against {UpperUserName}, which is filled with the
                    ' upper-cased user name below.
                    SQLSelect = SQLSelect + " AND TABSCHEMA  = '{UpperUserName}'" & vbLf & "UNION ALL" & vbLf & SQLSelect & " AND TABSCHEMA  <> '{UpperUserName}'"
                Case LS_CONNECTION.IS_MYSQL
                    ' The MySQL mask is upper-cased as well before comparison.
                    SQLSelect = "SELECT TABLE_NAME,'',TABLE_SCHEMA  FROM information_schema.tables WHERE TABLE_NAME  " _
                        & eq & " '" & SafeMask.ToUpper & "'"
                    SQLSelect = SQLSelect + " AND TABLE_SCHEMA  = '{UserName}'" & vbLf & "UNION ALL" & vbLf & SQLSelect & " AND TABLE_SCHEMA  <> '{UserName}'"

                Case Else
                    '++ Done
                    With gTableSchema
                        ' For other engines the mask itself is added as a single entry with blank
                        ' owner and database, without running a query.
                        .Count += 1
                        ReDim Preserve .Item(.Count)
                        .Item(.Count).Owner = ""
                        .Item(.Count).TableName = TableMask
                        .Item(.Count).Database = ""

                    End With
                    Exit Function
            End Select
            ' The user name is looked up only when a placeholder is present; that lookup opens and
            ' closes its own reader before this query runs.
            If InStr(SQLSelect, "UserName}") Then
                UserName = sql_TableSchemaGetUserName()
                SQLSelect = Replace(SQLSelect, "{UserName}", UserName)
                SQLSelect = Replace(SQLSelect, "{UpperUserName}", UserName.ToUpper)
            End If

            ConnectOpenIDataReaderPrimary(dRead, SQLSelect)
            Dim dCount As Boolean = False
            ' Each row is appended to gTableSchema: column 0 is the table, 1 the database (DBNull
            ' stored as ""), and 2 the owner, with trailing blanks removed.
            Do While dRead.Read()
                dCount = True

                '++ Done
                With gTableSchema
                    .Count += 1
                    ReDim Preserve .Item(.Count)
                    .Item(.Count).TableName = RTrim(dRead(0))

                    '***CHANGE MADE
                    'IF Database IS DBNULL ASSUMES DATABASE IS EMPTY STRING
                    'The following prevents an exception on the assignment statements
                    '***START OF CHANGE
                    'Prevents Nulls
                    'Building A Table Schema Item
                    If IsDBNull(dRead(1)) Then  'Database
                        .Item(.Count).Database = ""
                    Else
                        .Item(.Count).Database = RTrim(dRead(1)) 'Database
                    End If

                    .Item(.Count).Owner = RTrim(dRead(2))
                    '***END OF CHANGE

                End With
            Loop
            sql_IDataReaderClose(dRead)
            ' When nothing matches and the mask has no wildcard, the mask is added as a bare
            ' entry, as for unsupported engines; a wildcard mask with no matches adds nothing.
            If dCount = False Then
                If InStr(TableMask, "%") = 0 Then
                    With gTableSchema
                        .Count += 1
                        ReDim Preserve .Item(.Count)
                        .Item(.Count).Owner = ""
                        .Item(.Count).TableName = TableMask
                        .Item(.Count).Database = ""
                    End With
                End If
            End If


        Catch excep As Exception
            ' The warning includes the SQL text that failed, and the reader is closed here because
            ' there is no Finally block.
            SystemWarning("sql_TableSchemaSet ", excep.Message & vbLf & SQLSelect)
            sql_IDataReaderClose(dRead)
        End Try
    End Function
    '***************************************************************************************
    '''TABLE SCHEMA TABLE LOAD PROCEDURES

#End Region

End Class

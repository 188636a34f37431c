Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO

Imports System.Security.Cryptography
Imports System.Text


Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    ''' <summary>
    ''' Rewrites every usable occurrence of a name starting with "lasAG_" in Buffer into the
    ''' qualified form returned by sql_TableSchemaGet, working on the caller's string in place.
    ''' Access connections are returned untouched. Each pass searches from p and handles at most one
    ''' occurrence, so the loop allows at most 201 rewrites per call. For example, "SELECT * FROM
    ''' lasAG_Items WHERE" yields the name "lasAG_Items", which becomes "dbo.lasAG_Items" when its
    ''' schema entry has owner "dbo" and no database.
    ''' </summary>
    Public Sub sql_TableSchemaResolve(ByRef Buffer As String)

        If curcon.Item(curcon.PrimaryIndex).Engine = LS_CONNECTION.IS_ACCESS Then Return


        Dim x As Integer
        Dim i As Integer
        Dim p As Integer
        Dim b As Boolean
        Dim LoopCount As Integer

        Dim TableName As String = ""

        Dim TableNameLine As String

        TableNameLine = ""

        p = 1
        For LoopCount = 0 To 200
            x = InStr(p, Buffer, "lasAG_")
            Select Case x
                Case 0
                    Exit For
                ' The character just before the match decides whether the name is rewritten, so
                ' this test only works when such a character exists.
                Case Is > 1
                    '   probably inside quotes
                    '   '@AGORA_AG_LIST_XXX@'
                    Select Case Mid(Buffer, x - 1, 1)
                        ' A match right after a quote or a period is stepped over by moving p one
                        ' character past it. The period case also covers names this routine has
                        ' just qualified: after "dbo.lasAG_Items" is inserted, a later search that
                        ' finds "lasAG_" inside it sees the period and leaves it alone.
                        Case "'" ' quote
                            p = x + 1
                        Case "." ' period
                            p = x + 1
                        Case Else
                            b = False
                            ' The scan starts four characters into the match, inside the fixed
                            ' prefix, and the name ends at the first character that is not an
                            ' ASCII letter or underscore. A digit therefore ends it:
                            ' "lasAG_Order1" gives "lasAG_Order". p then points at that ending
                            ' character, measured in the buffer before the replacement below.
                            For i = (x + 4) To Len(Buffer)
                                Select Case Mid(Buffer, i, 1)
                                    Case "A" To "Z" ' Alpha
                                    Case "a" To "z" ' Alpha
                                    Case "_" ' underline

                                    Case Else
                                        TableName = Mid(Buffer, x, i - x)
                                        p = i
                                        b = True
                                        Exit For
                                End Select
                            Next i

                            ' No ending character was found, so the name runs to the end of
                            ' Buffer.
                            If b = False Then
                                TableName = Mid(Buffer, x)
                            End If


                            TableNameLine = TableName
                            Mid(TableNameLine, 1, 1) = ChrW(9)

                            ' The first character of this exact occurrence is overwritten with a
                            ' tab, and the tab-prefixed copy of the name is the text that gets
                            ' replaced. Replace with a count of 1 therefore hits this position and
                            ' not an earlier occurrence of the same name that was stepped over
                            ' because of a quote or period before it.
                            Mid(Buffer, x, 1) = ChrW(9) ' 1st copy is always with a tab

                            '   table name is not case sensitive
                            Buffer = Replace(Buffer, TableNameLine, sql_TableSchemaGet(TableName), 1, 1)

                    End Select
                ' A match at position 1 has no preceding character to test, so the name is taken
                ' and rewritten directly, using the same extraction and tab marker as above.
                Case 1
                    '   Probably last from @xxxxxx@ just replace the first occurence
                    b = False
                    For i = (x + 4) To Len(Buffer)
                        Select Case Mid(Buffer, i, 1)
                            Case "A" To "Z" ' Alpha
                            Case "a" To "z" ' Alpha
                            Case "_" ' underline
                            Case Else
                                TableName = Mid(Buffer, x, i - x)
                                p = i
                                b = True
                                Exit For
                        End Select
                    Next i

                    If b = False Then
                        TableName = Mid(Buffer, x)
                    End If

                    TableNameLine = TableName
                    Mid(TableNameLine, 1, 1) = ChrW(9)

                    Mid(Buffer, x, 1) = ChrW(9) ' 1st copy is always with a tab

                    '   table name is not case sensitive
                    Buffer = Replace(Buffer, TableNameLine, sql_TableSchemaGet(TableName), 1, 1)

            End Select
        Next

    End Sub
    ''' <summary>
    ''' Returns TableName qualified from the first gTableSchema entry whose TableName matches,
    ''' ignoring case. The collection is searched 1-based. The result uses the stored entry's
    ''' spelling of the name. If no entry matches even after the optional add, the input comes back
    ''' unchanged, because it is assigned as the default result first.
    ''' </summary>
    Public Function sql_TableSchemaGet(ByVal TableName As String, Optional ByVal AutoAddTableIfNotFound As Boolean = True) As String

        Dim i As Integer
        sql_TableSchemaGet = TableName

        For i = 1 To gTableSchema.Count
            If gTableSchema.Item(i).TableName.ToUpper = TableName.ToUpper Then
                ' The result is the bare name when owner and database are both empty, and
                ' Owner.Table when only the database is empty. Otherwise it is
                ' Database.Owner.Table. An entry with database "Sales" and an empty owner gives
                ' "Sales..Items".
                If gTableSchema.Item(i).Owner = "" And gTableSchema.Item(i).Database = "" Then
                    sql_TableSchemaGet = TableName ' No change
                ElseIf gTableSchema.Item(i).Database = "" Then
                    sql_TableSchemaGet = gTableSchema.Item(i).Owner & "." & gTableSchema.Item(i).TableName
                Else
                    sql_TableSchemaGet = gTableSchema.Item(i).Database & "." & gTableSchema.Item(i).Owner & "." & gTableSchema.Item(i).TableName
                End If
                GoTo EndRun
            End If
        Next

        '   Table name not found - add it to the list if needed
        If AutoAddTableIfNotFound Then
            ' After sql_TableSchemaSet is called with the unknown name, the same search runs
            ' again. Any entry that call added is then used for this result too.
            sql_TableSchemaSet(TableName)
        End If


        '   Table name not found - get table name from connection
        '   new search...
        For i = 1 To gTableSchema.Count
            If gTableSchema.Item(i).TableName.ToUpper = TableName.ToUpper Then
                If gTableSchema.Item(i).Owner = "" And gTableSchema.Item(i).Database = "" Then
                    sql_TableSchemaGet = TableName ' No change
                ElseIf gTableSchema.Item(i).Database = "" Then
                    sql_TableSchemaGet = gTableSchema.Item(i).Owner & "." & gTableSchema.Item(i).TableName
                Else
                    sql_TableSchemaGet = gTableSchema.Item(i).Database & "." & gTableSchema.Item(i).Owner & "." & gTableSchema.Item(i).TableName
                End If
                Exit For
            End If
        Next


EndRun:

    End Function
    ''' <summary>
    ''' Looks for SqlKeyWord as a whole word from StartPosition, ignoring case, and returns False
    ''' when it is found, with FoundAtPos set to its 1-based position. It returns True when it is
    ''' not found, leaving FoundAtPos at 0.
    ''' </summary>
    Public Function sql_KeywordFindNext( _
       ByRef SQLcmd As String, _
       ByRef StartPosition As Integer, _
       ByRef SqlKeyWord As String, _
       ByRef FoundAtPos As Integer, _
       Optional ByRef PossibleTerminators As String = "") As Boolean
        Dim InStr_return As Integer
        Dim x As Short

        FoundAtPos = 0

        ' PossibleTerminators is ByRef, so the default set (space, LF, CR, tab) is also written
        ' back into the caller's variable.
        If PossibleTerminators = "" Then
            PossibleTerminators = Space(1) & Chr(10) & Chr(13) & Chr(9)
        End If

        ' Each terminator is tried in list order as the character following the keyword. The first
        ' terminator that yields a valid match decides FoundAtPos, which may not be the earliest
        ' match in the text. In "SELECT a FROM\tb", "FROM " is never found, but "FROM" plus tab is
        ' found at 10.
        For x = 1 To Len(PossibleTerminators)
            InStr_return = InStr(StartPosition, SQLcmd.ToUpper, SqlKeyWord.ToUpper & Mid$(PossibleTerminators, x, 1))
            ' A match is accepted only if the character before it is also a terminator, which
            ' rejects "XFROM". A match at position 1 ends this loop without being accepted, so a
            ' keyword at the very start of SQLcmd is never reported.
            Do While InStr_return > 1
                '   ensure the character before it is a possible terminator
                If InStr(PossibleTerminators, Mid$(SQLcmd, InStr_return - 1, 1)) <> 0 Then Exit Do
                InStr_return = InStr(InStr_return + 1, SQLcmd.ToUpper, SqlKeyWord.ToUpper & Mid$(PossibleTerminators, x, 1))
            Loop
            If InStr_return > 1 Then
                sql_KeywordFindNext = False
                FoundAtPos = InStr_return
                Exit Function
            End If
        Next x
        sql_KeywordFindNext = True
    End Function
    Public Sub sql_RemoveComments(ByRef SQLcmd As String)

        Dim x As Integer
        Dim y As Integer
        Dim rem_hint As Boolean

        x = InStr(SQLcmd, "/*")
        If x = 0 Then Exit Sub

        If InStr(SQLcmd, "/*+") <> 0 Then
            rem_hint = True
            '   Phase 1 change SQL hints
            '   "/*+" TO "\t<" & "`"
            '   "*/" TO "\t`" & "*/"
            x = InStr(SQLcmd, "/*+")
            Do While x
                y = InStr(x, SQLcmd, "*/")
                If y = 0 Then Exit Do
                Mid(SQLcmd, x, 3) = ChrW(9) & "<" & "`"
                Mid(SQLcmd, y, 2) = ChrW(9) & "`"
                x = InStr(SQLcmd, "/*+")
            Loop
        End If

        '   Phase 2 remove comments per normal
        '   "/*" TO "*/"
        x = InStr(SQLcmd, "/*")
        Do While x
            y = InStr(x, SQLcmd, "*/")
            If y = 0 Then GoTo NextStep
            If x = 1 Then
                SQLcmd = Mid(SQLcmd, y + Len("*/"))
            Else
                SQLcmd = Left(SQLcmd, x - 1) & Mid(SQLcmd, y + Len("*/"))
            End If
            x = InStr(SQLcmd, "/*")
            If x = 0 Then Exit Do
        Loop
NextStep:
        If rem_hint Then
            '   Phase 3 restore SQL hints
            '   "\t<`" TO "/*+"
            '   "\t`" TO "*/"
            SQLcmd = Replace(SQLcmd, ChrW(9) & "<" & "`", "/*+")
            SQLcmd = Replace(SQLcmd, ChrW(9) & "`", "*/")
        End If

    End Sub
    ''' <summary>
    ''' Builds a SQL date literal for the primary connection's engine. Only the date part is
    ''' written, so any time of day is dropped.
    ''' </summary>
    Public Function sql_DatePrimary(ByVal PassDate As Date) As String
        '==========================================
        '   Formating Dates in SQL for Access is #present date # 2/15/92#, or 15/02/92
        '   FoxPro is CTOD("09-20-91")
        '   Others are '1990-04-02'

        If PassDate = #12:00:00 AM# Then
            ' The default Date value (midnight of 1 January, year 1) is replaced with 1 January
            ' 1900 before formatting.
            Try
                PassDate = #1/1/1900#
            Catch
            End Try
        End If

        ' For 15 February 1992: MSSQL and MSOLAP give '19920215', Oracle gives "
        ' TO_DATE('15-02-1992','DD/MM/YYYY') " with its surrounding spaces, and Access gives
        ' #1992-02-15#. Every other engine, including those listed separately, gives '1992-02-15'.
        Select Case curcon.Item(curcon.PrimaryIndex).Engine
            Case LS_CONNECTION.IS_MSSQL, LS_CONNECTION.IS_MSOLAP
                sql_DatePrimary = "'" & Format$(PassDate, "yyyyMMdd") & "'"
            Case LS_CONNECTION.IS_ORACLE
                sql_DatePrimary = " TO_DATE('" & Format$(PassDate, "dd-MM-yyyy") & "','DD/MM/YYYY') "
            Case LS_CONNECTION.IS_ACCESS
                sql_DatePrimary = "#" & Format$(PassDate, "yyyy-MM-dd") & "#"
            Case LS_CONNECTION.IS_DB2
                sql_DatePrimary = "'" & Format$(PassDate, "yyyy-MM-dd") & "'"
            Case LS_CONNECTION.IS_SYBASE
                sql_DatePrimary = "'" & Format$(PassDate, "yyyy-MM-dd") & "'"
            Case LS_CONNECTION.IS_CACHE
                sql_DatePrimary = "'" & Format$(PassDate, "yyyy-MM-dd") & "'"
            Case LS_CONNECTION.IS_CONCORDE
                sql_DatePrimary = "'" & Format$(PassDate, "yyyy-MM-dd") & "'"
            Case Else
                sql_DatePrimary = "'" & Format$(PassDate, "yyyy-MM-dd") & "'"
        End Select

    End Function

    ''' <summary>
    ''' Same formatting as sql_DatePrimary, but for the engine of connection ConIndex. Engines other
    ''' than MSSQL, MSOLAP, Oracle and Access all fall to the quoted yyyy-MM-dd form.
    ''' </summary>
    Public Function sql_Date(ByRef ConIndex As Short, ByVal PassDate As Date) As String
        '==========================================
        '   Formating Dates in SQL for Access is #present date # 2/15/92#, or 15/02/92
        '   FoxPro is CTOD("09-20-91")
        '   Others are '1990-04-02'

        If PassDate = #12:00:00 AM# Then
            Try
                PassDate = #1/1/1900#
            Catch
            End Try
        End If

        Select Case curcon.Item(ConIndex).Engine
            Case LS_CONNECTION.IS_MSSQL, LS_CONNECTION.IS_MSOLAP
                sql_Date = "'" & Format$(PassDate, "yyyyMMdd") & "'"
            Case LS_CONNECTION.IS_ORACLE
                sql_Date = " TO_DATE('" & Format$(PassDate, "dd-MM-yyyy") & "','DD/MM/YYYY') "
            Case LS_CONNECTION.IS_ACCESS
                sql_Date = "#" & Format$(PassDate, "yyyy-MM-dd") & "#"
            Case Else
                sql_Date = "'" & Format$(PassDate, "yyyy-MM-dd") & "'"
        End Select

    End Function

    '****************************************************************
    '   sql_Quote(...)
    '
    '   Given: 'OBrien'
    '
    '   found SQLtext ' (single quote)
    '   return OBrien''
    '
    '****************************************************************
    Public Function sql_Quote(ByRef SQLtext As String) As String

        Dim I As Integer
        Dim Z As Integer
        Dim B As String
        Dim BB As String

        ' Doubles each single quote without adding surrounding quotes, so O'Brien becomes
        ' O''Brien. Text with no quote is returned as is.
        If InStr(1, SQLtext, "'") = 0 Then
            sql_Quote = SQLtext
            Exit Function
        End If
        B = ""
        Z = Len(SQLtext)
        If Z = 0 Then
            sql_Quote = ""
            Exit Function
        End If

        For I = 1 To Z
            BB = Mid$(SQLtext, I, 1)
            If BB = "'" Then
                B = B & "''"
            Else
                B = B & BB
            End If
        Next I

        sql_Quote = B

    End Function
    ''' <summary>
    ''' Turns "[##" and "##]" into the quote prefix and suffix held by jet.db, so "[##Name##]"
    ''' becomes the prefix, then Name, then the suffix. All occurrences are replaced.
    ''' </summary>
    Public Function sql_StoreFilter(ByRef SQLtext As String) As String
        '   This converts the ##001## type of delimiters to whatever the
        'SQL SERVER needs to differentiate a variable
        '   ODBC seems to be a wildcard * and a ? appended by the ODBC driver
        sql_StoreFilter = Replace(SQLtext, "[##", jet.db.SqlQuotePrefix)
        sql_StoreFilter = sql_StoreFilter.Replace("##]", jet.db.SqlQuoteSuffix)

    End Function

    '****************************************************************
    '   Scp(...)
    '
    '   Given: 'OBrien'
    '
    '   found SQLtext ' (single quote)
    '   return OBrien''
    '
    '****************************************************************
    Public Function Scp(ByRef SQLtext As String) As String
        Dim I As Integer
        Dim Z As Integer
        Dim B As String
        Dim BB As String

        ' With an Oracle primary connection, an empty value becomes a single space, since Oracle
        ' stores an empty string as NULL. On the MySQL path, appending "" turns a Nothing argument
        ' into an empty string before escaping. Other engines only get single quotes doubled, as
        ' in sql_Quote.
        If curcon.Item(curcon.PrimaryIndex).Engine = LS_CONNECTION.IS_ORACLE Then
            If SQLtext = "" Then
                Scp = " "
                Exit Function
            End If
        End If
        ' MySQL and MariaDB read a backslash in a literal as an escape; doubled, the text is stored as given.
        If curcon.Item(curcon.PrimaryIndex).Engine = LS_CONNECTION.IS_MYSQL Then Return (SQLtext & "").Replace("\", "\\").Replace("'", "''")

        If InStr(1, SQLtext, "'") = 0 Then
            Scp = SQLtext
            Exit Function
        End If
        B = ""
        Z = Len(SQLtext)
        If Z = 0 Then
            Scp = ""
            Exit Function
        End If

        For I = 1 To Z
            BB = Mid$(SQLtext, I, 1)
            If BB = "'" Then
                B = B & "''"
            Else
                B = B & BB
            End If
        Next I

        Scp = B

    End Function

    ''' <summary>
    ''' Same quote doubling and Oracle empty-to-space rule as Scp, but the engine comes from
    ''' connection ConIndex. There is no MySQL backslash handling here.
    ''' </summary>
    Public Function Sc(ByRef ConIndex As Short, ByRef SQLtext As String) As String
        Dim I As Integer
        Dim Z As Integer
        Dim B As String
        Dim BB As String

        If curcon.Item(ConIndex).Engine = LS_CONNECTION.IS_ORACLE Then
            If SQLtext = "" Then
                Sc = " "
                Exit Function
            End If
        End If

        If InStr(1, SQLtext, "'") = 0 Then
            Sc = SQLtext
            Exit Function
        End If
        B = ""
        Z = Len(SQLtext)
        If Z = 0 Then
            Sc = ""
            Exit Function
        End If

        For I = 1 To Z
            BB = Mid$(SQLtext, I, 1)
            If BB = "'" Then
                B = B & "''"
            Else
                B = B & BB
            End If
        Next I

        Sc = B

    End Function
    ''' <summary>
    ''' Inserts a decimal point DecPlaces characters from the right of the trimmed text: "12345"
    ''' with 2 gives "123.45", and "123" with 0 gives "123.". When the trimmed length is not greater
    ''' than DecPlaces, the original text is returned untrimmed, so "45" with 2 stays "45".
    ''' </summary>
    Public Function OdbcTextNumberDecimalAdjust(ByVal TextNumber As String, ByVal DecPlaces As Short) As String
        Dim L As Integer

        L = Len(Trim(TextNumber))

        If L <= DecPlaces Then
            OdbcTextNumberDecimalAdjust = TextNumber
            Exit Function
        End If

        OdbcTextNumberDecimalAdjust = Left(Trim(TextNumber), L - DecPlaces) & "." & Right(Trim(TextNumber), DecPlaces)

    End Function
    ''' <summary>
    ''' Converts a database value to Decimal. Non-string values go through CDec. Strings, or values
    ''' CDec fails on under Resume Next, are parsed with Val after the first comma is changed to a
    ''' period. Val reads only a period as the decimal point and stops at the first character it
    ''' cannot use.
    ''' </summary>
    Public Function OdbcCurrency(ByVal Number As Object) As Decimal
        On Error Resume Next
        Dim s As String
        Dim x As Decimal
        Dim i As Short ' Short value for string indexes

        '   NUMBER FROM THE DATABASE
        '   is defined as there can be 18 digits
        '   verify that there is a decimal place in the string.
        '   OR DOUBLE
        '   There is an error with some old ODBC drivers
        '   if you ask for an integer, you will get a decimal in the DB2 ODBC Client


        If VarType(Number) <> VariantType.String Then
            Err.Clear()
            x = CDec(Number)
            If Err.Number = 0 Then
                OdbcCurrency = x
                Exit Function
            End If
        Else
            '   Continue below
        End If

        ' Only the first comma is changed, so "12,50" becomes "12.50" and returns 12.5. With
        ' "1,234.56" the second period stops Val, which gives 1.234.
        i = InStr(Number, ",")

        If i Then

            '   s = the string with the comma changed to a decimal point

            s = Number
            Mid(s, i, 1) = "."

            x = Val(s)
            OdbcCurrency = x

            Exit Function
        End If

        x = Val(Number)
        OdbcCurrency = x

    End Function
    ''' <summary>
    ''' Double counterpart of OdbcCurrency: CDbl for non-strings, otherwise the first comma becomes
    ''' a period before Val parses the text.
    ''' </summary>
    Public Function OdbcDouble(ByVal Number As Object) As Double
        On Error Resume Next
        Dim s As String
        Dim n As Double
        Dim y As Double
        Dim i As Short

        '   ROUTINE CONVERTS A String from the Database
        '   verify that there is a decimal place in the string.
        '   There is an error with some old ODBC drivers
        '   if you ask for an integer, you will get a decimal in the DB2 ODBC Client

        If VarType(Number) <> VariantType.String Then
            Err.Clear()
            y = CDbl(Number)
            If Err.Number = 0 Then
                OdbcDouble = y
                Exit Function
            End If
        Else
            '   Continue below
        End If

        i = InStr(Number, ",")

        If i Then
            '   convert from display format comma delimited to database (decimal) format
            '   ,999,999,999.99 to .999999999.99
            s = Number

            Mid(s, i, 1) = "."

            n = Val(s)
            OdbcDouble = n

            Exit Function
        End If

        OdbcDouble = Val(Number)

    End Function
    ''' <summary>
    ''' Applies the {User...}/{Lang...} substitutions first and then the engine tags for connection
    ''' ConIndex. Both change SQLcmd through ByRef, so the caller's variable is rewritten as well as
    ''' returned. Text with no "{" is returned untouched.
    ''' </summary>
    Public Function sql_Filter(ByRef SQLcmd As String, ByRef ConIndex As Short) As String
        On Error GoTo MsgError2
        sql_Filter = SQLcmd

        If InStr(SQLcmd, "{") = 0 Then
            Exit Function
        Else
            sql_FilterControlTags(SQLcmd)
            sql_FilterMsOracleTags(SQLcmd, ConIndex)

            sql_Filter = SQLcmd
            Exit Function
        End If

        Exit Function

' The result was set to the input at entry and is set again only after both passes succeed. If an
' error occurs, the warning is raised and the unfiltered text is returned, while SQLcmd may
' already be partly changed.
MsgError2:
        SystemWarning("sql_Filter", "Error " & Err.Number & "  " & Err.Description & vbLf & SQLcmd)
    End Function
    ''' <summary>
    ''' Replaces user and language tags in SQLcmd. Every occurrence of each tag is replaced. The
    ''' "{User" and "{Lang" checks skip the replacements when those prefixes are absent.
    ''' </summary>
    Public Sub sql_FilterControlTags(ByRef SQLcmd As String)
        '   Updated 15/11/04
        ' Ideally, the SQL should be created as a string buffer from the beginning

        '===============================================================================
        '   Tag delimiters are """
        '   a tag can not exist within a tag
        '   ns<1>>ns<2>>ns<3>ns<4>ns<5>ns<6>ns<7>ns<8>
        '   the tags above are not embeded

        If InStr(SQLcmd, "{User") <> 0 Then
            SQLcmd = Replace(SQLcmd, "{UserVision}", CurUser.Code)
            SQLcmd = Replace(SQLcmd, "{UserProfile}", CurUser.ProfileCode)
        End If


        If InStr(SQLcmd, "{Lang") <> 0 Then

            ' {LangRefID} receives ec.Translation in hexadecimal, and {LangRefNo} receives the
            ' same value in decimal.
            SQLcmd = Replace(SQLcmd, "{LangRefID}", Hex(ec.Translation))
            SQLcmd = Replace(SQLcmd, "{LangRefNo}", ec.Translation)


            If InStr(SQLcmd, "{LangKey=") <> 0 Then

                Do While (True)

                    Dim p As Integer

                    Dim i As Integer
                    Dim z As Integer


                    Dim s As String
                    p = InStr(SQLcmd, "{LangKey=")
                    If p = 0 Then Exit Do

                    ' The key text starts one character after "=", so the character following the
                    ' equals sign (such as "#" or "@") is skipped. Up to 60 characters are read to
                    ' find the closing brace. For "{LangKey=#ABC}" the key is "ABC".
                    s = Mid(SQLcmd, p + Len("{LangKey=#"), 60)

                    z = InStr(s, "}")

                    ' No "}" within those 60 characters, or an empty key, raises a warning and
                    ' stops. Later {LangKey=} tags then remain in the text.
                    If z = 0 Or z = 1 Then

                        SystemWarning("sql_FilterControlTags", "missing closing bracket or key in {LangKey=@XXXX}" & vbLf & SQLcmd)
                        Exit Do


                    End If

                    s = Trim(Left(s, z - 1))

                    s = TranslateMesPlus(s)

                    z = InStr(p, SQLcmd, "}")

                    ' The full tag, from "{LangKey=" to its "}", is replaced by the
                    ' TranslateMesPlus result at every place that exact tag appears. The loop then
                    ' looks for the next tag.
                    SQLcmd = Replace(SQLcmd, Mid(SQLcmd, p, z - p + 1), _
                    s)


                Loop


            End If
        End If


    End Sub

    ''' <summary>
    ''' Keeps only the SQL meant for the connection's engine. MSSQL, MSOLAP and Access drop whole
    ''' {OracleStart}...{OracleEnd} blocks, and Oracle drops {MsStart}...{MsEnd} blocks. For other
    ''' engines the tags are left as they are.
    ''' </summary>
    Public Sub sql_FilterMsOracleTags(ByRef SQLcmd As String, ByRef ConIndex As Short)
        Dim p, z As Integer
        Dim s As String

        If InStr(SQLcmd, "{") = 0 Then Exit Sub

        Select Case curcon.Item(ConIndex).Engine

            Case LS_CONNECTION.IS_MSSQL, LS_CONNECTION.IS_MSOLAP, LS_CONNECTION.IS_ACCESS
                ' Each block is cut out with its contents, and Replace also removes every
                ' identical copy of it. On MSSQL, "SELECT {MsStart}TOP 5
                ' {MsEnd}{OracleStart}ROWNUM {OracleEnd}x" ends as "SELECT TOP 5 x".
                Do While InStr(SQLcmd, "{OracleStart}")
                    p = InStr(SQLcmd, "{OracleStart}")
                    z = InStr(p, SQLcmd, "{OracleEnd}")
                    If z = 0 Then
                        SystemWarning("sql_FilterMsOracleTags", "Can't find closing {OracleEnd}" & vbLf & SQLcmd)
                        Exit Do
                    End If
                    z += Len("{OracleEnd}")
                    s = Mid(SQLcmd, p, z - p)
                    SQLcmd = Replace(SQLcmd, s, "")
                Loop
                ' Bare markers are then stripped, keeping what they enclosed. This includes a
                ' start marker left behind when its end marker was missing.
                SQLcmd = Replace(SQLcmd, "{MsStart}", "")
                SQLcmd = Replace(SQLcmd, "{MsEnd}", "")
                SQLcmd = Replace(SQLcmd, "{OracleStart}", "")
                SQLcmd = Replace(SQLcmd, "{OracleEnd}", "")

            Case LS_CONNECTION.IS_ORACLE
                Do While InStr(SQLcmd, "{MsStart}")
                    p = InStr(SQLcmd, "{MsStart}")
                    z = InStr(p, SQLcmd, "{MsEnd}")
                    If z = 0 Then
                        SystemWarning("sql_FilterMsOracleTags", "Can't find closing {MsEnd}" & vbLf & SQLcmd)
                        Exit Do
                    End If
                    z += Len("{MsEnd}")
                    s = Mid(SQLcmd, p, z - p)
                    SQLcmd = Replace(SQLcmd, s, "")
                Loop
                SQLcmd = Replace(SQLcmd, "{OracleStart}", "")
                SQLcmd = Replace(SQLcmd, "{OracleEnd}", "")
                SQLcmd = Replace(SQLcmd, "{MsStart}", "")
                SQLcmd = Replace(SQLcmd, "{MsEnd}", "")

        End Select

    End Sub

    ''' <summary>
    ''' Builds a 24-character key string: SecretKey followed by a fixed suffix and spaces, cut to
    ''' 24. "abc" becomes "abc" + "X1234567890" + 10 spaces. Only the first 24 characters of a
    ''' longer key are used.
    ''' </summary>
    Private Function _GenKey(ByVal SecretKey As String) As String
        _GenKey = Left(SecretKey & "X1234567890" & Space(24), 24)
    End Function


    ''' <summary>
    ''' Reverses CodeEncryptTripleDES: Base64-decodes Buffer, then decrypts it with the key from
    ''' _GenKey and the same IV. The provider's default CBC mode and PKCS7 padding are used. Invalid
    ''' Base64 raises a FormatException.
    ''' </summary>
    Public Function CodeDecryptTripleDES(ByVal SecretKey As String, ByVal Buffer As String) As String

        ' This IV must match the one in CodeEncryptTripleDES byte for byte, or decryption gives
        ' wrong text or fails.
        Dim IV() As Byte = New Byte() {18, 52, 86, 120, 144, 171, 205, 239}
        Dim Key() As Byte

        Key = Encoding.UTF8.GetBytes(_GenKey(SecretKey))

        Dim TripleDES As New TripleDESCryptoServiceProvider

        Dim DecodedByte() As Byte

        DecodedByte = Convert.FromBase64String(Buffer)


        Dim decryptMemoryStream As New IO.MemoryStream


        Dim decryptStream As New CryptoStream(decryptMemoryStream, _
                                               TripleDES.CreateDecryptor(Key, IV), _
                                               CryptoStreamMode.Write)

        decryptStream.Write(DecodedByte, 0, DecodedByte.Length)
        ' FlushFinalBlock processes the last block and strips the padding. A wrong key or damaged
        ' data raises a CryptographicException here.
        decryptStream.FlushFinalBlock()


        Return Encoding.UTF8.GetString(decryptMemoryStream.ToArray)

    End Function
    ''' <summary>
    ''' Encrypts the UTF-8 bytes of Buffer with TripleDES and returns the result as Base64, using
    ''' the key from _GenKey and a fixed IV shared with CodeDecryptTripleDES.
    ''' </summary>
    Public Function CodeEncryptTripleDES(ByVal SecretKey As String, ByVal Buffer As String) As String

        Dim IV() As Byte = New Byte() {18, 52, 86, 120, 144, 171, 205, 239}
        Dim Key() As Byte


        Key = Encoding.UTF8.GetBytes(_GenKey(SecretKey))


        Dim TripleDES As New TripleDESCryptoServiceProvider

        Dim EncodedByte() As Byte

        ' Nothing is encrypted as an empty string. Padding makes that one 8-byte block, or 12
        ' Base64 characters, which decrypts back to an empty string rather than Nothing.
        If Buffer Is Nothing Then
            EncodedByte = Encoding.UTF8.GetBytes("")

            Dim emptyMemoryStream As New IO.MemoryStream

            Dim emptyStream As New CryptoStream(emptyMemoryStream, _
                                                TripleDES.CreateEncryptor(Key, IV), _
                                                CryptoStreamMode.Write)

            emptyStream.Write(EncodedByte, 0, EncodedByte.Length)
            emptyStream.FlushFinalBlock()

            Return Convert.ToBase64String(emptyMemoryStream.ToArray)

        End If


        EncodedByte = Encoding.UTF8.GetBytes(Buffer)

        Dim encryptMemoryStream As New IO.MemoryStream

        Dim encryptStream As New CryptoStream(encryptMemoryStream, _
                                              TripleDES.CreateEncryptor(Key, IV), _
                                              CryptoStreamMode.Write)

        encryptStream.Write(EncodedByte, 0, EncodedByte.Length)
        encryptStream.FlushFinalBlock()

        Return Convert.ToBase64String(encryptMemoryStream.ToArray)


    End Function
End Class

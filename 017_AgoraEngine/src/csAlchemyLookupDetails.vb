' Walks the rows of the lookup attached to a field code path, either a fixed list held in the
' product definition or the result of an SQL query. Find resolves the lookup code, its index and
' its category, and resets the cursor. Callers then loop on Eof, read columns through the default
' RowValue property and advance with MoveNext. Fixed lookups keep a 1-based row counter in this
' class, while SQL lookups leave their cursor and values to the base's generic custom lookup.
' ColumnCount, ColumnDescription and ColumnWidth describe the columns for the same category.
Option Strict Off

Public Class csAlchemyLookupDetails

    'Lookup description
    Private AlchemyBase As csAlchemyBase

    'Lookup details
    Private mLookupIndex As Short
    Private mLookupCode As String
    Private mLookupCodePath As String
    ''' <summary>
    ''' Selects the branch taken in every method. IS_NONE makes readers return empty values, zero
    ''' columns and Eof True.
    ''' </summary>
    Private mLookupCategory As csAlchemyConstants.LS_ALCHEMY_LOOKUP
    ''' <summary>
    ''' The 1-based current row, used for fixed lookups only. Find sets it to 1 and MoveNext
    ''' increments it; a value above the table's item count means end of data.
    ''' </summary>
    Private mLookupRowCount As Integer

    'local variables
    Private mLookupTableNo As Short
    Private mLookupFieldNo As Short
    ''' <summary>
    ''' Set when the SQL table is missing, so that Eof reports True whatever the category.
    ''' </summary>
    Private mLookupForceEof As Boolean

    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        AlchemyBase = pAlchemyBase
    End Sub

    ''' <summary>
    ''' Resolves the code path as Find does, but without resetting the row counter or running a
    ''' query. It still overwrites the code, index, category, table and field numbers, so calling it
    ''' between Find and row reads redirects the later reads. An empty code or a failed index lookup
    ''' leaves the category at IS_NONE and gives 0.
    ''' </summary>
    Public Function FindColumnCount(ByRef CodePath As String) As Short
        mLookupCode = AlchemyBase.AlchemyLookupCode(CodePath)
        mLookupCategory = csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE

        If mLookupCode = "" Then
            FindColumnCount = 0
        Else
            AlchemyBase.AlchemyNo(CodePath, mLookupTableNo, mLookupFieldNo, 0, "")
            If AlchemyBase.AlchemyLookupIndex(mLookupCode, mLookupIndex, "oAlchemyLookupDetails.Find " & CodePath) Then
                FindColumnCount = 0
            Else
                mLookupCategory = AlchemyBase.AlchemyLookupCategory(mLookupCode, 0, "oAlchemyLookupDetails.Find Category" & CodePath)
            End If
        End If

        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                FindColumnCount = 0
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                FindColumnCount = 3
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                ' For SQL lookups the count is the number of column items defined on the lookup
                ' table.
                FindColumnCount = curAlchemyDef.Product(AlchemyBase.gProductCurrent).Lookup.Table(mLookupIndex).Count

        End Select
    End Function

    ''' <summary>
    ''' Returns True when there is nothing to read: an empty code, a failed index lookup, a missing
    ''' SQL table or a runtime error. A lookup that resolves to a category returns False.
    ''' </summary>
    Public Function Find(ByRef CodePath As String) As Boolean
        Dim Sql As String
        Dim xAnswer As Boolean
        Dim tmpName As String

        On Error GoTo ErrorHandler

        ' All cursor state is reset first, so a failed resolve does not leave the previous
        ' lookup's values behind.
        mLookupCodePath = CodePath
        mLookupIndex = 0
        mLookupCode = ""
        mLookupCategory = csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
        mLookupRowCount = 1
        mLookupTableNo = 0
        mLookupFieldNo = 0

        mLookupCode = AlchemyBase.AlchemyLookupCode(CodePath)
        mLookupForceEof = False

        If mLookupCode = "" Then
            Return True
        End If

        AlchemyBase.AlchemyNo(CodePath, mLookupTableNo, mLookupFieldNo, 0, "")
        If AlchemyBase.AlchemyLookupIndex(mLookupCode, mLookupIndex, "oAlchemyLookupDetails.Find " & CodePath) Then
            Return True
        End If

        mLookupCategory = AlchemyBase.AlchemyLookupCategory(mLookupCode, 0, "oAlchemyLookupDetails.Find Category" & CodePath)
        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                ' xAnswer is never assigned, so IS_NONE and IS_FIXED both return False without a
                ' query; fixed rows are read from the definition by RowValue.
                Return xAnswer

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                Return xAnswer

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                Dim LookupIndex As Integer = AlchemyBase.gProductCurrent
                Dim RowIndex As Integer = mLookupIndex
                Sql = curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).SQLcmd
                ' The table name below is taken from Sql after this filter call.
                AlchemyBase.AlchemyFieldLookupSQLFilter(Sql, True)
                'Ever lookup is prefixed by the product
                tmpName = AlchemyBase.AlchemySqlTableGetName(Sql)
                ' A missing table shows a translated message and logs the SQL when logging is on.
                ' It then forces Eof and sets the category to IS_NONE, so a caller's read loop
                ' ends at once.
                If AlchemyBase.AlchemySqlTableExists(tmpName, AlchemyBase.AlchemyConnectionIndex()) = False Then
                    AlchemyBase.AlchemyGuiMessage(AlchemyBase.Engine.Language.TransMes("@DOES_NOT_EXIST", curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Description.ToString) & vbLf & AlchemyBase.Engine.Language.TransMes("@TABLE") & " " & AlchemyBase.AlchemySqlTableGetName(Sql), MsgBoxStyle.Exclamation, AlchemyBase.Engine.Language.TransMes("@LOOKUP"), False)
                    If AlchemyBase.Engine.Debug.Logging Then AlchemyBase.Engine.Debug.Log("oAlchemyLookupDetails.Find", "Table does not exist " & AlchemyBase.AlchemySqlTableGetName(Sql) & vbLf & "SQL=" & Sql)
                    mLookupForceEof = True
                    mLookupCategory = csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                    Return True
                End If
                ' Opens the query on the current connection. Its cursor and column values live in
                ' the base's generic custom lookup, which Eof, MoveNext and RowValue read.
                AlchemyBase.AlchemyGenLookupCusFind(AlchemyBase.AlchemyConnectionIndex(), False, Sql, "", "", "")

        End Select

        ' After the SQL branch this returns the default value, False.
        Exit Function

ErrorHandler:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.Find " & CodePath, "Error " & CStr(Err.Number) & " " & ErrorToString())
        ' After an error, later reads behave as they do for an empty lookup.
        mLookupCategory = csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
        Find = True

    End Function

    Public Sub FindExit()
    End Sub

    Public ReadOnly Property Code() As String
        Get
            Code = mLookupCode
        End Get
    End Property

    ''' <summary>
    ''' Returns the enum value as a Short; Option Strict Off allows the implicit narrowing.
    ''' </summary>
    Public ReadOnly Property Category() As Short
        Get
            Category = mLookupCategory
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            ' Looked up on each read from the current code, so it follows the last Find or
            ' FindColumnCount.
            Return AlchemyBase.AlchemyLookupDescription(mLookupCode, "oAlchemyLookupDetails.Title")
        End Get
    End Property

    ''' <summary>
    ''' Column numbers start at 1. For fixed lookups, 1 is the code, 2 the description and 3 the
    ''' short description of the current row, and any other number gives an empty string. For SQL
    ''' lookups, ColNo indexes the current query row, and a number out of range gives "?".
    ''' </summary>
    Default Public ReadOnly Property RowValue(ByVal ColNo As Short) As String
        Get
            Dim xMsg As String = ""

            'The current value

            On Error GoTo ErrorHandler

            RowValue = ""
            Select Case mLookupCategory
                Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                    Exit Property
                Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                    Dim LookupIndex As Integer = AlchemyBase.gProductCurrent
                    Dim RowIndex As Integer = mLookupIndex
                    ' Rejects reads before Find or past the last row. With 3 items, counters 1 to
                    ' 3 can be read, and 4, reached after the third MoveNext, is rejected here.
                    If mLookupRowCount = 0 Or mLookupRowCount > curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Count Then
                        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.RowValue ", "RowCount is invalid, Must use Find Eof MoveNext CodePath=" & mLookupCodePath)
                        RowValue = ""
                        Exit Property
                    End If

                    ' A Combinations value containing a brace is written back to the definition as
                    ' its display-filtered text, so the change holds for every later read of this
                    ' row.
                    If InStr(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Combinations, "{") Then curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Combinations = AlchemyBase.AlchemyDisplayFilter(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Combinations)
                    Select Case ColNo
                        Case 1
                            ' The field's own conversion setting decides how the code is shown. 0
                            ' defers to the lookup table's setting, a positive value converts with
                            ' the field's table, and a negative value leaves the result empty.
                            Select Case curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(mLookupTableNo).Item(mLookupFieldNo).ConvAndCheckLink
                                Case 0
                                    If curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).ConvAndCheckLink Then
                                        ' A True result keeps the raw code; otherwise the
                                        ' converted text placed in xMsg is returned.
                                        If AlchemyBase.AlchemyConvEnglishCodeToUserLocal(mLookupTableNo, mLookupFieldNo, UCase$(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code), xMsg, curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).ConvAndCheckLink) = True Then
                                            RowValue = curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code
                                        Else
                                            RowValue = xMsg
                                        End If
                                    Else
                                        RowValue = curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code
                                    End If

                                Case Is > 0
                                    ' Converts using the field's table and field numbers, with no
                                    ' lookup link (last argument 0).
                                    If AlchemyBase.AlchemyConvEnglishCodeToUserLocal(mLookupTableNo, mLookupFieldNo, UCase$(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code), xMsg, 0) = True Then
                                        ' True means the code has no conversion and xMsg holds the
                                        ' code itself. Rows marked !!FilterOnly!! or whose code
                                        ' is the system Bang value take xMsg. Any other row returns
                                        ' the raw code and raises a warning.
                                        If InStr(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Combinations, "!!FilterOnly!!") Or curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code = AlchemyBase.Engine.System.Bang Then
                                            RowValue = xMsg
                                        Else
                                            RowValue = curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code
                                            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.RowValue ", "Code Type not in conversion table. Code='" & RowValue & "'" & vbLf & "Lookup=" & mLookupCode)
                                        End If
                                    Else
                                        ' A False result returns the raw code unchanged.
                                        RowValue = curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Code
                                    End If
                            End Select

                        Case 2
                            ' Descriptions pass through the display filter on every read but,
                            ' unlike Combinations above, are not written back.
                            RowValue = AlchemyBase.AlchemyDisplayFilter(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).Description)

                        Case 3
                            RowValue = AlchemyBase.AlchemyDisplayFilter(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(mLookupRowCount).ShortDescription)
                    End Select


                Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                    Dim LookupIndex As Integer = AlchemyBase.gProductCurrent
                    Dim RowIndex As Integer = mLookupIndex
                    ' The column number is checked against the number of column items defined for
                    ' the lookup table.
                    If ColNo < 1 Or ColNo > curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Count Then
                        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.RowValue", "Invalid Column No " & CStr(ColNo))
                        RowValue = "?"
                    Else
                        ' The value is taken at ColNo from the base's current custom lookup row
                        ' and converted to a string.
                        RowValue = CStr(AlchemyBase.curAlchemyGUI.GenLookup.Custom.Value(ColNo))
                    End If

            End Select

            Exit Property
ErrorHandler:
            ' The property returns whatever was assigned before the error, usually the empty
            ' string set at the start.
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.RowValue", "Error " & CStr(Err.Number) & " " & ErrorToString())
        End Get
    End Property

    ''' <summary>
    ''' Same mapping as FindColumnCount, but it uses the category set by the last Find and does not
    ''' resolve the code path again.
    ''' </summary>
    Public Function ColumnCount() As Short
        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                ColumnCount = 0
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                ColumnCount = 3
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                ColumnCount = curAlchemyDef.Product(AlchemyBase.gProductCurrent).Lookup.Table(mLookupIndex).Count
        End Select

    End Function

    ''' <summary>
    ''' Headers for fixed lookups are translated fixed labels. SQL headers come from the
    ''' display-filtered description of the column item. An invalid column or an unknown category
    ''' gives "??".
    ''' </summary>
    Public Function ColumnDescription(ByRef ColNo As Short) As String
        Dim LookupIndex As Integer
        Dim RowIndex As Integer

        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                ColumnDescription = ""

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                Select Case ColNo
                    Case 1
                        ColumnDescription = AlchemyBase.Engine.Language.TransMes("@CODE")
                    Case 2
                        ColumnDescription = AlchemyBase.Engine.Language.TransMes("@DESCRIPTION")
                    Case 3
                        ColumnDescription = AlchemyBase.Engine.Language.TransMes("@CD_SHORT_DESC")
                    Case Else
                        ColumnDescription = "??"
                End Select

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                LookupIndex = AlchemyBase.gProductCurrent
                RowIndex = mLookupIndex

                If ColNo < 1 Or ColNo > curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Count Then
                    AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.ColumnDescription", "Invalid Column No " & CStr(ColNo))
                    ColumnDescription = "??"
                    Exit Function
                End If
                ColumnDescription = AlchemyBase.AlchemyDisplayFilter(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(ColNo).Description)

            Case Else
                ColumnDescription = "??"
        End Select
    End Function

    ''' <summary>
    ''' Widths default to 2500, and fixed lookups use 1500, 4000 and 2000 for columns 1 to 3. SQL
    ''' columns read a leading number from the column item's SQLcmd with Val. So "1800" gives 1800,
    ''' while text with no leading digits gives 0 and falls back to 2500.
    ''' </summary>
    Public Function ColumnWidth(ByRef ColNo As Short) As Short
        Dim LookupIndex As Integer
        Dim RowIndex As Integer
        ColumnWidth = 2500


        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                Select Case ColNo
                    Case 1
                        ColumnWidth = 1500
                    Case 2
                        ColumnWidth = 4000
                    Case 3
                        ColumnWidth = 2000
                End Select

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                LookupIndex = AlchemyBase.gProductCurrent
                RowIndex = mLookupIndex
                If ColNo < 1 Or ColNo > curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Count Then
                    AlchemyBase.Engine.Debug.WarningWindow("oAlchemyLookupDetails.ColumnDescription", "Invalid Column No " & CStr(ColNo))
                Else
                    ColumnWidth = CShort(Val(curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Item(ColNo).SQLcmd))
                    If ColumnWidth <= 0 Then ColumnWidth = 2500
                End If

        End Select

    End Function


    ''' <summary>
    ''' The forced flag takes precedence over the category. Fixed lookups end once the counter
    ''' passes the item count; SQL lookups ask the base's custom lookup.
    ''' </summary>
    Public Function Eof() As Boolean
        Dim LookupIndex As Integer
        Dim RowIndex As Integer

        If mLookupForceEof = True Then
            Eof = True

            Exit Function
        End If

        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE
                Eof = True

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                LookupIndex = AlchemyBase.gProductCurrent
                RowIndex = mLookupIndex
                Eof = mLookupRowCount > curAlchemyDef.Product(LookupIndex).Lookup.Table(RowIndex).Count

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                Eof = AlchemyBase.AlchemyGenLookupCusEOF()

        End Select
    End Function

    ''' <summary>
    ''' IS_NONE does nothing, so Eof stays True and loops end. Fixed lookups only advance the
    ''' counter, and the bound is checked at the next Eof or RowValue.
    ''' </summary>
    Public Sub MoveNext()
        Select Case mLookupCategory
            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_NONE

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_FIXED
                mLookupRowCount += 1

            Case csAlchemyConstants.LS_ALCHEMY_LOOKUP.IS_SQL
                AlchemyBase.AlchemyGenLookupCusMoveNext()

        End Select
    End Sub

End Class

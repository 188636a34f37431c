' Exposes the output side of the query currently held by the csAlchemyBase passed to Initialize,
' which must be called before any other member because every member reads AlchemyBase.curAlchemy.
' Members that take a field number first look up Output.Map.Item(no) and either read that map
' entry directly (header, caption, alias, join lookup) or follow its ValueIndex to the Output.Item
' entry holding the value, code path, sort and extract settings. Two independent cursors are kept:
' mListOutputCurrent walks the Output items directly (ListFind, then ListMoveNext until ListEof),
' and FormatTable.Current walks format table entries (FormatTableFind, FormatTableEof,
' FormatTableMoveNext). Row execution (Eof, MoveNext, ExitFind) and buffered output
' (ValuesToBuffer, or ValuesInBlocksStart followed by repeated ValuesInBlocks) are forwarded to
' the base object.
Imports Agora.Engine.csAlchemyConstants

Public Class csAlchemyOutput
    Private AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' Stores the shared base object; all later reads and writes go through it, so changes made
    ''' here are visible to anything else holding the same base.
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        AlchemyBase = pAlchemyBase
    End Sub
    Public ReadOnly Property COLOUR_OUTPUT_REVERSE_SIGN() As Integer
        Get
            COLOUR_OUTPUT_REVERSE_SIGN = 204
        End Get
    End Property

    'Output........................................................................
    Public WriteOnly Property PostProcessControl() As LS_ALCHEMY_OUTPUT_POST_PROCESS

        Set(ByVal Value As LS_ALCHEMY_OUTPUT_POST_PROCESS)

            ' Write-only: the chosen post-process mode is stored on the current query's output and
            ' is not read back anywhere in this class.
            AlchemyBase.curAlchemy.Output.PostProcess.Result = Value


        End Set

    End Property

    Default Public ReadOnly Property VariableType(ByVal no As Short) As LS_ALCHEMY_FIELD_VARTYPE
        Get
            ' Passes the field number straight to the base helper rather than resolving it through
            ' the map here.
            VariableType = AlchemyBase.AlchemyFieldVariableType(no)
        End Get
    End Property
    Public ReadOnly Property ValueHierarchyAgora(ByVal no As Short) As Boolean
        Get

            With AlchemyBase

                ' True when the mapped item's code path ends in "~"; an empty code path gives an
                ' empty Right$ result and so returns False.
                ValueHierarchyAgora = Right$(.curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).CodePath, 1) = "~"
            End With


        End Get
    End Property


    ''' <summary>
    ''' Returns the mapped item's value ready for display, choosing between a built filter segment,
    ''' a code converted to text, or the raw value.
    ''' </summary>
    Public ReadOnly Property ValueHierarchyAdjusted(ByVal no As Short) As Object

        Get
            With AlchemyBase

                ' If table has a child list then we will have to get from (re)cordset
                Select Case (.curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).ExtractMode)

                    ' Extract modes in the 10000 to 19999 range are not returned raw; the value
                    ' and the mode together are handed to AlchemyFilterCompOpSegmentBuild and its
                    ' result is returned instead.
                    Case 10000 To 19999

                        ValueHierarchyAdjusted = AlchemyBase.AlchemyFilterCompOpSegmentBuild(.curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).Value, .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).ExtractMode)

                    Case Else
                        ValueHierarchyAdjusted = .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).Value

                        ' Do we need to convert codes to english?
                        If Len(ValueHierarchyAdjusted) = 1 Then
                            ' Values with a length of one are treated as codes: the value is
                            ' copied into a string, passed by reference with the item's code path
                            ' to AlchemyConvToEnglish, and whatever that call leaves in the string
                            ' is returned.
                            Dim wValue As String

                            wValue = CStr(ValueHierarchyAdjusted)
                            .AlchemyConvToEnglish(.curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).CodePath, wValue, "", False)
                            ValueHierarchyAdjusted = wValue

                        Else

                            ' A Date value that compares equal to zero is returned as an empty
                            ' string, so an unset date shows as blank instead of a date.
                            If VarType(ValueHierarchyAdjusted) = VariantType.Date Then
                                If ValueHierarchyAdjusted = 0 Then
                                    ValueHierarchyAdjusted = ""
                                End If
                            End If

                        End If

                End Select

            End With
        End Get


    End Property

    Public Property Value(ByVal no As Short) As Object

        Get
            With AlchemyBase

                ' Reads through the map entry's ValueIndex, so two map entries pointing at the
                ' same ValueIndex read and write one shared value.
                Value = .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).Value


            End With


        End Get
        Set(ByVal Value As Object)


            With AlchemyBase

                .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).Value = Value


            End With


        End Set

    End Property


    Public Property ValueDescription(ByVal no As Short) As String

        Get
            With AlchemyBase
                ' Like Value, the description lives on the Output item reached through the map,
                ' not on the map entry itself.
                ValueDescription = .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).ValueDescription
            End With


        End Get
        Set(ByVal Value As String)


            With AlchemyBase

                .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).ValueDescription = Value


            End With


        End Set

    End Property
    Public ReadOnly Property FieldCount() As Short
        Get
            ' The field count is the number of map entries, which is the range of field numbers
            ' the other members accept.
            FieldCount = AlchemyBase.curAlchemy.Output.Map.Count
        End Get

    End Property

    Public Property SortUpToColumn() As Short
        Get
            SortUpToColumn = AlchemyBase.curAlchemy.ColumnSortNo
        End Get
        Set(ByVal Value As Short)
            With AlchemyBase
                .curAlchemy.ColumnSortNo = Value
                ' Any value outside 1 to 10 is replaced by 3: setting 0 or 12 stores 3, while
                ' setting 7 stores 7.
                If .curAlchemy.ColumnSortNo < 1 Or .curAlchemy.ColumnSortNo > 10 Then .curAlchemy.ColumnSortNo = 3
            End With
        End Set
    End Property

    'Field  Properties....................................................................
    Public Property Header(ByVal no As Short) As String

        Get
            ' Header and Caption are stored on the map entry, unlike Value and the sort settings,
            ' which live on the Output item.
            Header = AlchemyBase.curAlchemy.Output.Map.Item(no).Header
        End Get
        Set(ByVal Value As String)
            AlchemyBase.curAlchemy.Output.Map.Item(no).Header = Value
        End Set

    End Property
    Public Property Caption(ByVal no As Short) As String

        Get
            Caption = AlchemyBase.curAlchemy.Output.Map.Item(no).Caption


        End Get
        Set(ByVal Value As String)

            AlchemyBase.curAlchemy.Output.Map.Item(no).Caption = Value

        End Set

    End Property
    Public ReadOnly Property CaptionExtended(ByVal no As Short, ByVal Index As Short) As String
        Get
            CaptionExtended = AlchemyBase.curAlchemy.Output.Map.Item(no).Caption

        End Get

    End Property
    Public Property IsAlais(ByVal no As Short) As Boolean
        Get
            IsAlais = AlchemyBase.curAlchemy.Output.Map.Item(no).IsAlias
        End Get
        Set(ByVal Value As Boolean)
            AlchemyBase.curAlchemy.Output.Map.Item(no).IsAlias = Value
        End Set
    End Property
    Public ReadOnly Property CaptionExtendedCount() As Short
        Get
            CaptionExtendedCount = AlchemyBase.curAlchemy.Output.Map.CaptionExtendedCount
        End Get
    End Property
    ''' <summary>
    ''' AdjustSystemUDOs defaults to True and is forwarded unchanged to AlchemyOutputCodePath, which
    ''' builds the returned path.
    ''' </summary>
    Public ReadOnly Property CodePath(ByVal no As Short, Optional ByVal AdjustSystemUDOs As Boolean = True) As String

        Get
            CodePath = AlchemyBase.AlchemyOutputCodePath(no, AdjustSystemUDOs)

        End Get


    End Property
    Public ReadOnly Property CodePathNo(ByVal no As Short) As Short

        Get
            ' Returns the code path number stored on the Output item that the map entry points to.
            CodePathNo = AlchemyBase.curAlchemy.Output.Item(AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex).CodePathNo

        End Get


    End Property

    Public ReadOnly Property IsJoinLookup(ByVal no As Short) As Boolean
        Get
            IsJoinLookup = AlchemyBase.curAlchemy.Output.Map.Item(no).IsJoinLookup
        End Get
    End Property

    Public ReadOnly Property JoinLookupCodePath(ByVal no As Short) As String
        Get
            JoinLookupCodePath = AlchemyBase.curAlchemy.Output.Map.Item(no).JoinLookupCodePath
        End Get
    End Property

    Public ReadOnly Property ExtendtedAttribute(ByVal no As Short) As String
        Get
            ExtendtedAttribute = AlchemyBase.curAlchemy.Output.Item(AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex).ExtendedAttribute
        End Get
    End Property

    ''' <summary>
    ''' Reports the extract mode as first given (ExtractModeOrginal), with the reverse-sign flag
    ''' folded in, whereas ValueHierarchyAdjusted switches on ExtractMode.
    ''' </summary>
    Public ReadOnly Property ExtractType(ByVal no As Short) As LS_ALCHEMY_EXTRACT_MODE
        Get
            With AlchemyBase

                With .curAlchemy.Output
                    Dim lngIndex As Integer

                    lngIndex = .Map.Item(no).ValueIndex
                    ' With the reverse-sign flag set, IS_NONE is reported as its own member
                    ' IS_NONE_REVERSE_SIGN and any other mode is negated, so an original mode of 5
                    ' would be reported as -5; without the flag the original mode is returned as
                    ' it is.
                    If .Item(lngIndex).ExtractReverseSign Then
                        If .Item(lngIndex).ExtractModeOrginal = LS_ALCHEMY_EXTRACT_MODE.IS_NONE Then
                            ExtractType = LS_ALCHEMY_EXTRACT_MODE.IS_NONE_REVERSE_SIGN
                        Else
                            ExtractType = -.Item(lngIndex).ExtractModeOrginal
                        End If
                    Else
                        ExtractType = .Item(lngIndex).ExtractModeOrginal
                    End If
                End With

            End With
        End Get
    End Property

    Public ReadOnly Property SortOrder(ByVal no As Short) As Short
        Get
            SortOrder = AlchemyBase.curAlchemy.Output.Item(AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex).SortOrder
        End Get
    End Property

    Public ReadOnly Property SortDirection(ByVal no As Short) As LS_ALCHEMY_SORT
        Get
            SortDirection = AlchemyBase.curAlchemy.Output.Item(AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex).SortDirection
        End Get
    End Property

    Public ReadOnly Property Hidden(ByVal no As Short) As Boolean
        Get
            Hidden = AlchemyBase.curAlchemy.Output.Item(AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex).Hidden
        End Get
    End Property

    'Executing ASQL...................................................................................
    Public ReadOnly Property ValuesInBlocksEof() As Boolean

        Get
            ' Same check as Eof: whether row execution in the base object has run past its last
            ' row.
            ValuesInBlocksEof = AlchemyBase.AlchemyExecuteEof()

        End Get

    End Property
    Public ReadOnly Property FormatTableRowFrom() As Integer

        Get
            With AlchemyBase
                ' Format table rows are relative to the sheet origin stored by FormatTableFind;
                ' RowFrom 3 with StartRow 5 gives 3 + 5 - 1 = 7, and RowFrom 1 maps to StartRow
                ' itself.
                FormatTableRowFrom = .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).RowFrom + .curAlchemy.FormatTable.StartRow - 1
            End With

        End Get


    End Property

    Public ReadOnly Property FormatTableRowTo() As Integer

        Get
            With AlchemyBase
                FormatTableRowTo = .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).RowTo + .curAlchemy.FormatTable.StartRow - 1
            End With

        End Get


    End Property

    Public ReadOnly Property FormatTableColFrom() As Integer

        Get
            With AlchemyBase

                ' A format entry whose font covers the entire row spans from StartCol; otherwise
                ' its own ColFrom is shifted by the origin, e.g. ColFrom 2 with StartCol 4 gives
                ' 5.
                If .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).Font.EntireRow Then
                    FormatTableColFrom = .curAlchemy.FormatTable.StartCol

                Else
                    FormatTableColFrom = .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).ColFrom + .curAlchemy.FormatTable.StartCol - 1

                End If

            End With


        End Get


    End Property


    Public ReadOnly Property FormatTableColTo() As Integer

        Get
            With AlchemyBase
                ' For entire-row entries the right edge is EndCol, which FormatTableFind sets to
                ' StartCol plus the map count minus one (StartCol 2 with 6 fields gives 7).
                If .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).Font.EntireRow Then
                    FormatTableColTo = .curAlchemy.FormatTable.EndCol

                Else
                    FormatTableColTo = .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).ColTo + .curAlchemy.FormatTable.StartCol - 1

                End If

            End With


        End Get


    End Property
    ''' <summary>
    ''' Position of the list cursor over Output items; 0 means ListFind has not been called yet.
    ''' </summary>
    Private mListOutputCurrent As Short
    Public ReadOnly Property ListEof() As Boolean

        Get
            ' The cursor is at end both before ListFind (value 0) and after it moves past
            ' OutputCount, so valid positions run from 1 to OutputCount.
            ListEof = mListOutputCurrent > AlchemyBase.curAlchemy.Output.OutputCount Or mListOutputCurrent = 0

        End Get


    End Property
    ''' <summary>
    ''' The List properties index Output items directly by the cursor and do not go through the map,
    ''' so they see every output item in stored order.
    ''' </summary>
    Public ReadOnly Property ListAlias() As String

        Get
            With AlchemyBase
                ListAlias = .curAlchemy.Output.Item(mListOutputCurrent).AsDescription
            End With

        End Get


    End Property
    Public ReadOnly Property ListCodePath() As String

        Get
            With AlchemyBase
                ListCodePath = .curAlchemy.Output.Item(mListOutputCurrent).CodePath
            End With

        End Get


    End Property
    Public ReadOnly Property ListCodePathNo() As Short

        Get
            With AlchemyBase
                ListCodePathNo = .curAlchemy.Output.Item(mListOutputCurrent).CodePathNo
            End With

        End Get


    End Property

    ''' <summary>
    ''' Applies the same reverse-sign rule as ExtractType, but to the item under the list cursor.
    ''' </summary>
    Public ReadOnly Property ListExtractMode() As LS_ALCHEMY_EXTRACT_MODE
        Get
            With AlchemyBase
                With .curAlchemy.Output
                    If .Item(mListOutputCurrent).ExtractReverseSign Then
                        If .Item(mListOutputCurrent).ExtractModeOrginal = LS_ALCHEMY_EXTRACT_MODE.IS_NONE Then
                            Return LS_ALCHEMY_EXTRACT_MODE.IS_NONE_REVERSE_SIGN
                        Else
                            Return -.Item(mListOutputCurrent).ExtractModeOrginal
                        End If
                    Else
                        Return .Item(mListOutputCurrent).ExtractModeOrginal
                    End If
                End With
            End With
        End Get
    End Property

    Public ReadOnly Property ListSortOrder() As Short

        Get
            With AlchemyBase
                ListSortOrder = .curAlchemy.Output.Item(mListOutputCurrent).SortOrder
            End With

        End Get


    End Property
    Public ReadOnly Property ListSortDirection() As LS_ALCHEMY_SORT


        Get
            With AlchemyBase
                ListSortDirection = .curAlchemy.Output.Item(mListOutputCurrent).SortDirection
            End With

        End Get


    End Property

    Public ReadOnly Property ListHidden() As Boolean

        Get
            With AlchemyBase
                ListHidden = .curAlchemy.Output.Item(mListOutputCurrent).Hidden
            End With

        End Get


    End Property
    Public ReadOnly Property ListOnColumns() As Boolean

        Get
            With AlchemyBase
                ListOnColumns = .curAlchemy.Output.Item(mListOutputCurrent).OnColumns
            End With

        End Get


    End Property

    Public ReadOnly Property ListExtendedOptions() As String

        Get
            With AlchemyBase
                ListExtendedOptions = .curAlchemy.Output.Item(mListOutputCurrent).ExtendedOptions
            End With

        End Get

    End Property
    Public ReadOnly Property ListExtendedAttributes() As String

        Get
            With AlchemyBase
                ListExtendedAttributes = .curAlchemy.Output.Item(mListOutputCurrent).ExtendedAttribute
            End With

        End Get


    End Property
    'Alchemy Commands.............................................................................
    Public Sub Clear()

        ' Forwards to the base clear routine with only its third flag set.
        AlchemyBase.AlchemyClear(False, False, True)


    End Sub


    ''' <summary>
    ''' All settings are forwarded unchanged to AlchemyOutputAdd, which does the actual
    ''' registration; ExtendedOptions defaults to an empty string.
    ''' </summary>
    Public Sub Add(ByRef CodePath As String,
                   ByRef ExtractMode As LS_ALCHEMY_EXTRACT_MODE,
                   ByRef SortOrder As Short,
                   ByRef SortDirection As LS_ALCHEMY_SORT,
                   ByRef CodePathNo As Short,
                   Optional ByVal ExtendedOptions As String = "")


        AlchemyBase.AlchemyOutputAdd(CodePath, ExtractMode, SortOrder, SortDirection, CodePathNo, ExtendedOptions)

    End Sub


    ''' <summary>
    ''' Together with MoveNext and ExitFind, this drives the row-by-row execution held in the base
    ''' object.
    ''' </summary>
    Public Function Eof() As Boolean

        Eof = AlchemyBase.AlchemyExecuteEof()

    End Function
    Public Sub ExitFind()

        AlchemyBase.AlchemyExecuteExit()

    End Sub
    Public Sub MoveNext()

        AlchemyBase.AlchemyExecuteMoveNext()

    End Sub
    Public Function ExtractModeDescGet(ByRef PassExtractType As LS_ALCHEMY_EXTRACT_MODE) As String

        ' The second argument is always False here.
        ExtractModeDescGet = AlchemyBase.AlchemyExtractTypeDescriptionGet(PassExtractType, False)

    End Function
    Public Function GroupDetailsGet(ByVal no As Integer) As String
        ' Any runtime error jumps to Catch_, which ends the function with its default result of
        ' Nothing.
        On Error GoTo Catch_
1:
        ' Field numbers beyond the map count, or map entries with ValueIndex 0, return Nothing
        ' without touching the shared definition.
        If AlchemyBase.curAlchemy.Output.Map.Count < no Then Exit Function
        If AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex = 0 Then Exit Function

        With AlchemyBase

            With .curAlchemy.Output
                Dim lngIndex As Integer

                lngIndex = AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex
                ' The group filter comes from the shared query definition, indexed by the base's
                ' current product, then the item's table number and field number.
                GroupDetailsGet = mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(.Item(lngIndex).TableNo).Item(.Item(lngIndex).FieldNo).GroupFilter
            End With
        End With
        Exit Function

Catch_:
    End Function
    Public Function ValueFormatTableRequired(ByRef no As Short) As Boolean

        ' Per-item format tables are consulted only when the output reports calculated-field
        ' format tables; otherwise the result is False without reading the item.
        If AlchemyBase.curAlchemy.Output.CalFieldsFormatTablesPresent Then
            With AlchemyBase
                ValueFormatTableRequired = .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).FormatTable.Required
            End With

        Else
            ValueFormatTableRequired = False

        End If

    End Function

    Public Sub ValueFormatTableFontAttrSet(ByRef no As Short)
        If AlchemyBase.curAlchemy.Output.CalFieldsFormatTablesPresent Then
            With AlchemyBase
                ' Fills the same OutputFont slot that FormatTableFontAttrSet fills, here from the
                ' field's own format table rather than the current format table entry.
                AlchemyBase.curAlchemy.FormatTable.OutputFont = .curAlchemy.Output.Item(.curAlchemy.Output.Map.Item(no).ValueIndex).FormatTable.Font
            End With

        End If

    End Sub

    Public Function CodePathGroom(ByRef CodePath As String) As String

        CodePathGroom = CodePath
        Dim wString As String = ""

        ' InStr returns a nonzero position when the marker is found, which counts as True.
        If InStr(CodePath, "#System get super") Then

            ' When the tag helper returns True the code path is returned unchanged; otherwise the
            ' text it placed in wString replaces it.
            If AlchemyBase.AlchemyControlTagsGetBetween(CodePath, "{FilterKey1", "}", "", wString) Then Exit Function
            CodePathGroom = wString

        End If

    End Function
    Public Function MaxLength(ByRef no As Short) As Short

        ' The length limit is derived from the mapped item's code path by the base helper, not
        ' read from a stored field.
        MaxLength = AlchemyBase.AlchemyFieldMaxLengthFromCodePath(AlchemyBase.curAlchemy.Output.Item(AlchemyBase.curAlchemy.Output.Map.Item(no).ValueIndex).CodePath)

    End Function

    Public Sub ValuesInBlocksStart(ByRef OutputHeader As Boolean, ByRef OutputCaptions As Boolean)

        ' Drops any earlier block state before recording the new header and caption choices and
        ' marking the next ValuesInBlocks call as the first.
        AlchemyBase.curAlchemy.OutputInBlocks = Nothing
        With AlchemyBase

            .curAlchemy.OutputInBlocks.OutputHeader = OutputHeader
            .curAlchemy.OutputInBlocks.OutputCaptions = OutputCaptions
            .curAlchemy.OutputInBlocks.Start = True

        End With

    End Sub
    Public Function ValuesInBlocks(ByRef Buffer As String, ByRef RowCount As Integer) As Boolean
        With AlchemyBase
            ' Only the first call after ValuesInBlocksStart clears the start flag, resets RowCount
            ' and passes the header and caption flags; later calls pass False for both so the
            ' header is written once, and keep the caller's RowCount.
            If .curAlchemy.OutputInBlocks.Start Then
                .curAlchemy.OutputInBlocks.Start = False

                RowCount = 0
                ' Both block calls pass 10 as the last argument, where ValuesToBuffer passes 0.
                ValuesInBlocks = AlchemyBase.AlchemyOutputValuesToBuffer(Buffer, RowCount, .curAlchemy.OutputInBlocks.OutputHeader, .curAlchemy.OutputInBlocks.OutputCaptions, 10)

            Else
                ValuesInBlocks = AlchemyBase.AlchemyOutputValuesToBuffer(Buffer, RowCount, False, False, 10)

            End If
        End With

    End Function
    Public Function ValuesToBuffer(ByRef Buffer As String, ByRef RowCount As Integer, ByRef OutputHeader As Boolean, ByRef OutputCaptions As Boolean) As Boolean


        ' Unlike the later block calls, every call here restarts RowCount at zero before filling
        ' the buffer.
        RowCount = 0
        ValuesToBuffer = AlchemyBase.AlchemyOutputValuesToBuffer(Buffer, RowCount, OutputHeader, OutputCaptions, 0)

    End Function
    Public Function FormatTableRequired() As Boolean

        ' Stays False unless calculated-field format tables are present and at least one format
        ' table entry exists.
        If AlchemyBase.curAlchemy.Output.CalFieldsFormatTablesPresent Then
            FormatTableRequired = AlchemyBase.curAlchemy.FormatTable.Count > 0

        End If

    End Function

    Public Sub FormatTableFind(ByRef StartRow As Integer, ByRef StartCol As Integer)
        With AlchemyBase
            ' Resets the format cursor to the first entry and records the sheet origin that the
            ' FormatTableRow and FormatTableCol properties add to their relative positions, so it
            ' must run before those are read.
            .curAlchemy.FormatTable.Current = 1
            .curAlchemy.FormatTable.StartRow = StartRow
            .curAlchemy.FormatTable.StartCol = StartCol
            ' The last column is one less than StartCol plus the field count, e.g. StartCol 1 with
            ' 4 fields gives EndCol 4.
            .curAlchemy.FormatTable.EndCol = .curAlchemy.FormatTable.StartCol + AlchemyBase.curAlchemy.Output.Map.Count - 1

        End With

    End Sub
    Public Function FormatTableEof() As Boolean

        With AlchemyBase
            ' End is reached past the last entry or at once when the table is empty, so callers
            ' loop while this is False.
            FormatTableEof = .curAlchemy.FormatTable.Current > .curAlchemy.FormatTable.Count Or .curAlchemy.FormatTable.Count = 0

        End With


    End Function
    Public Sub FormatTableMoveNext()

        With AlchemyBase
            .curAlchemy.FormatTable.Current = .curAlchemy.FormatTable.Current + 1

        End With

    End Sub

    Public Sub FormatTableFontAttrSet()

        With AlchemyBase
            ' Copies the font of the entry under the format cursor into OutputFont; call
            ' FormatTableEof first, since the cursor is not range-checked here.
            .curAlchemy.FormatTable.OutputFont = .curAlchemy.FormatTable.Item(.curAlchemy.FormatTable.Current).Font

        End With

    End Sub

    Public Function ListFind() As Boolean

        ' Places the list cursor on the first Output item so the List properties read item 1 until
        ' ListMoveNext advances it.
        mListOutputCurrent = 1
    End Function
    Public Sub ListMoveNext()

        ' Advances without a bounds check; ListEof turns True once the cursor passes OutputCount.
        mListOutputCurrent += 1
    End Sub


End Class

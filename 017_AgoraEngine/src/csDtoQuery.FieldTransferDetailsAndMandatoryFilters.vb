' Builds the description, attributes and usage rules for a single field code path, and lists the
' mandatory filter fields of a query. Every value comes from the Alchemy field, product and table
' services, which hold shared current state. MandatoryFiltersGet first pushes the query into
' Alchemy with TransferQueryToAlchemy. It then walks Alchemy's mandatory filter enumeration to
' create one csDtoFieldItem per code path, and fills each one through FieldTranferDetails.
' FieldTranferDetails applies its blocks in a fixed order, and later blocks override the category,
' filter mode, lookup category and flags set by earlier ones, so moving a block changes results.
Option Strict Off
Option Explicit On

Imports Agora.Alchemy

Partial Public Class csDtoQuery

    '*** Objects

    Friend Function FieldTranferDetails(ByVal CodePath As String, ByVal QueryMode As LS_QUERY_MODE, ByRef pFieldItem As csDtoFieldItem) As Boolean
        '************************************************************
        'Description:
        'Params:    CodePath    -   Code Path with these typres of structures:
        '                           [TE]   code path -> TABLE.FIELD_CODE
        '                           [STC]           -> TABLE=+FIELD_CODE:-OP1_CODE
        '           QueryMode   -   Query Mode Used
        'Depends:
        'Returns  : TRUE if an error occurred.
        '*************************************************************

        Dim ErrorDescrip As String
        ' Receives, by reference from IsTableModifierRequired, the code path of the table modifier
        ' this field depends on.
        Dim tblCode As String = ""
        Dim pListMember As String
        Dim pAllowAllFlag As Boolean

        ' Fills pFieldItem from Alchemy in stages: basics, SQL type, filter range, lookup
        ' category, special categories, string and filter allowances, consolidation, join lookup
        ' adjustments, table data, mandatory status, ALL permission and defaults. Returns False on
        ' success and True if any exception escapes.
        Try

            'Check
            If pFieldItem Is Nothing Then
                ' pFieldItem is ByRef, so the caller receives the new instance. Existing items are
                ' not reset, and flags such as AllowOutput, AllowLikeSearches, AllowSegments,
                ' AllowComparisonOperators and Consolidation are set only on some paths, so a
                ' reused item keeps their old values otherwise.
                pFieldItem = New csDtoFieldItem
            End If

            'Assign Values
            With pFieldItem
                '
                'Basic needed Details
                '
                .CodePath = CodePath
                .Description = Alchemy.Field.Description(CodePath)
                .DescriptionWithPath = Alchemy.Field.DescriptionWithPath(CodePath, "")
                ' DataType decides the fallback lookup category, the string-only allowances and
                ' the join lookup member category below.
                .DataType = Alchemy.Field.VariableType(CodePath)
                '
                'Atttributes
                '
                .Product.Code = Alchemy.Product.Code
                ' The product fields come from Alchemy's current product, not from CodePath. They
                ' therefore reflect whatever query was last transferred to Alchemy.
                .Product.Description = Alchemy.Product.Description
                .Product.FentenoCode = Alchemy.Product.FentenoCode
                .Product.AlriVikubCode = Alchemy.Product.SubCode
                .Attributes.DecimalPlaces = Alchemy.Field.DecimalPlaces(CodePath)
                .Attributes.MaxLength = Alchemy.Field.MaxLength(CodePath)
                ' Alchemy levels start at 1, so a top-level field gets depth 0 and a level 3 field
                ' gets depth 2. Depth later limits consolidation to depths 0 and 1.
                .Attributes.Depth = Alchemy.Field.Level(CodePath) - 1
                .Attributes.IsMeasure = Alchemy.Field.HasGroupFilter(CodePath, "Sum")
                .Attributes.IsSpecial = Alchemy.Field.HasGroupFilter(CodePath, "Special")
                .Attributes.Extended = Alchemy.AlchemyBase.AlchemyFieldExtendedBuffer(CodePath)
                .Attributes.IsUniqueCode = Alchemy.AlchemyBase.AlchemyFieldIsUniqueCodeFromCodePath(CodePath)
                .Attributes.IsCombinationField = Alchemy.AlchemyBase.AlchemyFieldIsCombinationFieldFromCodePath(CodePath)
                .Attributes.CategoryCode = Alchemy.AlchemyBase.AlchemyFieldCateoryCodeFromCodePath(CodePath)
                .Attributes.RelatedField = Alchemy.AlchemyBase.AlchemyFieldRelatedFieldFromCodePath(CodePath)

                '
                'Usedge Rules Reset
                '
                .Rules.AllowHierarchies = Alchemy.Field.IsHierarchyPossible(CodePath)
                ' Both join flags start False and are raised only by the matching SQL type case
                ' below.
                .Rules.IsJoin = False
                .Rules.IsJoinLookup = False
                .Rules.IsHeader = Alchemy.Field.IsHeader(CodePath)

                '
                'Sets Alchemy Type
                '
                Select Case Alchemy.AlchemyBase.AlchemyFieldSQLType(CodePath)

                    ' A join lookup path without ":=" (InStr returns 0) is the lookup header
                    ' itself and is not a measure. A path containing ":=" is a member field
                    ' handled as a normal field.
                    Case LE_ALCHEMY_SQLTYPE.IS_JOIN_LOOKUP
                        .Rules.IsJoinLookup = True
                        If InStr(.CodePath, ":=") = 0 Then
                            .Rules.IsHeader = True
                            .Attributes.IsMeasure = False
                            .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN_LOOKUP
                        Else
                            .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_NORMAL
                            ' Output is only switched on here, never off, so a suppressed member
                            ' keeps whatever AllowOutput already held.
                            If Alchemy.Field.HasGroupFilter(CodePath, "SuppressOutput") = False Then
                                .Rules.AllowOutput = True
                            End If
                        End If

                    ' Plain and XML joins are treated alike: both are headers and joins, and
                    ' neither touches AllowOutput.
                    Case LE_ALCHEMY_SQLTYPE.IS_JOIN, LE_ALCHEMY_SQLTYPE.IS_JOIN_XML
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN
                        .Rules.IsJoin = True
                        .Rules.IsHeader = True


                    ' Group start and end markers are headers and get no lookup or table data
                    ' below.
                    Case LE_ALCHEMY_SQLTYPE.IS_START
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_GROUP_START
                        .Rules.IsHeader = True


                    Case LE_ALCHEMY_SQLTYPE.IS_END
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_GROUP_END
                        .Rules.IsHeader = True


                    ' Ordinary fields take their output permission directly from the
                    ' "SuppressOutput" group filter.
                    Case Else
                        If Alchemy.Field.HasGroupFilter(CodePath, "SuppressOutput") = True Then
                            .Rules.AllowOutput = False
                        Else
                            .Rules.AllowOutput = True
                        End If

                End Select

                '
                'Are Filters Possible ?
                '
                Select Case Alchemy.AlchemyBase.AlchemyFieldRange(CodePath)
                    ' Any range value other than these three leaves FilterMode unchanged.
                    Case LS_ALCHEMY_FIELD_RANGE.IS_RANGE
                        .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_RANGE

                    Case LS_ALCHEMY_FIELD_RANGE.IS_SINGLE
                        .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_SINGLE

                    Case LS_ALCHEMY_FIELD_RANGE.IS_DENIED
                        .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_NOT_ALLOWED

                End Select

                ' A join lookup member limited to single-value filtering is widened to range
                ' filtering.
                If .Rules.IsJoinLookup And Not .Rules.IsHeader Then
                    If .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_SINGLE Then
                        .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_RANGE
                    End If
                End If


                '
                'Sets the Lookup Category
                '
                If .Rules.IsJoin Or .Rules.IsHeader Then
                    ' Joins and headers have no lookup list of their own.
                    .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NONE
                Else

                    '
                    ' Sets the Lookp Category from the Alhemy type Formatted Date
                    '
                    Dim pLookupMode As csDtoLookup.LS_LOOKUP_CATEGORY = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NONE
                    ' An explicit Alchemy lookup kind wins. Otherwise the category comes from the
                    ' data type: currency, percent and integer types map to number, all date types
                    ' to date, nodes to none, and unknown types to string.
                    Select Case Alchemy.Field.LookupCategory(CodePath)
                        Case LS_ALCHEMY_LOOKUP.IS_FIXED
                            pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST

                        Case LS_ALCHEMY_LOOKUP.IS_SQL
                            pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST

                        Case LS_ALCHEMY_LOOKUP.IS_FIXED_HIERARCHY
                            pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY

                        Case LS_ALCHEMY_LOOKUP.IS_SQL_HIERARCHY
                            pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY

                        Case Else
                            Select Case .DataType
                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_STRING

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER
                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DATE
                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DATE
                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DATE

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_PERIOD

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_TIME
                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_TIME

                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_NODE
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NONE

                                Case Else
                                    pLookupMode = csDtoLookup.LS_LOOKUP_CATEGORY.IS_STRING

                            End Select
                    End Select

                    .Attributes.LookupCategory = pLookupMode
                End If


                'Is Driver for Lookup Modification
                If Alchemy.Field.IsTableModifierRequired(CodePath, tblCode) Then
                    ' Written only when a modifier is required; otherwise
                    ' DependsOnTableModifierCodePath keeps its previous value.
                    .Rules.DependsOnTableModifierCodePath = tblCode
                End If
                .Rules.IsLookupDriver = Alchemy.Field.IsLookupDriver(CodePath)

                ' Select Case True takes the first case whose call returns True and skips the
                ' rest. Super fields therefore win over table modifiers, which win over calculated
                ' fields. A header that matches none of the first three never gets the hierarchy
                ' category. These categories replace any join or group category set above.
                Select Case True  ' SEE http://www.gotdotnet.com/Community/MessageBoard/Thread.aspx?id=640380 for SelectTrue
                    '******************************************************************************

                    Case Alchemy.Field.IsSuper(CodePath)
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_SUPER_FIELD

                    Case Alchemy.Field.IsTableModifier(CodePath)
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_TABLE_MODIFIER

                    Case Alchemy.Field.IsCalculated(CodePath)
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_UDO
                        ' A calculated field may disable filtering even when its range allowed it.
                        If Alchemy.Field.CalculatedAllowFilter(CodePath) = False Then
                            'Not possible to filter
                            .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_NOT_ALLOWED
                        End If

                    Case Alchemy.Field.IsHeader(CodePath)
                        .Rules.IsHeader = True

                    Case Alchemy.Field.IsHierarchy(CodePath, True, False)
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_HIERARCHY

                End Select
                '******************************************************************************
                '*** END SEE http://www.gotdotnet.com/Community/MessageBoard/Thread.aspx?id=640380
                '

                '
                'Specifc Allows
                '
                If .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_NORMAL And Not .Rules.IsHeader Then
                    ' Plain fields never get a Category assigned above, so this test uses the
                    ' value the item already holds.
                    Select Case .DataType

                        Case LS_ALCHEMY_FIELD_VARTYPE.IS_STRING

                            ' String fields lose hierarchies when they have a fixed list, are join
                            ' lookups, or allow only single or no filtering. Only the remaining
                            ' case enables LIKE and segment searches, and only as far as Alchemy's
                            ' SQL support allows.
                            Select Case True
                                Case .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                                    .Rules.AllowHierarchies = False

                                Case .Rules.IsJoinLookup
                                    .Rules.AllowHierarchies = False

                                Case .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_NOT_ALLOWED
                                    .Rules.AllowHierarchies = False

                                Case .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_SINGLE
                                    .Rules.AllowHierarchies = False

                                Case Else
                                    .Rules.AllowLikeSearches = Alchemy.AlchemyBase.AlchemyIsSqlLikePossible()
                                    .Rules.AllowSegments = Alchemy.AlchemyBase.AlchemyIsSqlSegmentPossible()

                            End Select

                    End Select

                    ' The empty cases leave multiple filters off and comparison operators
                    ' untouched. Every other normal field gets multiple filters, and every type
                    ' except period also gets comparison operators.
                    .Rules.AllowMultipleFilters = False
                    Select Case True
                        Case .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                        Case .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_NOT_ALLOWED
                        Case .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_SINGLE
                        Case Else
                            Select Case .DataType
                                Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                                Case Else
                                    .Rules.AllowComparisonOperators = True
                            End Select
                            .Rules.AllowMultipleFilters = True
                    End Select

                End If

                '
                ' Process
                '
                '   -   Consolidation
                Select Case QueryMode
                    ' Data link and task queries never get consolidation. Other modes allow it
                    ' only at depth 0 or 1.
                    Case csDtoQuery.LS_QUERY_MODE.IS_DATA_LINK, csDtoQuery.LS_QUERY_MODE.IS_TASK

                    Case Else
                        Select Case .Attributes.Depth
                            Case 0, 1

                            Case Else
                                ' Skips only consolidation; every later step still runs.
                                GoTo OUT
                        End Select

                        ' Only the first character of the converted path counts. "?" gives
                        ' plus-only consolidation, but only for super fields whose product allows
                        ' it. "%" gives plus-minus. Anything else leaves Consolidation as it was.
                        Select Case Left(Alchemy.AlchemyBase.AlchemyFieldConvAndCheck(CodePath), 1)
                            Case "?"
                                If .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_SUPER_FIELD Then
                                    If Alchemy.AlchemyBase.AlchemyProductIsConsoldationPossible(CodePath) Then
                                        .Rules.Consolidation = csDtoFieldRules.LS_FIELD_CONSOLIDATION.IS_PLUS_ONLY
                                    End If
                                End If

                            Case "%"
                                .Rules.Consolidation = csDtoFieldRules.LS_FIELD_CONSOLIDATION.IS_PLUS_MINUS
                        End Select
                End Select
OUT:
                '   -   Join Lookup Special Process
                If .Rules.IsJoinLookup Then
                    ' A join lookup header becomes IS_JOIN_LOOKUP and is forced to range
                    ' filtering, whatever the range mapping above gave.
                    If .Rules.IsHeader Then
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN_LOOKUP
                        .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_RANGE

                    Else
                        ' A member field is normal, and its lookup category is recomputed from its
                        ' type alone. Unlike the earlier fallback, any unlisted type here becomes
                        ' number, not string.
                        .Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_NORMAL

                        Select Case .DataType
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                                .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_STRING

                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE, LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                                .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DATE

                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME, LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                                .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_TIME

                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                                .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_PERIOD

                            Case Else
                                .Attributes.LookupCategory = csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER

                        End Select

                        ' ErrorDescrip serves as the output buffer for the member's extra
                        ' description. For example, "Customer" with "Name" becomes "Customer /
                        ' Name". The depth then grows by one, so a depth 1 member reports depth 2.
                        ErrorDescrip = ""
                        FieldTranferDetailsJoinLookupGetDesc(.CodePath, ErrorDescrip)
                        .Description = .Description & " / " & ErrorDescrip
                        .DescriptionWithPath = .DescriptionWithPath & " / " & ErrorDescrip

                        'Change Depth
                        .Attributes.Depth = .Attributes.Depth + 1
                    End If

                End If

                '
                'Table Data
                '
                If ((Not .Rules.IsHeader) Or .Rules.IsJoin) Or .Rules.IsJoinLookup Then
                    ' Runs for non-headers, joins and join lookups, so group markers and other
                    ' headers keep no table data. The user code and descriptions are read by calls
                    ' that take no table code, so they follow the table selected by the preceding
                    ' find call. When the find returns True, "??" is stored instead.
                    .Table.Code = Alchemy.AlchemyBase.AlchemyCodePathGetTable(.CodePath, .Rules.IsJoin)
                    If Alchemy.AlchemyBase.AlchemyTableFind(.Table.Code, False, False) = True Then
                        .Table.UserCode = "??"
                        .Table.Description = "??"
                        .Table.DescriptionExtended = "??"

                    Else
                        .Table.UserCode = Alchemy.AlchemyBase.AlchemyTableCodeUser()
                        .Table.Description = Alchemy.AlchemyBase.AlchemyTableDescription(False)
                        .Table.DescriptionExtended = Alchemy.AlchemyBase.AlchemyTableDescriptionExtended(False)

                    End If
                End If
                ' Headers are never mandatory.
                .Rules.IsManadtoryFilter = False
                If Not .Rules.IsHeader Then
                    ' Restarts Alchemy's mandatory filter enumeration without super fields. The
                    ' loop ends when ManditoryFilterGet returns True and has no early exit, so
                    ' each member is compared exactly against CodePath.
                    Alchemy.Field.ManditoryFilterStart(False)
                    pListMember = ""
                    Do Until Alchemy.Field.ManditoryFilterGet(pListMember)
                        If pListMember = .CodePath Then
                            .Rules.IsManadtoryFilter = True
                        End If
                    Loop
                End If
                'Allows the ALL
                .Rules.AllowALL = False
                ' For a mandatory, filterable normal or table modifier field, the flag is True in
                ' data link and task modes and otherwise equals single-value filtering. Simple
                ' lookup categories get the inverse of that flag. For example, an interactive
                ' range filter on a string gives flag False, so AllowALL is True. List and
                ' hierarchy lookups let Alchemy decide. A mandatory field that cannot be filtered
                ' keeps AllowALL False.
                If .Rules.IsManadtoryFilter Then
                    If Not .Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_NOT_ALLOWED Then
                        Select Case .Category
                            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_NORMAL, csDtoFieldItem.LS_FIELD_CATEGORY.IS_TABLE_MODIFIER
                                pAllowAllFlag = False

                                Select Case QueryMode
                                    Case csDtoQuery.LS_QUERY_MODE.IS_DATA_LINK, csDtoQuery.LS_QUERY_MODE.IS_TASK
                                        pAllowAllFlag = True
                                    Case Else
                                        pAllowAllFlag = (.Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_SINGLE)
                                End Select

                                Select Case .Attributes.LookupCategory
                                    Case csDtoLookup.LS_LOOKUP_CATEGORY.IS_TIME, csDtoLookup.LS_LOOKUP_CATEGORY.IS_PERIOD, csDtoLookup.LS_LOOKUP_CATEGORY.IS_DATE, csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER, csDtoLookup.LS_LOOKUP_CATEGORY.IS_STRING
                                        If pAllowAllFlag Then
                                            .Rules.AllowALL = False

                                        Else
                                            .Rules.AllowALL = True
                                        End If
                                    Case Else
                                        .Rules.AllowALL = Alchemy.Field.LookupAllowsALL(CodePath, pAllowAllFlag)

                                End Select

                            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN_LOOKUP

                                .Rules.AllowALL = False

                            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_SUPER_FIELD
                                .Rules.AllowALL = False

                            ' Mandatory calculated fields always allow ALL.
                            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_UDO
                                .Rules.AllowALL = True

                            Case Else
                                .Rules.AllowALL = False

                        End Select

                    End If

                Else
                    ' Optional fields allow ALL unless they are headers, hierarchies or join
                    ' lookups. Fixed lists defer to Alchemy.
                    If .Rules.IsHeader Then
                        .Rules.AllowALL = False
                    Else
                        Select Case .Category
                            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_HIERARCHY, csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN_LOOKUP
                                .Rules.AllowALL = False

                            Case Else
                                Select Case .Attributes.LookupCategory
                                    Case csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                                        .Rules.AllowALL = Alchemy.Field.LookupAllowsALL(CodePath, True)

                                    Case Else
                                        .Rules.AllowALL = True

                                End Select
                        End Select
                    End If

                End If

                ' Headers never take multiple filters, overriding the allowance set earlier.
                If .Rules.IsHeader Then
                    .Rules.AllowMultipleFilters = False
                End If

                '
                'Important: Filter Values may change depending of the table of the Codepath
                '
                Try
                    ' Fills the two default filter values. Any exception here is swallowed, so the
                    ' defaults keep their previous values and the method still reports success.
                    Alchemy.AlchemyBase.AlchemyFilterDefaultValuesGet(CodePath, .DefaultValue(0), .DefaultValue(1))
                Catch
                End Try

            End With

            '
            'Well Done
            '
            FieldTranferDetails = False


        Catch ex As Exception
            ' Any failure marks the whole call as an error and leaves pFieldItem partly filled.
            FieldTranferDetails = True

        End Try


    End Function

    ''' <summary>
    ''' Returns a feedback list whose Item is Nothing on success. On success pFieldList holds one
    ''' filled item per mandatory filter; it stays Nothing when the query transfer reports problems.
    ''' </summary>
    Public Function MandatoryFiltersGet(ByVal pQueryItem As csDtoQueryItem, ByVal SuperFields As Boolean, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
        '************************************************************
        'Description:   Returns the Mnadtatory Filters with the Defaults Values ( inherited )
        '               from the following hierarchy: QueryItem -> Product -> Table -> Field
        'Params:
        'Depends:
        'Returns  :
        '*************************************************************

        Dim pListMember As String = ""
        Dim pFieldItem As csDtoFieldItem
        Dim pListm As Integer

        Dim LinkType As csDtoQuery.LS_QUERY_VALIDATION
        Dim SBFeedback As New csDtoQueryFeedBackList

        ' pFieldList is cleared first, so an early return never hands back a stale list.
        pFieldList = Nothing
        '
        'Init Alchemy
        '
        Try
            ' Super field queries are validated at product level; all others at table level.
            If SuperFields Then
                LinkType = LS_QUERY_VALIDATION.IS_LEVEL_1_PRODUCT
            Else
                LinkType = LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE
            End If
            SBFeedback = TransferQueryToAlchemy(pQueryItem, LinkType, False)

            ' Any feedback from the transfer stops the call, and pFieldList stays Nothing.
            If Not SBFeedback.Item Is Nothing Then
                Return SBFeedback
            End If

            '
            'Transfer
            '
            pFieldList = New csDtoFieldList

            ' The enumeration is fully consumed before details are filled, because
            ' FieldTranferDetails restarts it for each field with ManditoryFilterStart(False).
            Alchemy.Field.ManditoryFilterStart(SuperFields)

            Do Until Alchemy.Field.ManditoryFilterGet(pListMember)
                pFieldItem = pFieldList.Add
                pFieldItem.CodePath = pListMember
            Loop

            ' Item is Nothing when Alchemy lists no mandatory filters.
            If Not (pFieldList.Item Is Nothing) Then
                For pListm = 0 To pFieldList.Item.Length - 1
                    ' The error result is ignored, so a field that fails stays partly filled in
                    ' the list and the loop continues.
                    FieldTranferDetails(pFieldList.Item(pListm).CodePath, pQueryItem.QueryMode, pFieldList.Item(pListm))
                    ' Without super fields, any item classed as a super field is reported as a
                    ' table modifier instead.
                    If Not SuperFields Then
                        If pFieldList.Item(pListm).Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_SUPER_FIELD Then
                            pFieldList.Item(pListm).Category = csDtoFieldItem.LS_FIELD_CATEGORY.IS_TABLE_MODIFIER
                        End If
                    End If
                Next pListm
            End If

        Catch ex As Exception
            ' Exceptions become one internal error entry tagged with the query's product code. Any
            ' list built so far stays in pFieldList.
            SBFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "", pQueryItem.ProductCode)

        End Try

        ' Returns the transfer feedback, possibly with an added internal error.
        Return SBFeedback

    End Function

End Class

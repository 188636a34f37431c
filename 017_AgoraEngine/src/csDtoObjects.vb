' DTO item and list classes of the engine: the public fields that the web-service proxy copies
' (035, 044, 045, 053) and the engine's own callers read and write.

Public Enum LS_PRODUCT_SERIAL_MODULE_CAT
    ''' <summary>
    ''' Members without a value count up from zero, so IS_FENTENO is 0 and IS_APPLICATION is 1. The
    ''' explicit 2 and 3 below carry on that sequence, so each member here has its own number, and a
    ''' field of this type that was never set reads as IS_FENTENO.
    ''' </summary>
    IS_FENTENO
    IS_APPLICATION
    ' Names the setup (034) uses: a locked module (the engine reports none, so every module is
    ' validated) and the category its serial editor gives a module it saves.
    LS_PRODUCT_SERIAL_MODULE_LOCKED = 2
    LS_PRODUCT_CAT_SERIAL = 3
End Enum

''' <summary>
''' A user's password policy. Every field has a usable default on a new instance, so a reader never
''' meets Nothing here: Password is the empty string, the numbers are zero, the flags are False and
''' ExpiryDate is the default Date.
''' </summary>
<Serializable()> Public Class csDtoUserAdminPassword
    Public Password As String = ""
    Public ExpiresAfterDays As Integer
    Public ExpiryDate As Date
    Public IsMandatory As Boolean
    Public MinLength As Short
    Public IsComplex As Boolean
    Public ForceChange As Boolean
End Class

<Serializable()> Public Class csDtoUserAdminProfile
    Public Code As String = ""
    Public Description As String = ""
End Class

''' <summary>
''' A user together with its profile, password policy, security, mapping and logon status. The five
''' nested groups are created with New when the item is built, so something like
''' item.Password.MinLength can be read at once. Category starts at its enum's zero member.
''' </summary>
<Serializable()> Public Class csDtoUserAdminItem
    Public Code As String = ""
    Public Description As String = ""
    Public Category As csDtoUserAdmin.LS_USER_CATEGORY
    Public Profile As New csDtoUserAdminProfile
    Public Password As New csDtoUserAdminPassword
    Public IntegratedSecurity As New csDtoUserAdminIntegratedSecurity
    Public ProductMapping As New csDtoUserAdminProductMapping
    Public LogonStatus As New csDtoUserAdminItemLogonStatus
End Class

''' <summary>
''' Item stays Nothing until the first Add, so code that walks the list checks for Nothing before
''' reading Item.Length.
''' </summary>
<Serializable()> Public Class csDtoUserAdminList
    Public Item() As csDtoUserAdminItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserAdminItem
        ' Works out the new length. With no array yet, Count is 1; otherwise it is one more than
        ' the current length. With three items, Count becomes 4 and the new item lands at index 3.
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ' ReDim Preserve builds a new array of the new length and copies the old references
        ' across. Items returned by earlier Add calls therefore stay in the list, but each call
        ' copies the whole array, so adding n items one at a time costs time in proportion to n
        ' squared.
        ReDim Preserve Item(Count - 1)
        ' The grown slot starts as Nothing. Filling it here means every slot of Item holds an item
        ' after Add, and the caller fills in the returned object's fields in place.
        Item(Count - 1) = New csDtoUserAdminItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoProductModuleAppItem
    Public UserMax As Integer
    Public UserCurrent As Integer
    Public ExpiryDate As Date
End Class

''' <summary>
''' A licensed module. Its string fields start as the empty string, but the arrays Application and
''' SubModuleEnabled start as Nothing rather than as empty arrays, so code that reads them checks
''' for Nothing first.
''' </summary>
<Serializable()> Public Class csDtoProductModuleItem
    Public FentenoCode As String = ""
    Public SerialID As Short
    Public ModuleId As Short
    Public Description As String = ""
    Public SerialKey As String = ""
    Public SerialKeyInvalid As Boolean
    Public ExpiryDate As Date
    Public SoftwareSupplier As String = ""
    Public AuthorProductRegistration As String = ""
    Public Application() As csDtoProductModuleAppItem
    Public UserConcurrentMode As Boolean
    Public UserAllocSuppress As Boolean
    Public UserAllocUnlimited As Boolean
    Public Attributes As String = ""
    Public SubModuleEnabled() As Boolean
    Public MapsToApplication As LS_APPLICATION
    Public Licensee As String = ""
    Public LicenseeNo As String = ""
    Public BrandID As Integer
    Public WarningNoOfDays As Integer
    Public AccessDenied As Boolean
    Public Expired As Boolean
    Public ExpiresSoon As Boolean
    Public ExpiresSoonDays As Long
    ''' <summary>
    ''' Left unset, this reads as IS_FENTENO, the enum's zero member.
    ''' </summary>
    Public Category As LS_PRODUCT_SERIAL_MODULE_CAT
End Class

''' <summary>
''' Unlike the user and field lists, this list has no Add. Whoever builds it sizes and fills Item,
''' and Item is Nothing when nothing was put in.
''' </summary>
<Serializable()> Public Class csDtoProductModuleList
    Public Item() As csDtoProductModuleItem
End Class

<Serializable()> Public Class csDtoProductBranding
    Public IconLarge() As Byte
    Public IconSmall() As Byte
End Class

<Serializable()> Public Class csDtoProductPermissions
    Public DemoMode As Boolean
    Public Denied As Boolean
End Class

''' <summary>
''' A product's connection facts. The strings start empty, so an unset server, DSN or user name
''' reads as the empty string rather than Nothing.
''' </summary>
<Serializable()> Public Class csDtoProductConnection
    Public OEMtoANSI As Boolean
    Public Multiple As Boolean
    Public IsSubConnection As Boolean
    Public Databse As String = ""
    Public ServerName As String = ""
    Public DSN As String = ""
    Public UserName As String = ""
    Public ConnectionStringDisplay As String = ""
End Class

<Serializable()> Public Class csDtoProductLimitations
    Public LikeSearches As Boolean
    Public NullSearches As Boolean
    Public Segments As Boolean
    Public CaseInsensitive As Boolean
    Public TopPercent As Boolean
    Public TopRows As Boolean
    Public TopRowsEmulation As Boolean
    Public SortMax As Short
End Class

''' <summary>
''' A product whose settings are grouped in four nested objects plus a module list, all created with
''' New on construction so they can be read at once. Flags is an array that stays Nothing until it
''' is set.
''' </summary>
<Serializable()> Public Class csDtoProductItem
    Public Code As String = ""
    Public FentenoCode As String = ""
    Public AlriVikubCode As String = ""
    Public Description As String = ""
    Public Version As String = ""
    Public CompileDate As Date
    Public IsVisible As Boolean
    Public IsPrimary As Boolean
    Public HasSuperFields As Boolean
    Public Limitations As New csDtoProductLimitations
    Public Connection As New csDtoProductConnection
    Public Permissions As New csDtoProductPermissions
    Public Branding As New csDtoProductBranding
    Public Flags() As Boolean
    ''' <summary>
    ''' Modules exists from construction, but its own Item array is still Nothing, so a product with
    ''' no modules has Modules.Item of Nothing.
    ''' </summary>
    Public Modules As New csDtoProductModuleList
End Class

<Serializable()> Public Class csDtoProductList
    Public Item() As csDtoProductItem
End Class

''' <summary>
''' Members count from zero, so a new instance has MailSystem set to IS_MAPI. The four
''' system-specific settings objects below all exist from construction, whichever system is chosen.
''' </summary>
<Serializable()> Public Class csDtoSystemEmail
    Public Enum LS_EMAIL_SYSTEM
        IS_MAPI
        IS_SMTP
        IS_VIM
        IS_LOTUS
    End Enum
    Public MailSystem As csDtoSystemEmail.LS_EMAIL_SYSTEM
    Public PassedTest As Boolean
    Public UserName As String = ""
    Public Password As String = ""
    Public ReplyAddress As String = ""
    Public TimeOut As Integer
    Public SMTP As New csDtoSystemEmailSMTP
    Public MAPI As New csDtoSystemEmailMAPI
    Public POP As New csDtoSystemEmailPOP
    Public LOTUS As New csDtoSystemEmailLOTUS
End Class

<Serializable()> Public Class csDtoSystemSerialisation
    Public Licensee As String = ""
    Public LicenseeNo As String = ""
    Public ExpiryDate As Date
    Public SoftwareSupplier As String = ""
    Public ModeDemo As Boolean
    Public ModeDeveloper As Boolean
    Public IsInvalid As Boolean
End Class

<Serializable()> Public Class csDtoSystemAssembly
    Public Version As String = ""
    Public VersionBuild As String = ""
End Class

<Serializable()> Public Class csDtoStoreServerList
    Public Item() As csDtoStoreServerItem
End Class

<Serializable()> Public Class csDtoStoreServerItem
    Public Group As String = ""
    Public Code As String = ""
    Public DataInteger As Integer
    Public DataText1 As String = ""
    Public DataText2 As String = ""
    Public DataText3 As String = ""
    Public DataText4 As String = ""
End Class

<Serializable()> Public Class csDtoLookupHierarchyListItem
    Public Enum LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
        IS_NORMAL
        IS_HEADER_ONLY
        ''' <summary>
        ''' By counting, IS_NORMAL is 0 and IS_HEADER_ONLY is 1, so the separator's explicit 2
        ''' continues the sequence without a clash.
        ''' </summary>
        LS_LOOKUP_HIERARCHY_ITEM_CATEGORY_SEPARATOR = 2
        ' Names the query tool (051) uses: a header-only item is a branch; its tree nodes carry
        ' these categories (20 fields, 30 tables, 35 branches, 50 superfield values, as the tool
        ' sets them), and the node kinds the engine does not name.
        lk_item_branch = IS_HEADER_ONLY
        ''' <summary>
        ''' lk_item_branch above is only a second name for 1, not a new value. The numbers from here
        ''' on, 20 to 57, lie clear of 0 to 2, so a node category never equals an item category.
        ''' </summary>
        item = 20
        table = 30
        group = 35
        superitem = 50
        fenteno = 51
        fenteno_group = 52
        task = 53
        tableFct = 54
        relation = 55
        dimension = 56
        other = 57
    End Enum
    ''' <summary>
    ''' A new item reads as IS_NORMAL, the zero member.
    ''' </summary>
    Public Category As csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
    Public FilterCode As String = ""
    Public ID As Integer
    Public Depth As Short
    Public ParentID As Integer
    Public ParentCode As String = ""
    Public ChildCode As String = ""
    Public Value() As String
End Class

<Serializable()> Public Class csDtoLookupDateReportingCodeItem
    Public Code As String = ""
    Public DateValue As Date
End Class

<Serializable()> Public Class csDtoLookupDateReportingCodeList
    Public Item() As csDtoLookupDateReportingCodeItem
End Class

<Serializable()> Public Class csDtoLookupDateCurrentItem
    Public OffsetDay As Integer
    Public OffsetMonth As Integer
    Public OffsetYear As Integer
    Public ReportingPeriodCode As String = ""
End Class

''' <summary>
''' SelectionMode defaults to IS_RANGE, which its enum fixes at 0. Item is Nothing until it is
''' filled.
''' </summary>
<Serializable()> Public Class csDtoLookupDateCurrent
    Public ShowTime As Boolean
    Public SelectionMode As csDtoLookup.LS_LOOKUP_DATE_SELECTION
    Public Item() As csDtoLookupDateCurrentItem
End Class

<Serializable()> Public Class csDtoLookupPeriodValueItem
    Public Period As Integer
    Public PeriodDisplay As String = ""
End Class

<Serializable()> Public Class csDtoLookupPeriodReportingCodeItem
    Public Code As String = ""
    Public CurrentPeriod As Integer
    Public CurrentPeriodDisplay As String = ""
End Class

<Serializable()> Public Class csDtoLookupPeriodReportingCodeList
    Public Item() As csDtoLookupPeriodReportingCodeItem
End Class

<Serializable()> Public Class csDtoLookupPeriodCalTypeItem
    Public Code As String = ""
    Public Description As String = ""
    Public Plus1Visible As Boolean
    Public Plus2Visible As Boolean
    Public Plus3Visible As Boolean
    Public SelectionMode As csDtoLookup.LS_LOOKUP_PERIOD_SELECTION
End Class

<Serializable()> Public Class csDtoLookupPeriodCalTypeList
    Public Item() As csDtoLookupPeriodCalTypeItem
End Class

<Serializable()> Public Class csDtoLookupPeriodCurrent
    Public MaxPeriods As Short
    Public CurrentPeriod As Integer
    Public AllowZeroPeriods As Boolean
    Public FromValue As Integer
    Public ToValue As Integer
    Public FromValueDisplay As String = ""
    Public ToValueDisplay As String = ""
    Public CalType As String = ""
    Public Plus1 As Integer
    Public Plus2 As Integer
    Public ReportingPeriodCode As String = ""
End Class

<Serializable()> Public Class csDtoLookupFixedListItem
    Public FilterCode As String = ""
    Public Icon() As Byte
    Public Value() As String
End Class

<Serializable()> Public Class csDtoLookupDynamicListItem
    Public FilterCode As String = ""
    Public Value() As String
End Class

<Serializable()> Public Class csDtoLookupColumnItem
    Public Description As String = ""
    Public Width As Short
End Class

<Serializable()> Public Class csDtoLookupColumnList
    Public Item() As csDtoLookupColumnItem
End Class

''' <summary>
''' Six classes here inherit csDtoLookupList: this one, the date list, the period value list, the
''' period list, the fixed list and the dynamic list. Any of them can sit in csDtoLookup.Details,
''' which is typed as the base, so reading a subclass's own fields from Details needs a cast to that
''' subclass.
''' </summary>
<Serializable()> Public Class csDtoLookupHierarchyList
    Inherits csDtoLookupList
    Public CurrentIndex As Integer
    Public DefaultFilterCode As String = ""
    Public Columns As New csDtoLookupColumnList
    Public Item() As csDtoLookupHierarchyListItem
End Class

<Serializable()> Public Class csDtoLookupDateList
    Inherits csDtoLookupList
    Public Current As New csDtoLookupDateCurrent
    Public ReportingCodes As New csDtoLookupDateReportingCodeList
End Class

<Serializable()> Public Class csDtoLookupPeriodValueList
    Inherits csDtoLookupList
    Public Item() As csDtoLookupPeriodValueItem
End Class

''' <summary>
''' A period lookup carries four nested groups, all created on construction. ValueList is itself a
''' lookup list by inheritance, held inside another one.
''' </summary>
<Serializable()> Public Class csDtoLookupPeriodList
    Inherits csDtoLookupList
    Public Current As New csDtoLookupPeriodCurrent
    Public CalTypes As New csDtoLookupPeriodCalTypeList
    Public ReportingCodes As New csDtoLookupPeriodReportingCodeList
    Public ValueList As New csDtoLookupPeriodValueList
End Class

<Serializable()> Public Class csDtoLookupFixedList
    Inherits csDtoLookupList
    Public CurrentIndex As Integer
    Public DefaultFilterCode As String = ""
    Public Columns As New csDtoLookupColumnList
    Public Item() As csDtoLookupFixedListItem
End Class

<Serializable()> Public Class csDtoLookupDynamicList
    Inherits csDtoLookupList
    Public PartialListState As Boolean
    Public PartialListVisible As Boolean
    Public Columns As New csDtoLookupColumnList
    Public Item() As csDtoLookupDynamicListItem
End Class

<Serializable()> Public Class csDtoLookupSelectionItem
    Public Value() As String
End Class

<Serializable()> Public Class csDtoLookupSelectionList
    Public Item() As csDtoLookupSelectionItem
End Class

<Serializable()> Public Class csDtoLookup
    ''' <summary>
    ''' Members without a value count up from 0, so IS_NONE is 0 and IS_STRING is 9. The aliases
    ''' below reuse those numbers: LS_LO_PERIOD, CLS_LOOKUP_PERIODS and IS_PERIOD all equal 5, so a
    ''' Select Case with separate arms for two of them only ever takes the first. ToString on an
    ''' aliased value may return any one of its names.
    ''' </summary>
    Public Enum LS_LOOKUP_CATEGORY
        IS_NONE
        IS_DYNAMIC_LIST
        IS_FIXED_LIST
        IS_FIXED_HIERARCHY
        IS_DYNAMIC_HIERARCHY
        IS_PERIOD
        IS_DATE
        IS_TIME
        IS_NUMBER
        IS_STRING
        ' Names the lookup forms (011) use: the same categories under their spelling, and the lookup
        ' kinds the engine does not name.
        LS_LOOKUP_CATEGORY_DYNAMIC = IS_DYNAMIC_LIST
        LS_LOOKUP_CATEGORY_FIXED = IS_FIXED_LIST
        CLS_LOOKUP_FIXED_LIST = IS_FIXED_LIST
        CLS_LOOKUP_PERIODS = IS_PERIOD
        ''' <summary>
        ''' The extra kinds start at 100, above every counted member. Across both blocks of names,
        ''' each extra kind has a number of its own between 100 and 121.
        ''' </summary>
        LS_LOOKUP_CATEGORY_HIERARCHY = 100
        LS_LOOKUP_CATEGORY_HIERARCHY_POPULATE = 101
        LS_LOOKUP_CATEGORY_MASK_DYNAMIC = 102
        LS_LOOKUP_CATEGORY_MASK_MAIN = 103
        LS_LOOKUP_CATEGORY_SELECTION = 104
        CLS_LOOKUP_GL_ACCOUNTS = 110
        CLS_LOOKUP_GROUP_CODES = 111
        CLS_LOOKUP_INVENTORY_STOCK_LOCATION = 112
        CLS_LOOKUP_LAYOUT_CODES = 113
        CLS_LOOKUP_PURCHASE_ORDER = 114
        CLS_LOOKUP_STOCK_ITEMS = 115
        ' Names the query tool (051) uses.
        lk_category_fixed_list = IS_FIXED_LIST
        lk_category_hierarchy = LS_LOOKUP_CATEGORY_HIERARCHY
        LS_LO_PERIOD = IS_PERIOD
        LS_LO_DATE = IS_DATE
        LOOKUP_CATEGORY_DYNAMIC_DOMAIN = IS_DYNAMIC_LIST
        LOOKUP_CATEGORY_HIERARCHY_AUTOEXPAND_DOMAIN = 116
        LOOKUP_CATEGORY_HIERARCHY_NONE_EXPAND_DOMAIN = 117
        LOOKUP_CATEGORY_HIERARCHY_NONE_BALANCE = 118
        LOOKUP_CATEGORY_FIELD = 119
        LOOKUP_CATEGORY_NONE_DOMAIN = 120
        LS_LO_BALANCE = 121
    End Enum
    ''' <summary>
    ''' This enum has the same member names as LS_LOOKUP_CATEGORY but different numbers. IS_STRING
    ''' is 0 here but 9 there, and IS_DATE is 5 here but 6 there, so a value converted between the
    ''' two enums by its number lands on a different member.
    ''' </summary>
    Public Enum LS_LOOKUP_DATATYPE
        IS_STRING
        IS_NUMBER
        IS_PERIOD
        IS_TABLE
        IS_PRODUCT
        IS_DATE
        IS_TIME
        LS_LOOKUP_DATATYPE_HIERARCHY_CODE = 100
    End Enum
    ''' <summary>
    ''' By counting, IS_SINGLE is 0, IS_RANGE is 1 and IS_MULIPLE is 2. The CLS_ names reuse 0 and
    ''' 2, while CLS_LOOKUP_SELECT_LIST takes 3, a mode that no IS_ member names.
    ''' </summary>
    Public Enum LS_LOOKUP_SELECT_MODE
        IS_SINGLE
        IS_RANGE
        IS_MULIPLE
        CLS_LOOKUP_SELECT_SINGLE = IS_SINGLE
        CLS_LOOKUP_SELECT_MULTI = IS_MULIPLE
        CLS_LOOKUP_SELECT_LIST = 3
    End Enum
    ''' <summary>
    ''' The date and period selection enums both give IS_RANGE 0 and IS_SINGLE 1, one with explicit
    ''' values and one by counting. A new lookup of either kind therefore starts in range mode.
    ''' </summary>
    Public Enum LS_LOOKUP_DATE_SELECTION
        IS_RANGE = 0
        IS_SINGLE = 1
    End Enum
    Public Enum LS_LOOKUP_PERIOD_SELECTION
        IS_RANGE
        IS_SINGLE
    End Enum
    ''' <summary>
    ''' The defaults are Category IS_NONE, SelectionMode IS_SINGLE and DataType IS_STRING, each
    ''' being its enum's zero member.
    ''' </summary>
    Public Category As csDtoLookup.LS_LOOKUP_CATEGORY
    Public Title As String = ""
    Public SelectionMode As csDtoLookup.LS_LOOKUP_SELECT_MODE
    Public DataType As csDtoLookup.LS_LOOKUP_DATATYPE
    Public CodePath As String = ""
    Public Value() As String
    Public SelectionList As New csDtoLookupSelectionList
    ''' <summary>
    ''' Details is not created on construction. It stays Nothing until a concrete lookup list is
    ''' assigned to it.
    ''' </summary>
    Public Details As csDtoLookupList
End Class

<Serializable()> Public Class csDtoFieldItem
    ''' <summary>
    ''' Counted from zero, IS_NORMAL is 0 and IS_GROUP_END is 8. Hierarchy and
    ''' LS_FIELD_CATEGORY_TABLEMODIFIER are second names for 5 and 4, and the explicit 9 below is
    ''' the first number past the counted members.
    ''' </summary>
    Public Enum LS_FIELD_CATEGORY
        IS_NORMAL
        IS_JOIN
        IS_JOIN_LOOKUP
        IS_SUPER_FIELD
        IS_TABLE_MODIFIER
        IS_HIERARCHY
        IS_UDO
        IS_GROUP_START
        IS_GROUP_END
        Hierarchy = IS_HIERARCHY
        LS_FIELD_CATEGORY_TABLEMODIFIER = IS_TABLE_MODIFIER
        ' Names the query tool (051) uses for mandatory filters.
        ft_mandatory_table_modifier = IS_TABLE_MODIFIER
        ft_mandatory_parameter_filter = 9
    End Enum
    Public Enum LS_FIELD_FILTER_MODE
        ''' <summary>
        ''' By counting, IS_RANGE is 0, IS_SINGLE is 1 and IS_NOT_ALLOWED is 2. Four of the names
        ''' below alias these, and only LS_FIELD_FILTER_MODE_MULTISE adds a new value, 3. A new
        ''' csDtoFieldRules therefore has FilterMode set to IS_RANGE.
        ''' </summary>
        IS_RANGE
        IS_SINGLE
        IS_NOT_ALLOWED
        LSFFM_Single = IS_SINGLE
        LS_FIELD_FILTER_MODE_SINGLEVALUE = IS_SINGLE
        ' Names the query tool's lookup (051) uses.
        LS_FIELD_FILTER_MODE_SINGLESE = IS_SINGLE
        LS_FIELD_FILTER_MODE_NOFILTER = IS_NOT_ALLOWED
        LS_FIELD_FILTER_MODE_MULTISE = 3
    End Enum
    Public CodePath As String = ""
    Public Description As String = ""
    Public DescriptionWithPath As String = ""
    Public DataType As LS_ALCHEMY_FIELD_VARTYPE
    Public Category As csDtoFieldItem.LS_FIELD_CATEGORY
    Public Comments As String = ""
    ''' <summary>
    ''' The four nested groups exist from construction, while DefaultValue is an array left as
    ''' Nothing.
    ''' </summary>
    Public Rules As New csDtoFieldRules
    Public Attributes As New csDtoFieldAttributes
    Public Product As New csDtoFieldItemProductDetails
    Public Table As New csDtoFieldItemTableDetails
    Public DefaultValue() As String
End Class

<Serializable()> Public Class csDtoFieldRules
    Public Enum LS_FIELD_CONSOLIDATION
        IS_NONE
        IS_PLUS_ONLY
        IS_PLUS_MINUS
    End Enum
    Public FilterMode As csDtoFieldItem.LS_FIELD_FILTER_MODE
    Public DependsOnTableModifierCodePath As String = ""
    Public IsLookupDriver As Boolean
    Public IsJoin As Boolean
    Public IsJoinLookup As Boolean
    Public IsHeader As Boolean
    Public IsManadtoryFilter As Boolean
    Public AllowLikeSearches As Boolean
    Public AllowComparisonOperators As Boolean
    Public AllowSegments As Boolean
    Public AllowHierarchies As Boolean
    Public AllowMultipleFilters As Boolean
    Public AllowOutput As Boolean
    Public AllowALL As Boolean
    ''' <summary>
    ''' Consolidation defaults to IS_NONE, the zero member.
    ''' </summary>
    Public Consolidation As csDtoFieldRules.LS_FIELD_CONSOLIDATION
End Class

<Serializable()> Public Class csDtoFieldAttributes
    Public IsMeasure As Boolean
    Public IsSpecial As Boolean
    Public IsUniqueCode As Boolean
    Public IsCombinationField As Boolean
    Public DecimalPlaces As Short
    Public MaxLength As Short
    Public Depth As Short
    Public Extended As String = ""
    ''' <summary>
    ''' A new field's LookupCategory is IS_NONE.
    ''' </summary>
    Public LookupCategory As csDtoLookup.LS_LOOKUP_CATEGORY
    Public CategoryCode As String = ""
    Public RelatedField As String = ""
End Class

<Serializable()> Public Class csDtoFieldItemProductDetails
    Public Code As String = ""
    Public FentenoCode As String = ""
    Public AlriVikubCode As String = ""
    Public Description As String = ""
End Class

<Serializable()> Public Class csDtoFieldItemTableDetails
    Public Code As String = ""
    Public UserCode As String = ""
    Public Description As String = ""
    Public DescriptionExtended As String = ""
End Class

<Serializable()> Public Class csDtoFieldCodePathItem
    Public CodePath As String = ""
End Class

<Serializable()> Public Class csDtoFieldCodePathList
    Public Item() As csDtoFieldCodePathItem
End Class

''' <summary>
''' ErrorsDetected starts as False. Item and Feedback are Nothing until DefineSize sizes them.
''' </summary>
<Serializable()> Public Class csDtoRecordSetList
    Public ErrorsDetected As Boolean
    Public Item() As csDtoRecordSet
    Public Feedback() As csDtoQueryFeedBackList
    
    ''' <summary>
    ''' Sizes Item and Feedback to one slot per query, each slot Nothing until it is filled.
    ''' </summary>
    Public Sub DefineSize(ByVal Count As Integer)
        ' ReDim without Preserve drops any earlier contents. Count 3 gives bounds 0 to 2, which is
        ' three slots. Count 0 gives bound -1, an empty array rather than Nothing, unlike the
        ' lists whose empty state is an Item of Nothing.
        ReDim Item(Count - 1)
        ' Feedback gets the same length as Item, so index i in both arrays belongs to the same
        ' query.
        ReDim Feedback(Count - 1)
    End Sub
End Class

<Serializable()> Public Class csDtoTreeHierarchyList
    Public Item() As csDtoTreeHierarchyItem
End Class

<Serializable()> Public Class csDtoTreeHierarchyItem
    Public Category As Integer
    Public NodeID As Integer
    Public ParentID As Integer
    Public NodeType As Short
    Public NodeSubType As Short
    Public Code As String = ""
    Public Title As String = ""
    Public Comments As String = ""
    Public Link1ID As Integer
    Public Link2ID As Integer
    Public Other As Integer
    Public ModifiedBy As String = ""
    Public Modified As Date
    Public Locked As Short
    Public Password As String = ""
    Public Other2 As Integer
    Public InvalidCRC As Boolean
End Class

<Serializable()> Public Class csDtoDictionaryItem
    Public Code As String = ""
    Public Comment As String = ""
    Public CreatedBy As String = ""
    Public UpdatedBy As String = ""
    Public Created As Date
    Public Updated As Date
    Public Locked As Boolean
    Public Description() As String
End Class

<Serializable()> Public Class csDtoDictionaryList
    Public Item() As csDtoDictionaryItem
End Class

<Serializable()> Public Class csDtoLanguageItem
    Public Index As Short
    Public Id As LS_LANGUAGE
    Public Description As String = ""
    Public InternalDescription As String = ""
    Public FontName As String = ""
    Public FontNameFixedWidth As String = ""
    Public FontNameAlternatives() As String
    Public FontCharSet As Short
    Public FontSizeMin As Single
    Public ShortCutsAreInBrackets As Boolean
End Class

<Serializable()> Public Class csDtoLanguageList
    Public IdDefault As LS_LANGUAGE
    Public Item() As csDtoLanguageItem
End Class

<Serializable()> Public Class csDtoTranslationParms
    Public Value As String = ""
End Class

<Serializable()> Public Class csDtoTranslationItem
    Public Code As String = ""
    Public Description As String = ""
    Public Parms() As csDtoTranslationParms
    Public ShortCuts As String = ""
End Class

<Serializable()> Public Class csDtoTranslateList
    Public LangaugeId As LS_LANGUAGE
    Public Item() As csDtoTranslationItem
End Class

''' <summary>
''' A branch and its items nest into a tree: each csDtoTreeRecursiveItem holds a branch, and that
''' branch's Item array holds further items.
''' </summary>
<Serializable()> Public Class csDtoTreeRecursiveBranch
    Public TableCode As String = ""
    Public Item() As csDtoTreeRecursiveItem
End Class

<Serializable()> Public Class csDtoTreeRecursiveItem
    Public CodePath As String = ""
    Public Description As String = ""
    Public DescriptionWithPath As String = ""
    Public Category As csDtoTree.LS_TREE_NODE_CATEGORY
    Public IsMeasure As Boolean
    Public IsSpecial As Boolean
    Public IsJoin As Boolean
    Public DataType As LS_ALCHEMY_FIELD_VARTYPE
    ''' <summary>
    ''' Each new item creates its branch at once, but that branch's Item array is Nothing. Building
    ''' one item therefore creates no deeper levels, and a leaf is an item whose branch has an Item
    ''' of Nothing.
    ''' </summary>
    Public Item As New csDtoTreeRecursiveBranch
    Public Length As Single
End Class

<Serializable()> Public Class csDtoTreeRecursiveList
    Public ProductCode As String = ""
    Public TableCode As String = ""
    Public TableUserCode As String = ""
    Public TableDescription As String = ""
    Public TableVisible As Boolean
    Public QueryMode As LS_QUERY_MODE
    Public DepthLimit As Short
    Public NodeCount As Integer
    Public Item() As csDtoTreeRecursiveItem
End Class

<Serializable()> Public Class csDtoTreeItemTableDetails
    Public Code As String = ""
    Public UserCode As String = ""
    Public Description As String = ""
End Class

<Serializable()> Public Class csDtoTreeItem
    Public CodePathParent As String = ""
    Public CodePath As String = ""
    Public Description As String = ""
    Public DescriptionWithPath As String = ""
    Public Category As csDtoTree.LS_TREE_NODE_CATEGORY
    Public Table As New csDtoTreeItemTableDetails
    Public Depth As Short
    Public IsMeasure As Boolean
    Public IsSpecial As Boolean
    Public IsJoin As Boolean
    Public IsHeader As Boolean
    Public DataType As LS_ALCHEMY_FIELD_VARTYPE
    Public Length As Single
    Public LookupCategory As csDtoLookup.LS_LOOKUP_CATEGORY
End Class

<Serializable()> Public Class csDtoTreeListTableDetails
    Public Code As String = ""
    Public UserCode As String = ""
    Public Description As String = ""
    Public DescriptionExtended As String = ""
End Class

<Serializable()> Public Class csDtoTreeListProductDetails
    Public Code As String = ""
    Public FentenoCode As String = ""
    Public AlriVikubCode As String = ""
    Public Description As String = ""
End Class

<Serializable()> Public Class csDtoTreeList
    Public Product As New csDtoTreeListProductDetails
    Public Table As New csDtoTreeListTableDetails
    Public QueryMode As LS_QUERY_MODE
    Public Item() As csDtoTreeItem
End Class

<Serializable()> Public Class csDtoTablePermissions
    Public SummaryReport As Boolean
    Public SummaryLink As Boolean
    Public DetailReport As Boolean
    Public DataLink As Boolean
    Public Tasks As Boolean
    Public AllowInsert As Boolean
    Public AllowDelete As Boolean
    Public AllowUpdate As Boolean
    Public Hidden As Boolean
End Class

<Serializable()> Public Class csDtoTableItem
    Public CodeInternal As String = ""
    Public CodeEndUser As String = ""
    Public Description As String = ""
    Public DecriptionExtended As String = ""
    Public Visible As Boolean
    Public SqlTableName As String = ""
    Public Permissions As New csDtoTablePermissions
    Public FilterGroup As String = ""
    Public IsFact As Boolean
    Public IsDimension As Boolean
    Public FactCategory As String = ""
    Public DimensionCategory As String = ""
End Class

<Serializable()> Public Class csDtoTableList
    Public Item() As csDtoTableItem
End Class

<Serializable()> Public Class csDtoProductDirectoryItem
    ''' <summary>
    ''' A new item's defaults are Category IS_STANDARD, Compare IS_NONE and Action IS_NONE, the zero
    ''' member of each enum.
    ''' </summary>
    Public Enum LS_ALCHEMY_PRODUCT_DIR_ACTION
        IS_NONE = 0
        IS_UPDATE = 1
    End Enum
    Public Enum LS_ALCHEMY_PRODUCT_DIR_CATEGORY
        IS_STANDARD = 0
        IS_CUSTOM = 1
        IS_EXTENSION = 2
        IS_NO_SERIAL_REQUIRED = 3
    End Enum
    ''' <summary>
    ''' eUpdate and eNew are second names for 1 and 4 and add no new values.
    ''' </summary>
    Public Enum LS_ALCHEMY_PRODUCT_DIR_COMPARE
        IS_NONE = 0
        IS_NEW_VERSION = 1
        IS_SAME_VERSION = 2
        IS_OLD_VERSION = 3
        IS_NOT_INSTALLED = 4
        IS_INCOMPATIABLE = 5
        ' Names the product update control (011) uses.
        eUpdate = IS_NEW_VERSION
        eNew = IS_NOT_INSTALLED
    End Enum
    Public Category As csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_CATEGORY
    Public Compare As csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE
    Public Action As csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_ACTION
    Public Code As String = ""
    Public Version As String = ""
    Public Description As String = ""
    Public BuildDate As Date
    Public Comments As String = ""
    Public Author As String = ""
    Public BaseApplicationVersion As String = ""
    Public Platforms As String = ""
    Public SerialIndex As Integer
    Public Directory As String = ""
    Public ProductFilename As String = ""
    Public Flags As String = ""
    Public ExtensionDependences As String = ""
    Public ExtensionMasterFentenoCode As String = ""
    Public ZippedDirectoryImage() As Byte
    Public Branding As New csDtoProductBranding
    Public Reserved() As String
    Public ReservedDate As Date
End Class

<Serializable()> Public Class csDtoProductDirectoryList
    Public CurrentApplicationVersion As String = ""
    Public Item() As csDtoProductDirectoryItem
End Class

<Serializable()> Public Class csDtoFieldList
    Public Item() As csDtoFieldItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoFieldItem
        ' This grows the list the same way as the user admin list. With no array yet, the first
        ' item goes to index 0; otherwise the new item goes at the old length, so after five calls
        ' Item.Length is 5 and the indexes run from 0 to 4.
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ' Preserve keeps the earlier items. Without it, the resized array would hold only Nothing,
        ' and items handed out earlier would drop out of the list.
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoFieldItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserRemoteSecGroupList
    Public Item() As csDtoUserRemoteSecGroupItem
End Class

<Serializable()> Public Class csDtoUserRemoteSecGroupItem
    Public Code As String = ""
    Public Description As String = ""
    Public Category As csDtoUserRemoteSecurity.LS_USER_REMOTE_SEC_CATEGORY
End Class

<Serializable()> Public Class csDtoUserRemoteSecList
    Public Enabled As Boolean
    Public Item() As csDtoUserRemoteSecItem
End Class

<Serializable()> Public Class csDtoUserRemoteSecItem
    Public Code As String = ""
    Public Password As String = ""
    Public GroupCode As String = ""
End Class

''' <summary>
''' Item is Nothing until the first Add. The three Friend fields can be reached only from inside
''' this assembly, and serializers that copy only public members, such as XmlSerializer, skip them.
''' </summary>
<Serializable()> Public Class csDtoUserList
    Public Item() As csDtoUserItem
    
    ' The user cache of csDtoUser: when it was filled and the serial change it was filled at.
    Friend LastUpdated As Date
    Friend LastDatabaseChange As Date
    Friend UserNotFoundDetected As Boolean

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserItem
        ' As in the other Add methods, an empty list gives Count 1, and a list of two gives Count
        ' 3 so the new user takes index 2.
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ' ReDim Preserve reallocates on every call, copying the existing user references into the
        ' longer array.
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserItem
        Return Item(Count - 1)
    End Function
End Class

''' <summary>
''' A new user has an empty code and description, an already-created profile object, and Category at
''' its enum's zero member.
''' </summary>
<Serializable()> Public Class csDtoUserItem
    Public Code As String = ""
    Public Description As String = ""
    Public Profile As New csDtoUserProfileSimple
    Public Category As LS_USER_CATEGORY
    
    ' Kept in the user cache only; not part of the published item.
    Friend Password As String = ""
    Friend FailedCRC As Boolean
End Class

<Serializable()> Public Class csDtoUserProfileSimple
    Public Code As String = ""
    Public Description As String = ""
End Class

<Serializable()> Public Class csDtoSystemDataLinkSettings
    Public Directory As String = ""
    Public ForceUpdate As Boolean
    Public IsValidDirectory As Boolean
End Class

<Serializable()> Public Class csDtoSystemEmailLOTUS
    Public ServerName As String = ""
    Public File As String = ""
    Public Password As String = ""
    Public ReplyAddress As String = ""
End Class

<Serializable()> Public Class csDtoSystemEmailPOP
    ''' <summary>
    ''' The port is stored as a string, not a number, so an unset port is the empty string rather
    ''' than 0, and nothing here checks its range.
    ''' </summary>
    Public PortNumber As String = ""
End Class

<Serializable()> Public Class csDtoSystemEmailMAPI
    Public ProfileName As String = ""
End Class

<Serializable()> Public Class csDtoSystemEmailSMTP
    Public ServerName As String = ""
    ''' <summary>
    ''' Like POP's port, the SMTP port is text. Both SMTP fields start empty and do not become
    ''' Nothing.
    ''' </summary>
    Public PortNumber As String = ""
End Class


' Declarations of the query-engine core that the csAlchemy* wrappers and the DTO sections call,
' as far as they are needed to compile. Its behaviour is written in the next step (issue 4);
' until then each member here refuses with NotImplementedException. Parameter and return types
' are taken from the wrappers that pass them on; where no wrapper shows them they are Object.
Partial Public Class csAlchemyBase
    Inherits csAlchemyGlobal

    Public Enum LS_CONNECTION_POOL_OBJECT
        IS_ADO_NET_CONNECTION = 0
        IS_ADO_NET_COMMAND = 1
    End Enum

    Friend Structure LE_ALCHEMY_GUI_SEND_STRUCT
        Dim Buffer As String
    End Structure

    Friend Structure LE_ALCHEMY_GUI_WINDOW_RESULT_STRUCT
        Dim Count As Integer
    End Structure

    Friend Structure LE_ALCHEMY_GUI_GEN_LOOKUP_CUSTOM_STRUCT
        Dim Value As String
    End Structure

    Friend Structure LE_ALCHEMY_GUI_GEN_LOOKUP_STRUCT
        Dim Custom As LE_ALCHEMY_GUI_GEN_LOOKUP_CUSTOM_STRUCT
    End Structure

    Friend Structure LE_ALCHEMY_GUI_STRUCT
        Dim Active As Boolean
        Dim EventTextBoxObject As Object
        Dim Send As LE_ALCHEMY_GUI_SEND_STRUCT
        Dim WindowResult As LE_ALCHEMY_GUI_WINDOW_RESULT_STRUCT
        Dim GenLookup As LE_ALCHEMY_GUI_GEN_LOOKUP_STRUCT
    End Structure

    Friend curAlchemyGUI As LE_ALCHEMY_GUI_STRUCT

    Public Function AlchemyConvEnglishCodeToUserLocal(ByVal TableNo As Object, ByVal FieldNo As Object, ByVal Code As String, ByRef Message As String, ByVal ConvAndCheckLink As Object) As Boolean
        Throw New NotImplementedException("AlchemyConvEnglishCodeToUserLocal: the next step (issue 4)")
    End Function

    Public Function xif(ByVal Condition As Boolean, ByVal Value1 As Object, ByVal Value2 As Object) As Object
        If Condition Then Return Value1
        Return Value2
    End Function

    Public Function AlchemyProductDescription() As String
        Throw New NotImplementedException("AlchemyProductDescription: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryBufferSet(ByRef Buffer As String, ByRef ErrorMessages As String) As csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK
        Throw New NotImplementedException("AlchemyQueryBufferSet: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionIndex() As Integer
        Throw New NotImplementedException("AlchemyConnectionIndex: the next step (issue 4)")
    End Function
    Public Function AlchemyProductCodeIndexCheck(Optional ByRef p1 As Object = Nothing) As Object
        Throw New NotImplementedException("AlchemyProductCodeIndexCheck: the next step (issue 4)")
    End Function
    Public Function AlchemyControlTagsResolveAll(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemyControlTagsResolveAll: the next step (issue 4)")
    End Function
    Public Function AlchemyControlTagsGetBetween(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyControlTagsGetBetween: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolActive() As Boolean
        Throw New NotImplementedException("AlchemyConnectionPoolActive: the next step (issue 4)")
    End Function
    Public Function AlchemyLookupCode(ByRef CodePath As String) As String
        Throw New NotImplementedException("AlchemyLookupCode: the next step (issue 4)")
    End Function
    Public Function AlchemyUserIsLoggedOn() As Object
        Throw New NotImplementedException("AlchemyUserIsLoggedOn: the next step (issue 4)")
    End Function
    Public Function AlchemyNo(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyNo: the next step (issue 4)")
    End Function
    Public Function AlchemySessionID(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemySessionID: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryModeGet() As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE
        Throw New NotImplementedException("AlchemyQueryModeGet: the next step (issue 4)")
    End Function
    Public Function AlchemyProductFind(ByRef p1 As Object, Optional ByRef p2 As Object = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyProductFind: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldDescriptionWithPath(ByVal CodePath As String, Optional ByVal AppendThisDescription As String = Nothing) As String
        Throw New NotImplementedException("AlchemyFieldDescriptionWithPath: the next step (issue 4)")
    End Function
    Public Function AlchemyDisplayFilter(ByRef p1 As Object) As String
        Throw New NotImplementedException("AlchemyDisplayFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyConvPeriodLocal(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyConvPeriodLocal: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolObjectCurrent(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolObjectCurrent: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolGetDetails(Optional ByVal ConnectionID As Short = Nothing) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolGetDetails: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolAutoRelease() As Object
        Throw New NotImplementedException("AlchemyConnectionPoolAutoRelease: the next step (issue 4)")
    End Function
    Public Function AlchemySqlTableGetName(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemySqlTableGetName: the next step (issue 4)")
    End Function
    Public Function AlchemySqlSplitStatement(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemySqlSplitStatement: the next step (issue 4)")
    End Function
    Public Function AlchemySqlFilterSpecialTags(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterSpecialTags: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryModeFilter(ByVal QueryMode As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE) As Object
        Throw New NotImplementedException("AlchemyQueryModeFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyProductSessionStatesRefresh() As Boolean
        Throw New NotImplementedException("AlchemyProductSessionStatesRefresh: the next step (issue 4)")
    End Function
    Public Function AlchemyOutputValuesToBuffer(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Boolean
        Throw New NotImplementedException("AlchemyOutputValuesToBuffer: the next step (issue 4)")
    End Function
    Public Function AlchemyLookupIndex(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Object
        Throw New NotImplementedException("AlchemyLookupIndex: the next step (issue 4)")
    End Function
    Public Function AlchemyLookupCategory(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As LS_ALCHEMY_LOOKUP
        Throw New NotImplementedException("AlchemyLookupCategory: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldVarTypeFromCodePath(ByVal CodePath As String) As LS_ALCHEMY_FIELD_VARTYPE
        Throw New NotImplementedException("AlchemyFieldVarTypeFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsCalculated(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsCalculated: the next step (issue 4)")
    End Function
    Public Function AlchemyConvToEnglish(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyConvToEnglish: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolIndexSet(ByVal ConnectionID As Short, Optional ByRef AutoRelease As Boolean = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyConnectionPoolIndexSet: the next step (issue 4)")
    End Function
    Public Function AlchemyClear(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Object
        Throw New NotImplementedException("AlchemyClear: the next step (issue 4)")
    End Function
    Public Function AlchemyTableNo(ByRef TableInternalCode As String) As Object
        Throw New NotImplementedException("AlchemyTableNo: the next step (issue 4)")
    End Function
    Public Function AlchemyTableFind(ByVal TableInternalCode As String, Optional ByRef IncludeSuperTable As Boolean = Nothing, Optional ByRef IncludeHierarchies As Boolean = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyTableFind: the next step (issue 4)")
    End Function
    Public Function AlchemyTableFilterGroup() As String
        Throw New NotImplementedException("AlchemyTableFilterGroup: the next step (issue 4)")
    End Function
    Public Function AlchemyTableDescriptionExtended(Optional ByVal SuperKeysNotDefinedMode As Boolean = Nothing) As String
        Throw New NotImplementedException("AlchemyTableDescriptionExtended: the next step (issue 4)")
    End Function
    Public Function AlchemyTableDescription(Optional ByVal SuperKeysNotDefinedMode As Boolean = Nothing) As String
        Throw New NotImplementedException("AlchemyTableDescription: the next step (issue 4)")
    End Function
    Public Function AlchemyTableCodeUser() As String
        Throw New NotImplementedException("AlchemyTableCodeUser: the next step (issue 4)")
    End Function
    Public Function AlchemySqlFilterPlatformTags(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterPlatformTags: the next step (issue 4)")
    End Function
    Public Function AlchemySqlFilterExceptions(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterExceptions: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryBufferGet(ByRef Buffer As String, ByRef NoCrLfFormat As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyQueryBufferGet: the next step (issue 4)")
    End Function
    Public Function AlchemyProductTransMes(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As String
        Throw New NotImplementedException("AlchemyProductTransMes: the next step (issue 4)")
    End Function
    Public Function AlchemyProductIncludeFile(ByRef Directory As String, ByRef ProductName As String, ByRef Buffer As String) As Boolean
        Throw New NotImplementedException("AlchemyProductIncludeFile: the next step (issue 4)")
    End Function
    Public Function AlchemyProductConvertOEMtoANSI() As Boolean
        Throw New NotImplementedException("AlchemyProductConvertOEMtoANSI: the next step (issue 4)")
    End Function
    Public Function AlchemyProductCodeBase() As String
        Throw New NotImplementedException("AlchemyProductCodeBase: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCurrentPeriod() As Integer
        Throw New NotImplementedException("AlchemyPeriodCurrentPeriod: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalOffset2(ByRef Plus2 As Integer) As Object
        Throw New NotImplementedException("AlchemyPeriodCalOffset2: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalOffset(ByRef PlusOffset As Integer) As Object
        Throw New NotImplementedException("AlchemyPeriodCalOffset: the next step (issue 4)")
    End Function
    Public Function AlchemyOutputExtractTypeSegmentGet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, ByRef Offset As Short, ByRef Length As Short) As Object
        Throw New NotImplementedException("AlchemyOutputExtractTypeSegmentGet: the next step (issue 4)")
    End Function
    Public Function AlchemyLookupDescription(ByRef p1 As Object, ByRef p2 As Object) As String
        Throw New NotImplementedException("AlchemyLookupDescription: the next step (issue 4)")
    End Function
    Public Function AlchemyIsSqlSegmentPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsSqlSegmentPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyIsSqlLikePossible() As Boolean
        Throw New NotImplementedException("AlchemyIsSqlLikePossible: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterDefaultValuesGet(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String) As Object
        Throw New NotImplementedException("AlchemyFilterDefaultValuesGet: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterCompOpSegmentBuild(ByRef Value As Object, ByRef ExtractType As LS_ALCHEMY_EXTRACT_MODE) As Object
        Throw New NotImplementedException("AlchemyFilterCompOpSegmentBuild: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object) As Object
        Throw New NotImplementedException("AlchemyFilterAdd: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldRange(ByVal CodePath As String) As LS_ALCHEMY_FIELD_RANGE
        Throw New NotImplementedException("AlchemyFieldRange: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldMaxLengthFromCodePath(ByVal CodePath As String) As Int16
        Throw New NotImplementedException("AlchemyFieldMaxLengthFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldManditory(ByRef CodePath As String, ByRef SubTablesAsWellPlease As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyFieldManditory: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsUniqueCodeFromCodePath(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsUniqueCodeFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsSuper(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsSuper: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCalGetFormat(ByVal CodePath As String) As LS_ALCHEMY_FIELD_VARTYPE
        Throw New NotImplementedException("AlchemyFieldCalGetFormat: the next step (issue 4)")
    End Function
    Public Function AlchemyExecuteEof() As Boolean
        Throw New NotImplementedException("AlchemyExecuteEof: the next step (issue 4)")
    End Function
    Public Function AlchemyConvToLocal(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyConvToLocal: the next step (issue 4)")
    End Function
    Public Function AlchemyConvFindIndex(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyConvFindIndex: the next step (issue 4)")
    End Function
    Public Function AlchemyConvDatabaseCodeFromUserLocal(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Boolean
        Throw New NotImplementedException("AlchemyConvDatabaseCodeFromUserLocal: the next step (issue 4)")
    End Function
    Public Function AlchemyConvDatabaseCodeEnglish(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Boolean
        Throw New NotImplementedException("AlchemyConvDatabaseCodeEnglish: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolActiveID(Optional ByRef p1 As Object = Nothing) As Short
        Throw New NotImplementedException("AlchemyConnectionPoolActiveID: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionEngine() As csEngineConstants.LS_CONNECTION
        Throw New NotImplementedException("AlchemyConnectionEngine: the next step (issue 4)")
    End Function
    Public Function AlchemyUserKilled() As Boolean
        Throw New NotImplementedException("AlchemyUserKilled: the next step (issue 4)")
    End Function
    Public Function AlchemyUserIsAdmin() As Object
        Throw New NotImplementedException("AlchemyUserIsAdmin: the next step (issue 4)")
    End Function
    Public Function AlchemyTransLimitSet(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyTransLimitSet: the next step (issue 4)")
    End Function
    Public Function AlchemyTransLimitGet(Optional ByVal Category As csEngineConstants.LS_CONNECTION_TRANS_LIMIT = Nothing) As Integer
        Throw New NotImplementedException("AlchemyTransLimitGet: the next step (issue 4)")
    End Function
    Public Function AlchemyTableWindow(ByRef Title As String, ByRef FilterGroup As String, ByRef TableInternalCode As String, ByVal ShowHiddenTables As Boolean) As csDtoLookup
        Throw New NotImplementedException("AlchemyTableWindow: the next step (issue 4)")
    End Function
    Public Function AlchemyTableVisible(Optional ByVal ApplyUserProfileTableAccessLogic As Boolean = Nothing, Optional ByVal ApplyFilterLogic As Boolean = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyTableVisible: the next step (issue 4)")
    End Function
    Public Function AlchemyTableSqlTableName(Optional ByVal ResolveControlTags As Boolean = Nothing) As String
        Throw New NotImplementedException("AlchemyTableSqlTableName: the next step (issue 4)")
    End Function
    Public Function AlchemyTableMoveNext() As Object
        Throw New NotImplementedException("AlchemyTableMoveNext: the next step (issue 4)")
    End Function
    Public Function AlchemyTableGetDetails(ByRef TableInternalCode As String, ByRef TableUserCode As String, ByRef Description As String) As Boolean
        Throw New NotImplementedException("AlchemyTableGetDetails: the next step (issue 4)")
    End Function
    Public Function AlchemyTableFactCategory() As String
        Throw New NotImplementedException("AlchemyTableFactCategory: the next step (issue 4)")
    End Function
    Public Function AlchemyTableEof() As Boolean
        Throw New NotImplementedException("AlchemyTableEof: the next step (issue 4)")
    End Function
    Public Function AlchemyTableDimensionCategory() As String
        Throw New NotImplementedException("AlchemyTableDimensionCategory: the next step (issue 4)")
    End Function
    Public Function AlchemyTableCodeInternal() As String
        Throw New NotImplementedException("AlchemyTableCodeInternal: the next step (issue 4)")
    End Function
    Public Function AlchemyTableCodeCheck(ByRef TableInternalCode As String) As Boolean
        Throw New NotImplementedException("AlchemyTableCodeCheck: the next step (issue 4)")
    End Function
    Public Function AlchemyTableAccessDenied(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Object
        Throw New NotImplementedException("AlchemyTableAccessDenied: the next step (issue 4)")
    End Function
    Public Function AlchemyStart() As Boolean
        Throw New NotImplementedException("AlchemyStart: the next step (issue 4)")
    End Function
    Public Function AlchemySqlTableExists(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemySqlTableExists: the next step (issue 4)")
    End Function
    Public Function AlchemySqlFilterAll(ByRef SQLcmd As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterAll: the next step (issue 4)")
    End Function
    Public Function AlchemySqlFilter(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemySqlFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyShutdown() As Object
        Throw New NotImplementedException("AlchemyShutdown: the next step (issue 4)")
    End Function
    Public Function AlchemyShowDetailsStateSet(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyShowDetailsStateSet: the next step (issue 4)")
    End Function
    Public Function AlchemyShowDetailsStateGet() As Boolean
        Throw New NotImplementedException("AlchemyShowDetailsStateGet: the next step (issue 4)")
    End Function
    Public Function AlchemyQuote(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyQuote: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryTopSet(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyQueryTopSet: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryTopGet() As String
        Throw New NotImplementedException("AlchemyQueryTopGet: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryModeSet(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyQueryModeSet: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryBufferListFind(ByRef ListBuffer As String) As Boolean
        Throw New NotImplementedException("AlchemyQueryBufferListFind: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryBufferImport(ByRef Buffer As String, ByRef IsMultipleQuery As Boolean, ByRef Created As Date) As Boolean
        Throw New NotImplementedException("AlchemyQueryBufferImport: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryBufferExport(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemyQueryBufferExport: the next step (issue 4)")
    End Function
    Public Function AlchemyQueryBufferAddToList(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyQueryBufferAddToList: the next step (issue 4)")
    End Function
    Public Function AlchemyProductWindow(Optional ByVal GetIcons As Boolean = Nothing) As csDtoLookup
        Throw New NotImplementedException("AlchemyProductWindow: the next step (issue 4)")
    End Function
    Public Function AlchemyProductVersion() As String
        Throw New NotImplementedException("AlchemyProductVersion: the next step (issue 4)")
    End Function
    Public Function AlchemyProductToolTip() As String
        Throw New NotImplementedException("AlchemyProductToolTip: the next step (issue 4)")
    End Function
    Public Function AlchemyProductSqlTerminate2(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyProductSqlTerminate2: the next step (issue 4)")
    End Function
    Public Function AlchemyProductSetFirstAvailable() As Boolean
        Throw New NotImplementedException("AlchemyProductSetFirstAvailable: the next step (issue 4)")
    End Function
    Public Function AlchemyProductSessionStatesSet(ByRef Buffer As String) As Boolean
        Throw New NotImplementedException("AlchemyProductSessionStatesSet: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableTreeAdd(ByRef TableInternalCode As String, ByRef Description As String, ByRef FilterGroup As String, Optional ByRef AdjustLevelUp As Short = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyProductModifyTableTreeAdd: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableStart() As Object
        Throw New NotImplementedException("AlchemyProductModifyTableStart: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableHierachyInsertAtSet(ByRef Value As String) As Object
        Throw New NotImplementedException("AlchemyProductModifyTableHierachyInsertAtSet: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableFieldInsert(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object, ByRef p8 As Object, ByRef p9 As Object, ByRef p10 As Object, ByRef p11 As Object, ByRef p12 As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object, ByRef p16 As Object, ByRef p17 As Object, ByRef p18 As Object, ByRef p19 As Object) As String
        Throw New NotImplementedException("AlchemyProductModifyTableFieldInsert: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableFieldAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object, ByRef p8 As Object, ByRef p9 As Object, ByRef p10 As Object, ByRef p11 As Object, ByRef p12 As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object, ByRef p16 As Object, ByRef p17 As Object) As String
        Throw New NotImplementedException("AlchemyProductModifyTableFieldAdd: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableExecute(Optional ByRef NoFieldPresentMode As Boolean = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyProductModifyTableExecute: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyTableAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object, ByRef p8 As Object, ByRef p9 As Object, ByRef p10 As Object, ByRef p11 As Object, ByRef p12 As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object) As String
        Throw New NotImplementedException("AlchemyProductModifyTableAdd: the next step (issue 4)")
    End Function
    Public Function AlchemyProductModifyReSync() As Object
        Throw New NotImplementedException("AlchemyProductModifyReSync: the next step (issue 4)")
    End Function
    Public Function AlchemyProductIsSet() As Boolean
        Throw New NotImplementedException("AlchemyProductIsSet: the next step (issue 4)")
    End Function
    Public Function AlchemyProductIsDemoMode() As Boolean
        Throw New NotImplementedException("AlchemyProductIsDemoMode: the next step (issue 4)")
    End Function
    Public Function AlchemyProductIsConsoldationPossible(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyProductIsConsoldationPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyProductIncludeFileDirectory(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyProductIncludeFileDirectory: the next step (issue 4)")
    End Function
    Public Function AlchemyProductIconFileName(Optional ByRef Index As Short = Nothing) As String
        Throw New NotImplementedException("AlchemyProductIconFileName: the next step (issue 4)")
    End Function
    Public Function AlchemyProductHasSuperFields() As Boolean
        Throw New NotImplementedException("AlchemyProductHasSuperFields: the next step (issue 4)")
    End Function
    Public Function AlchemyProductDesc() As Object
        Throw New NotImplementedException("AlchemyProductDesc: the next step (issue 4)")
    End Function
    Public Function AlchemyProductCompileDateStamp() As Date
        Throw New NotImplementedException("AlchemyProductCompileDateStamp: the next step (issue 4)")
    End Function
    Public Function AlchemyProductCompareAreSame(ByRef ProductCode1 As String, ByRef ProductCode2 As String) As Boolean
        Throw New NotImplementedException("AlchemyProductCompareAreSame: the next step (issue 4)")
    End Function
    Public Function AlchemyProductCodeBaseGet(ByRef ProductCode As String) As String
        Throw New NotImplementedException("AlchemyProductCodeBaseGet: the next step (issue 4)")
    End Function
    Public Function AlchemyProductCode() As String
        Throw New NotImplementedException("AlchemyProductCode: the next step (issue 4)")
    End Function
    Public Function AlchemyProductAccessDenied() As Boolean
        Throw New NotImplementedException("AlchemyProductAccessDenied: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodGetStart(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodGetStart: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCurrentMax() As Object
        Throw New NotImplementedException("AlchemyPeriodCurrentMax: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCurrentAllowZeroPeriods() As Object
        Throw New NotImplementedException("AlchemyPeriodCurrentAllowZeroPeriods: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalPeriodTo() As Object
        Throw New NotImplementedException("AlchemyPeriodCalPeriodTo: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalPeriodFrom() As Object
        Throw New NotImplementedException("AlchemyPeriodCalPeriodFrom: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalMaxPeriods(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodCalMaxPeriods: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalFirstPeriod(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodCalFirstPeriod: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalFind(ByRef CalType As String) As Object
        Throw New NotImplementedException("AlchemyPeriodCalFind: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalEnterPlusCode(ByRef CalType As String) As Object
        Throw New NotImplementedException("AlchemyPeriodCalEnterPlusCode: the next step (issue 4)")
    End Function
    Public Function AlchemyPeriodCalCurrentPeriod(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodCalCurrentPeriod: the next step (issue 4)")
    End Function
    Public Function AlchemyOutputExtractTypeSegmentSet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, ByRef Offset As Short, ByRef Length As Short) As Object
        Throw New NotImplementedException("AlchemyOutputExtractTypeSegmentSet: the next step (issue 4)")
    End Function
    Public Function AlchemyOutputCodePath(ByVal no As Short, Optional ByVal AdjustSystemUDOs As Boolean = Nothing) As String
        Throw New NotImplementedException("AlchemyOutputCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyOutputAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As Object
        Throw New NotImplementedException("AlchemyOutputAdd: the next step (issue 4)")
    End Function
    Public Function AlchemyOEMtoANSI(ByVal OEMStr As String) As String
        Throw New NotImplementedException("AlchemyOEMtoANSI: the next step (issue 4)")
    End Function
    Public Function AlchemyNumberFormatGetLocal(ByRef Mode As csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT, ByRef DecPlaces As Short) As Object
        Throw New NotImplementedException("AlchemyNumberFormatGetLocal: the next step (issue 4)")
    End Function
    Public Function AlchemyLookupAllowsALL(ByRef p1 As Object, ByRef p2 As Object) As Boolean
        Throw New NotImplementedException("AlchemyLookupAllowsALL: the next step (issue 4)")
    End Function
    Public Function AlchemyIsTopRowsPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsTopRowsPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyIsTopRowsEmulationPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsTopRowsEmulationPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyIsTopPercentPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsTopPercentPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyIsSqlIsNullPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsSqlIsNullPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyIsSqlCaseInsensitivePossible() As Boolean
        Throw New NotImplementedException("AlchemyIsSqlCaseInsensitivePossible: the next step (issue 4)")
    End Function
    Public Function AlchemyHelp(ByRef HelpKey As String) As Object
        Throw New NotImplementedException("AlchemyHelp: the next step (issue 4)")
    End Function
    Public Function AlchemyGuiMessage(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyGuiMessage: the next step (issue 4)")
    End Function
    Public Function AlchemyGenLookupCusWinSqlGuiSend(ByRef ValueFrom As String, ByRef ValueTo As String) As Boolean
        Throw New NotImplementedException("AlchemyGenLookupCusWinSqlGuiSend: the next step (issue 4)")
    End Function
    Public Function AlchemyGenLookupCusPartialSetLimit(ByRef Value As Integer) As Object
        Throw New NotImplementedException("AlchemyGenLookupCusPartialSetLimit: the next step (issue 4)")
    End Function
    Public Function AlchemyGenLookupCusMoveNext() As Object
        Throw New NotImplementedException("AlchemyGenLookupCusMoveNext: the next step (issue 4)")
    End Function
    Public Function AlchemyGenLookupCusFind(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As Object
        Throw New NotImplementedException("AlchemyGenLookupCusFind: the next step (issue 4)")
    End Function
    Public Function AlchemyGenLookupCusEOF() As Boolean
        Throw New NotImplementedException("AlchemyGenLookupCusEOF: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterIsSqlLikeSearch(ByRef FilterValue As String) As Boolean
        Throw New NotImplementedException("AlchemyFilterIsSqlLikeSearch: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterCompareOperatorsGet(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyFilterCompareOperatorsGet: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterCheckValuesLength(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Throw New NotImplementedException("AlchemyFilterCheckValuesLength: the next step (issue 4)")
    End Function
    Public Function AlchemyFilterCheckValues(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Throw New NotImplementedException("AlchemyFilterCheckValues: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldVariableType(ByVal no As Short) As LS_ALCHEMY_FIELD_VARTYPE
        Throw New NotImplementedException("AlchemyFieldVariableType: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldTableModifierRequired(ByRef CodePath As String, ByRef TableModCodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldTableModifierRequired: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldTableModifierIs(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldTableModifierIs: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldSQLType(ByVal CodePath As String) As Object
        Throw New NotImplementedException("AlchemyFieldSQLType: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldRelatedFieldFromCodePath(ByVal CodePath As String) As Object
        Throw New NotImplementedException("AlchemyFieldRelatedFieldFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldMaxLength(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldMaxLength: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldManditoryFilterStart(Optional ByRef SuperFieldsPlease As Boolean = Nothing) As Object
        Throw New NotImplementedException("AlchemyFieldManditoryFilterStart: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldManditoryFilterGet(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldManditoryFilterGet: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLookupWindow(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef AdditionCode As String) As csDtoLookup
        Throw New NotImplementedException("AlchemyFieldLookupWindow: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLookupTime(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldLookupTime: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLookupString(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyFieldLookupString: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLookupSQLFilter(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldLookupSQLFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLookupPeriodBasic(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldLookupPeriodBasic: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLookupNumber(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyFieldLookupNumber: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldLevel(ByVal CodePath As String) As Int16
        Throw New NotImplementedException("AlchemyFieldLevel: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsRequiredInOutputAll(ByVal CodePath As String, ByVal LevelCutOff As Int16) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsRequiredInOutputAll: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsRelativePeriodFilter(ByVal CodePath As String, ByVal ValueFrom As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsRelativePeriodFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsPlaceHolder(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsPlaceHolder: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsLookupDriver(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsLookupDriver: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsJoinLookup(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsJoinLookup: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsHierarchyPossible(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsHierarchyPossible: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsHierarchy(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsHierarchy: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsHeader(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsHeader: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsGroup(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsGroup: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsFilterOnceOnly(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsFilterOnceOnly: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIsCombinationFieldFromCodePath(ByVal CodePath As String) As Object
        Throw New NotImplementedException("AlchemyFieldIsCombinationFieldFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldIHasLookup(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIHasLookup: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldHasGroupFilter(ByVal CodePath As String, ByRef GroupFilterCode As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldHasGroupFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldHasFixedLookup(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldHasFixedLookup: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldExtendedOptionsDisplayGet(ByVal ExtendedOptions As String, ByVal Category As Integer) As String
        Throw New NotImplementedException("AlchemyFieldExtendedOptionsDisplayGet: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldExtendedBuffer(ByVal CodePath As String) As Object
        Throw New NotImplementedException("AlchemyFieldExtendedBuffer: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldDescriptionFromCodePath(ByVal CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldDescriptionFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldDescriptionExtendedFromCodePath(ByVal CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldDescriptionExtendedFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldDescription(ByRef p1 As Object, ByRef p2 As Object) As String
        Throw New NotImplementedException("AlchemyFieldDescription: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldDecimalPlacesFromCodePath(ByVal CodePath As String) As Int16
        Throw New NotImplementedException("AlchemyFieldDecimalPlacesFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldConvAndCheck(ByVal CodePath As String) As Object
        Throw New NotImplementedException("AlchemyFieldConvAndCheck: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCodePathNo(ByRef FrontEndCodePathKey As String) As Int16
        Throw New NotImplementedException("AlchemyFieldCodePathNo: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCodeCheckPartialTreeMode(ByVal CodePath As String, ByRef TreeView1 As Object) As Boolean
        Throw New NotImplementedException("AlchemyFieldCodeCheckPartialTreeMode: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCodeCheck(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldCodeCheck: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCateoryCodeFromCodePath(ByVal CodePath As String) As Object
        Throw New NotImplementedException("AlchemyFieldCateoryCodeFromCodePath: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCalWindow(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldCalWindow: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCalGetFormula(ByRef CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldCalGetFormula: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCalGetDescription(ByRef CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldCalGetDescription: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCalGetAllowFilter(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldCalGetAllowFilter: the next step (issue 4)")
    End Function
    Public Function AlchemyFieldCalCreateFormula(ByRef Description As String, ByRef Formula As String, ByRef DataVarType As LS_ALCHEMY_FIELD_VARTYPE, Optional ByRef AllowFiltering As Boolean = Nothing) As String
        Throw New NotImplementedException("AlchemyFieldCalCreateFormula: the next step (issue 4)")
    End Function
    Public Function AlchemyExtractTypeDescriptionGet(ByRef p1 As Object, ByRef p2 As Object) As String
        Throw New NotImplementedException("AlchemyExtractTypeDescriptionGet: the next step (issue 4)")
    End Function
    Public Function AlchemyExecuteMoveNext() As Object
        Throw New NotImplementedException("AlchemyExecuteMoveNext: the next step (issue 4)")
    End Function
    Public Function AlchemyExecuteExit() As Object
        Throw New NotImplementedException("AlchemyExecuteExit: the next step (issue 4)")
    End Function
    Public Function AlchemyExecute(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyExecute: the next step (issue 4)")
    End Function
    Public Function AlchemyDisplayTreeSilent(ByRef TableCode As String) As Object
        Throw New NotImplementedException("AlchemyDisplayTreeSilent: the next step (issue 4)")
    End Function
    Public Function AlchemyDisplayTreeObject(ByRef TableCode As String, ByRef FieldGroupFilter As String) As Object
        Throw New NotImplementedException("AlchemyDisplayTreeObject: the next step (issue 4)")
    End Function
    Public Function AlchemyDateWindow(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyDateWindow: the next step (issue 4)")
    End Function
    Public Function AlchemyDateSessionNowGet(ByRef p1 As Object) As DateTime
        Throw New NotImplementedException("AlchemyDateSessionNowGet: the next step (issue 4)")
    End Function
    Public Function AlchemyDateResolve(ByRef FilterBuffer As String) As DateTime
        Throw New NotImplementedException("AlchemyDateResolve: the next step (issue 4)")
    End Function
    Public Function AlchemyConvPeriodSmart(ByRef PeriodValue As String, ByRef YearPeriod As Integer) As Boolean
        Throw New NotImplementedException("AlchemyConvPeriodSmart: the next step (issue 4)")
    End Function
    Public Function AlchemyControlTagsProductControlTagsSql(ByRef p1 As Object) As Boolean
        Throw New NotImplementedException("AlchemyControlTagsProductControlTagsSql: the next step (issue 4)")
    End Function
    Public Function AlchemyControlTagsFuncSum(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyControlTagsFuncSum: the next step (issue 4)")
    End Function
    Public Function AlchemyControlTagsFind(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyControlTagsFind: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolOff() As Object
        Throw New NotImplementedException("AlchemyConnectionPoolOff: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolDelete(ByVal ConnectionID As Short) As Boolean
        Throw New NotImplementedException("AlchemyConnectionPoolDelete: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolAdd(ByVal Provider As String, ByVal ConnectionString As String, Optional ByRef Engine As csEngineConstants.LS_CONNECTION = Nothing, Optional ByRef TimeOut As Integer = Nothing) As Short
        Throw New NotImplementedException("AlchemyConnectionPoolAdd: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolActiveEngine(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolActiveEngine: the next step (issue 4)")
    End Function
    Public Function AlchemyConnectionPoolActiveConnectionString(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolActiveConnectionString: the next step (issue 4)")
    End Function
    Public Function AlchemyCodePathGetTable(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyCodePathGetTable: the next step (issue 4)")
    End Function
    Public Function AlchemyBaseKeyGetIndex(ByRef FrontEndCodePathKey As String) As Int16
        Throw New NotImplementedException("AlchemyBaseKeyGetIndex: the next step (issue 4)")
    End Function
    Public Function AlchemyBaseKeyGetExtractType(ByRef FrontEndCodePathKey As String) As LS_ALCHEMY_EXTRACT_MODE
        Throw New NotImplementedException("AlchemyBaseKeyGetExtractType: the next step (issue 4)")
    End Function
    Public Function AlchemyBaseKeyGet(ByRef FrontEndCodePathKey As String) As String
        Throw New NotImplementedException("AlchemyBaseKeyGet: the next step (issue 4)")
    End Function
    Public Function AlchemyANSItoOEM(ByVal AnsiStr As String) As String
        Throw New NotImplementedException("AlchemyANSItoOEM: the next step (issue 4)")
    End Function

End Class

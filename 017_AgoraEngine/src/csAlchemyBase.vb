' The members of the query-engine core that the csAlchemy* wrappers and the DTO sections call
' and that are not written yet: each refuses with NotImplementedException. The written core
' (products, tables and fields, the current query, its execution, the query buffer) is in
' csAlchemyBaseQuery.vb and csAlchemyBaseTransfer.vb. Parameter and return types here are taken
' from the wrappers that pass them on; where no wrapper shows them they are Object.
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
        Throw New NotImplementedException("AlchemyConvEnglishCodeToUserLocal: not written yet")
    End Function

    Public Function xif(ByVal Condition As Boolean, ByVal Value1 As Object, ByVal Value2 As Object) As Object
        If Condition Then Return Value1
        Return Value2
    End Function

    Public Function AlchemyControlTagsResolveAll(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemyControlTagsResolveAll: not written yet")
    End Function
    Public Function AlchemyControlTagsGetBetween(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyControlTagsGetBetween: not written yet")
    End Function
    ''' <summary>
    ''' A new identity for a user session's SQL work; Dead gives the one the session carries once
    ''' it is logged off, which no live session can match.
    ''' </summary>
    Public Function AlchemySessionID(ByVal Dead As Boolean) As String
        Return CStr(xif(Dead, "DEAD-", "")) & Guid.NewGuid.ToString("N").ToUpper
    End Function
    Public Function AlchemyDisplayFilter(ByRef p1 As Object) As String
        Throw New NotImplementedException("AlchemyDisplayFilter: not written yet")
    End Function
    Public Function AlchemyConvPeriodLocal(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyConvPeriodLocal: not written yet")
    End Function
    Public Function AlchemyConnectionPoolObjectCurrent(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolObjectCurrent: not written yet")
    End Function
    Public Function AlchemyConnectionPoolGetDetails(Optional ByVal ConnectionID As Short = Nothing) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolGetDetails: not written yet")
    End Function
    Public Function AlchemyConnectionPoolAutoRelease() As Object
        Throw New NotImplementedException("AlchemyConnectionPoolAutoRelease: not written yet")
    End Function
    Public Function AlchemySqlTableGetName(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemySqlTableGetName: not written yet")
    End Function
    Public Function AlchemySqlSplitStatement(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemySqlSplitStatement: not written yet")
    End Function
    Public Function AlchemySqlFilterSpecialTags(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterSpecialTags: not written yet")
    End Function
    ''' <summary>
    ''' Sets the session state again for every product with a session override script; True when
    ''' one fails.
    ''' </summary>
    Public Function AlchemyProductSessionStatesRefresh() As Boolean
        For i As Short = 1 To curAlchemyDef.ProductCount
            Dim Script As String = curAlchemyDef.Product(i).ControlTags.SessionOverride.ScriptBuffer
            If Script <> "" AndAlso AlchemyProductSessionStatesSet(Script) Then Return True
        Next
        Return False
    End Function
    Public Function AlchemyOutputValuesToBuffer(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Boolean
        Throw New NotImplementedException("AlchemyOutputValuesToBuffer: not written yet")
    End Function
    Public Function AlchemyConvToEnglish(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyConvToEnglish: not written yet")
    End Function
    Public Function AlchemyConnectionPoolIndexSet(ByVal ConnectionID As Short, Optional ByRef AutoRelease As Boolean = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyConnectionPoolIndexSet: not written yet")
    End Function
    Public Function AlchemySqlFilterPlatformTags(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterPlatformTags: not written yet")
    End Function
    Public Function AlchemySqlFilterExceptions(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterExceptions: not written yet")
    End Function
    Public Function AlchemyQueryBufferGet(ByRef Buffer As String, ByRef NoCrLfFormat As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyQueryBufferGet: not written yet")
    End Function
    Public Function AlchemyProductIncludeFile(ByRef Directory As String, ByRef ProductName As String, ByRef Buffer As String) As Boolean
        Throw New NotImplementedException("AlchemyProductIncludeFile: not written yet")
    End Function
    Public Function AlchemyPeriodCurrentPeriod() As Integer
        Throw New NotImplementedException("AlchemyPeriodCurrentPeriod: not written yet")
    End Function
    Public Function AlchemyPeriodCalOffset2(ByRef Plus2 As Integer) As Object
        Throw New NotImplementedException("AlchemyPeriodCalOffset2: not written yet")
    End Function
    Public Function AlchemyPeriodCalOffset(ByRef PlusOffset As Integer) As Object
        Throw New NotImplementedException("AlchemyPeriodCalOffset: not written yet")
    End Function
    Public Function AlchemyLookupDescription(ByRef p1 As Object, ByRef p2 As Object) As String
        Throw New NotImplementedException("AlchemyLookupDescription: not written yet")
    End Function
    Public Function AlchemyFilterDefaultValuesGet(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String) As Object
        Throw New NotImplementedException("AlchemyFilterDefaultValuesGet: not written yet")
    End Function
    Public Function AlchemyFilterCompOpSegmentBuild(ByRef Value As Object, ByRef ExtractType As LS_ALCHEMY_EXTRACT_MODE) As Object
        Throw New NotImplementedException("AlchemyFilterCompOpSegmentBuild: not written yet")
    End Function
    Public Function AlchemyFilterAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object) As Object
        Throw New NotImplementedException("AlchemyFilterAdd: not written yet")
    End Function
    Public Function AlchemyFieldManditory(ByRef CodePath As String, ByRef SubTablesAsWellPlease As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyFieldManditory: not written yet")
    End Function
    Public Function AlchemyFieldCalGetFormat(ByVal CodePath As String) As LS_ALCHEMY_FIELD_VARTYPE
        Throw New NotImplementedException("AlchemyFieldCalGetFormat: not written yet")
    End Function
    Public Function AlchemyConvToLocal(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyConvToLocal: not written yet")
    End Function
    Public Function AlchemyConvFindIndex(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyConvFindIndex: not written yet")
    End Function
    Public Function AlchemyConvDatabaseCodeFromUserLocal(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Boolean
        Throw New NotImplementedException("AlchemyConvDatabaseCodeFromUserLocal: not written yet")
    End Function
    Public Function AlchemyConvDatabaseCodeEnglish(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Boolean
        Throw New NotImplementedException("AlchemyConvDatabaseCodeEnglish: not written yet")
    End Function
    Public Function AlchemyConnectionPoolActiveID(Optional ByRef p1 As Object = Nothing) As Short
        Throw New NotImplementedException("AlchemyConnectionPoolActiveID: not written yet")
    End Function
    Public Function AlchemyUserKilled() As Boolean
        Throw New NotImplementedException("AlchemyUserKilled: not written yet")
    End Function
    ''' <summary>
    ''' True while the current user session is logged on with administrator rights.
    ''' </summary>
    Public Function AlchemyUserIsAdmin() As Object
        Return AlchemyUserIsLoggedOn() AndAlso curUserSession.Item(gUserSessionCurrent).IsAdmin
    End Function
    Public Function AlchemyTransLimitSet(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyTransLimitSet: not written yet")
    End Function
    Public Function AlchemyTransLimitGet(Optional ByVal Category As csEngineConstants.LS_CONNECTION_TRANS_LIMIT = Nothing) As Integer
        Throw New NotImplementedException("AlchemyTransLimitGet: not written yet")
    End Function
    Public Function AlchemyTableAccessDenied(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object) As Object
        Throw New NotImplementedException("AlchemyTableAccessDenied: not written yet")
    End Function
    ''' <summary>
    ''' Starts the query engine on the started engine with a clear query; True (failure) while the
    ''' engine itself has not been started.
    ''' </summary>
    Public Function AlchemyStart() As Boolean
        If Not Engine.System.Started Then Return True
        AlchemyClear(True, True, True)
        Return False
    End Function
    Public Function AlchemySqlTableExists(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemySqlTableExists: not written yet")
    End Function
    Public Function AlchemySqlFilterAll(ByRef SQLcmd As String) As Object
        Throw New NotImplementedException("AlchemySqlFilterAll: not written yet")
    End Function
    Public Function AlchemySqlFilter(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemySqlFilter: not written yet")
    End Function
    ''' <summary>
    ''' Closes an open result and clears the query, as before the next AlchemyStart.
    ''' </summary>
    Public Function AlchemyShutdown() As Object
        AlchemyClear(True, True, True)
        Return Nothing
    End Function
    Public Function AlchemyShowDetailsStateSet(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyShowDetailsStateSet: not written yet")
    End Function
    Public Function AlchemyShowDetailsStateGet() As Boolean
        Throw New NotImplementedException("AlchemyShowDetailsStateGet: not written yet")
    End Function
    Public Function AlchemyQuote(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyQuote: not written yet")
    End Function
    Public Function AlchemyQueryBufferListFind(ByRef ListBuffer As String) As Boolean
        Throw New NotImplementedException("AlchemyQueryBufferListFind: not written yet")
    End Function
    Public Function AlchemyQueryBufferImport(ByRef Buffer As String, ByRef IsMultipleQuery As Boolean, ByRef Created As Date) As Boolean
        Throw New NotImplementedException("AlchemyQueryBufferImport: not written yet")
    End Function
    Public Function AlchemyQueryBufferExport(ByRef Buffer As String) As Object
        Throw New NotImplementedException("AlchemyQueryBufferExport: not written yet")
    End Function
    Public Function AlchemyQueryBufferAddToList(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyQueryBufferAddToList: not written yet")
    End Function
    Public Function AlchemyProductSessionStatesSet(ByRef Buffer As String) As Boolean
        Throw New NotImplementedException("AlchemyProductSessionStatesSet: not written yet")
    End Function
    Public Function AlchemyProductModifyTableTreeAdd(ByRef TableInternalCode As String, ByRef Description As String, ByRef FilterGroup As String, Optional ByRef AdjustLevelUp As Short = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyProductModifyTableTreeAdd: not written yet")
    End Function
    Public Function AlchemyProductModifyTableStart() As Object
        Throw New NotImplementedException("AlchemyProductModifyTableStart: not written yet")
    End Function
    Public Function AlchemyProductModifyTableHierachyInsertAtSet(ByRef Value As String) As Object
        Throw New NotImplementedException("AlchemyProductModifyTableHierachyInsertAtSet: not written yet")
    End Function
    Public Function AlchemyProductModifyTableFieldInsert(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object, ByRef p8 As Object, ByRef p9 As Object, ByRef p10 As Object, ByRef p11 As Object, ByRef p12 As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object, ByRef p16 As Object, ByRef p17 As Object, ByRef p18 As Object, ByRef p19 As Object) As String
        Throw New NotImplementedException("AlchemyProductModifyTableFieldInsert: not written yet")
    End Function
    Public Function AlchemyProductModifyTableFieldAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object, ByRef p8 As Object, ByRef p9 As Object, ByRef p10 As Object, ByRef p11 As Object, ByRef p12 As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object, ByRef p16 As Object, ByRef p17 As Object) As String
        Throw New NotImplementedException("AlchemyProductModifyTableFieldAdd: not written yet")
    End Function
    Public Function AlchemyProductModifyTableExecute(Optional ByRef NoFieldPresentMode As Boolean = Nothing) As Boolean
        Throw New NotImplementedException("AlchemyProductModifyTableExecute: not written yet")
    End Function
    Public Function AlchemyProductModifyTableAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object, ByRef p7 As Object, ByRef p8 As Object, ByRef p9 As Object, ByRef p10 As Object, ByRef p11 As Object, ByRef p12 As Object, ByRef p13 As Object, ByRef p14 As Object, ByRef p15 As Object) As String
        Throw New NotImplementedException("AlchemyProductModifyTableAdd: not written yet")
    End Function
    Public Function AlchemyProductModifyReSync() As Object
        Throw New NotImplementedException("AlchemyProductModifyReSync: not written yet")
    End Function
    Public Function AlchemyProductIsConsoldationPossible(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyProductIsConsoldationPossible: not written yet")
    End Function
    Public Function AlchemyProductIncludeFileDirectory(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyProductIncludeFileDirectory: not written yet")
    End Function
    Public Function AlchemyPeriodGetStart(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodGetStart: not written yet")
    End Function
    Public Function AlchemyPeriodCurrentMax() As Object
        Throw New NotImplementedException("AlchemyPeriodCurrentMax: not written yet")
    End Function
    Public Function AlchemyPeriodCurrentAllowZeroPeriods() As Object
        Throw New NotImplementedException("AlchemyPeriodCurrentAllowZeroPeriods: not written yet")
    End Function
    Public Function AlchemyPeriodCalPeriodTo() As Object
        Throw New NotImplementedException("AlchemyPeriodCalPeriodTo: not written yet")
    End Function
    Public Function AlchemyPeriodCalPeriodFrom() As Object
        Throw New NotImplementedException("AlchemyPeriodCalPeriodFrom: not written yet")
    End Function
    Public Function AlchemyPeriodCalMaxPeriods(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodCalMaxPeriods: not written yet")
    End Function
    Public Function AlchemyPeriodCalFirstPeriod(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodCalFirstPeriod: not written yet")
    End Function
    Public Function AlchemyPeriodCalFind(ByRef CalType As String) As Object
        Throw New NotImplementedException("AlchemyPeriodCalFind: not written yet")
    End Function
    Public Function AlchemyPeriodCalEnterPlusCode(ByRef CalType As String) As Object
        Throw New NotImplementedException("AlchemyPeriodCalEnterPlusCode: not written yet")
    End Function
    Public Function AlchemyPeriodCalCurrentPeriod(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyPeriodCalCurrentPeriod: not written yet")
    End Function
    Public Function AlchemyOutputAdd(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As Object
        Throw New NotImplementedException("AlchemyOutputAdd: not written yet")
    End Function
    Public Function AlchemyNumberFormatGetLocal(ByRef Mode As csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT, ByRef DecPlaces As Short) As Object
        Throw New NotImplementedException("AlchemyNumberFormatGetLocal: not written yet")
    End Function
    Public Function AlchemyLookupAllowsALL(ByRef p1 As Object, ByRef p2 As Object) As Boolean
        Throw New NotImplementedException("AlchemyLookupAllowsALL: not written yet")
    End Function
    Public Function AlchemyHelp(ByRef HelpKey As String) As Object
        Throw New NotImplementedException("AlchemyHelp: not written yet")
    End Function
    Public Function AlchemyGuiMessage(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyGuiMessage: not written yet")
    End Function
    Public Function AlchemyGenLookupCusWinSqlGuiSend(ByRef ValueFrom As String, ByRef ValueTo As String) As Boolean
        Throw New NotImplementedException("AlchemyGenLookupCusWinSqlGuiSend: not written yet")
    End Function
    Public Function AlchemyGenLookupCusPartialSetLimit(ByRef Value As Integer) As Object
        Throw New NotImplementedException("AlchemyGenLookupCusPartialSetLimit: not written yet")
    End Function
    Public Function AlchemyGenLookupCusMoveNext() As Object
        Throw New NotImplementedException("AlchemyGenLookupCusMoveNext: not written yet")
    End Function
    Public Function AlchemyGenLookupCusFind(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As Object
        Throw New NotImplementedException("AlchemyGenLookupCusFind: not written yet")
    End Function
    Public Function AlchemyGenLookupCusEOF() As Boolean
        Throw New NotImplementedException("AlchemyGenLookupCusEOF: not written yet")
    End Function
    Public Function AlchemyFilterIsSqlLikeSearch(ByRef FilterValue As String) As Boolean
        Throw New NotImplementedException("AlchemyFilterIsSqlLikeSearch: not written yet")
    End Function
    Public Function AlchemyFilterCheckValuesLength(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Throw New NotImplementedException("AlchemyFilterCheckValuesLength: not written yet")
    End Function
    Public Function AlchemyFilterCheckValues(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Throw New NotImplementedException("AlchemyFilterCheckValues: not written yet")
    End Function
    Public Function AlchemyFieldLookupTime(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldLookupTime: not written yet")
    End Function
    Public Function AlchemyFieldLookupString(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyFieldLookupString: not written yet")
    End Function
    Public Function AlchemyFieldLookupSQLFilter(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldLookupSQLFilter: not written yet")
    End Function
    Public Function AlchemyFieldLookupPeriodBasic(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object) As Object
        Throw New NotImplementedException("AlchemyFieldLookupPeriodBasic: not written yet")
    End Function
    Public Function AlchemyFieldLookupNumber(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        Throw New NotImplementedException("AlchemyFieldLookupNumber: not written yet")
    End Function
    Public Function AlchemyFieldIsRequiredInOutputAll(ByVal CodePath As String, ByVal LevelCutOff As Int16) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsRequiredInOutputAll: not written yet")
    End Function
    Public Function AlchemyFieldIsRelativePeriodFilter(ByVal CodePath As String, ByVal ValueFrom As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsRelativePeriodFilter: not written yet")
    End Function
    Public Function AlchemyFieldIsPlaceHolder(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsPlaceHolder: not written yet")
    End Function
    Public Function AlchemyFieldIsJoinLookup(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsJoinLookup: not written yet")
    End Function
    Public Function AlchemyFieldIsGroup(ByVal CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsGroup: not written yet")
    End Function
    Public Function AlchemyFieldIsFilterOnceOnly(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIsFilterOnceOnly: not written yet")
    End Function
    Public Function AlchemyFieldIHasLookup(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldIHasLookup: not written yet")
    End Function
    Public Function AlchemyFieldHasFixedLookup(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldHasFixedLookup: not written yet")
    End Function
    Public Function AlchemyFieldExtendedOptionsDisplayGet(ByVal ExtendedOptions As String, ByVal Category As Integer) As String
        Throw New NotImplementedException("AlchemyFieldExtendedOptionsDisplayGet: not written yet")
    End Function
    Public Function AlchemyFieldDescriptionExtendedFromCodePath(ByVal CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldDescriptionExtendedFromCodePath: not written yet")
    End Function
    Public Function AlchemyFieldDescription(ByRef p1 As Object, ByRef p2 As Object) As String
        Throw New NotImplementedException("AlchemyFieldDescription: not written yet")
    End Function
    Public Function AlchemyFieldCodePathNo(ByRef FrontEndCodePathKey As String) As Int16
        Throw New NotImplementedException("AlchemyFieldCodePathNo: not written yet")
    End Function
    Public Function AlchemyFieldCodeCheckPartialTreeMode(ByVal CodePath As String, ByRef TreeView1 As Object) As Boolean
        Throw New NotImplementedException("AlchemyFieldCodeCheckPartialTreeMode: not written yet")
    End Function
    Public Function AlchemyFieldCalWindow(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldCalWindow: not written yet")
    End Function
    Public Function AlchemyFieldCalGetFormula(ByRef CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldCalGetFormula: not written yet")
    End Function
    Public Function AlchemyFieldCalGetDescription(ByRef CodePath As String) As String
        Throw New NotImplementedException("AlchemyFieldCalGetDescription: not written yet")
    End Function
    Public Function AlchemyFieldCalGetAllowFilter(ByRef CodePath As String) As Boolean
        Throw New NotImplementedException("AlchemyFieldCalGetAllowFilter: not written yet")
    End Function
    Public Function AlchemyFieldCalCreateFormula(ByRef Description As String, ByRef Formula As String, ByRef DataVarType As LS_ALCHEMY_FIELD_VARTYPE, Optional ByRef AllowFiltering As Boolean = Nothing) As String
        Throw New NotImplementedException("AlchemyFieldCalCreateFormula: not written yet")
    End Function
    Public Function AlchemyExtractTypeDescriptionGet(ByRef p1 As Object, ByRef p2 As Object) As String
        Throw New NotImplementedException("AlchemyExtractTypeDescriptionGet: not written yet")
    End Function
    Public Function AlchemyDisplayTreeSilent(ByRef TableCode As String) As Object
        Throw New NotImplementedException("AlchemyDisplayTreeSilent: not written yet")
    End Function
    Public Function AlchemyDisplayTreeObject(ByRef TableCode As String, ByRef FieldGroupFilter As String) As Object
        Throw New NotImplementedException("AlchemyDisplayTreeObject: not written yet")
    End Function
    Public Function AlchemyDateWindow(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyDateWindow: not written yet")
    End Function
    Public Function AlchemyDateSessionNowGet(ByRef p1 As Object) As DateTime
        Throw New NotImplementedException("AlchemyDateSessionNowGet: not written yet")
    End Function
    Public Function AlchemyDateResolve(ByRef FilterBuffer As String) As DateTime
        Throw New NotImplementedException("AlchemyDateResolve: not written yet")
    End Function
    Public Function AlchemyConvPeriodSmart(ByRef PeriodValue As String, ByRef YearPeriod As Integer) As Boolean
        Throw New NotImplementedException("AlchemyConvPeriodSmart: not written yet")
    End Function
    Public Function AlchemyControlTagsProductControlTagsSql(ByRef p1 As Object) As Boolean
        Throw New NotImplementedException("AlchemyControlTagsProductControlTagsSql: not written yet")
    End Function
    Public Function AlchemyControlTagsFuncSum(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyControlTagsFuncSum: not written yet")
    End Function
    Public Function AlchemyControlTagsFind(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object) As Object
        Throw New NotImplementedException("AlchemyControlTagsFind: not written yet")
    End Function
    Public Function AlchemyConnectionPoolOff() As Object
        Throw New NotImplementedException("AlchemyConnectionPoolOff: not written yet")
    End Function
    Public Function AlchemyConnectionPoolDelete(ByVal ConnectionID As Short) As Boolean
        Throw New NotImplementedException("AlchemyConnectionPoolDelete: not written yet")
    End Function
    Public Function AlchemyConnectionPoolAdd(ByVal Provider As String, ByVal ConnectionString As String, Optional ByRef Engine As csEngineConstants.LS_CONNECTION = Nothing, Optional ByRef TimeOut As Integer = Nothing) As Short
        Throw New NotImplementedException("AlchemyConnectionPoolAdd: not written yet")
    End Function
    Public Function AlchemyConnectionPoolActiveEngine(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolActiveEngine: not written yet")
    End Function
    Public Function AlchemyConnectionPoolActiveConnectionString(ByRef p1 As Object) As Object
        Throw New NotImplementedException("AlchemyConnectionPoolActiveConnectionString: not written yet")
    End Function
    Public Function AlchemyBaseKeyGetIndex(ByRef FrontEndCodePathKey As String) As Int16
        Throw New NotImplementedException("AlchemyBaseKeyGetIndex: not written yet")
    End Function
    Public Function AlchemyBaseKeyGetExtractType(ByRef FrontEndCodePathKey As String) As LS_ALCHEMY_EXTRACT_MODE
        Throw New NotImplementedException("AlchemyBaseKeyGetExtractType: not written yet")
    End Function
    Public Function AlchemyBaseKeyGet(ByRef FrontEndCodePathKey As String) As String
        Throw New NotImplementedException("AlchemyBaseKeyGet: not written yet")
    End Function

End Class

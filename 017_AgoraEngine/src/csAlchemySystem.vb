''' <summary>
''' Thin wrapper over csAlchemyBase for session settings, query modes, query buffers and
''' value-picker windows. Initialize must run first; until then every member except UserSessionCount
''' throws NullReferenceException.
''' </summary>
Public Class csAlchemySystem
    ''' <summary>
    ''' The only state this class holds. Every member except UserSessionCount reaches engine state
    ''' through it, either by reading and writing fields on its curAlchemy object or by calling an
    ''' Alchemy-prefixed method on the base.
    ''' </summary>
    Private AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' Only the reference is kept, so this wrapper shares state with every other holder of the same
    ''' csAlchemyBase.
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        ' Only the object reference is copied into the field. If the caller later assigns a
        ' different csAlchemyBase to its own variable, this wrapper keeps pointing at the object
        ' it was given here.
        Me.AlchemyBase = pAlchemyBase
    End Sub

    Public Function Start() As Boolean
        ' Returns AlchemyStart's result unchanged, so the meaning of True and False is set by the
        ' base.
        Return Me.AlchemyBase.AlchemyStart()
    End Function

    Public Function UserSessionCount() As Integer
        ' Reads the thread-shared session collection rather than AlchemyBase, so it works before
        ' Initialize.
        Return mdAlchemyThreadShared.curUserSession.Count
    End Function

    Public Property ConnectionFailure() As Boolean
        Get
            ' This and the other plain mode properties below do no checks of their own. Each get
            ' and set goes to curAlchemy at the moment of the call, so a value set here is read
            ' back from whatever object curAlchemy refers to at that time.
            Return Me.AlchemyBase.curAlchemy.ConnectionFailure
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.ConnectionFailure = Value
        End Set
    End Property

    Public Function UserKilled() As Boolean
        Return Me.AlchemyBase.AlchemyUserKilled
    End Function

    Public Property SendXMLMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.XMLSendMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.XMLSendMode = Value
        End Set
    End Property

    Public Property ForceSingleRanges() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.ForceSingleRanges
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.ForceSingleRanges = Value
        End Set
    End Property

    Public ReadOnly Property QueryPagingActive() As Boolean
        Get
            ' Read-only here, so paging state can only be changed inside the base.
            Return AlchemyBase.curAlchemy.QueryPagingActive
        End Get
    End Property

    Public Property SumOutputValuesMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.SumOutputValuesMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.SumOutputValuesMode = Value
        End Set
    End Property

    Public Property GroupByOutputValuesMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.GroupByMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.GroupByMode = Value
        End Set
    End Property

    ''' <summary>
    ''' The top value is routed through the base's AlchemyQueryTopGet and AlchemyQueryTopSet methods
    ''' instead of a curAlchemy field, so this wrapper stores no copy of the string.
    ''' </summary>
    Public Property Top() As String
        Get
            Return Me.AlchemyBase.AlchemyQueryTopGet()
        End Get
        Set(ByVal value As String)
            Me.AlchemyBase.AlchemyQueryTopSet(value)
        End Set
    End Property

    ''' <summary>
    ''' Write-only: a value set here cannot be read back through this wrapper.
    ''' </summary>
    Public WriteOnly Property TestMode() As Boolean
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.TestMode = Value
        End Set
    End Property

    Public Property TestModeErrorMessage() As String
        Get
            Return Me.AlchemyBase.curAlchemy.TestModeErrorMessage
        End Get
        Set(ByVal Value As String)
            Me.AlchemyBase.curAlchemy.TestModeErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' The query mode goes through AlchemyQueryModeGet and AlchemyQueryModeSet on the base, unlike
    ''' QueryModeAdhoc below, which writes straight to curAlchemy.QueryModeAdhocDrilldown.
    ''' </summary>
    Public Property QueryMode() As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE
        Get
            Return Me.AlchemyBase.AlchemyQueryModeGet()
        End Get
        Set(ByVal Value As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE)
            Me.AlchemyBase.AlchemyQueryModeSet(Value)
        End Set
    End Property

    Public Property QueryModeAdhoc() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.QueryModeAdhocDrilldown
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.QueryModeAdhocDrilldown = Value
        End Set
    End Property

    Public Property ExecutiveMode() As csAlchemyConstants.LS_ALCHEMY_EXECUTIVE_MODE
        Get
            Return Me.AlchemyBase.curAlchemy.ExecutiveMode
        End Get
        Set(ByVal Value As csAlchemyConstants.LS_ALCHEMY_EXECUTIVE_MODE)
            Me.AlchemyBase.curAlchemy.ExecutiveMode = Value
        End Set
    End Property

    Public Property CubeMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.CubeMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.CubeMode = Value
        End Set
    End Property

    Public Function ExtendedOptionsDisplayGet(ByVal ExtendedOptions As String, ByVal Category As Integer) As String
        ' Both arguments are passed to AlchemyFieldExtendedOptionsDisplayGet unchanged, and its
        ' string result is returned as is.
        Return Me.AlchemyBase.AlchemyFieldExtendedOptionsDisplayGet(ExtendedOptions, Category)
    End Function

    Public Property SimpleFilterCriteriaOnly() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.SimpleFilterCriteriaOnly
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.SimpleFilterCriteriaOnly = Value
        End Set
    End Property

    Public ReadOnly Property ReportDesignRows() As Integer
        Get
            ' Read-only, like ReportDesignColumns below; both values come from curAlchemy's
            ' ReportRows and ReportCols and can only be changed by the base.
            Return Me.AlchemyBase.curAlchemy.ReportRows
        End Get
    End Property

    Public ReadOnly Property ReportDesignColumns() As Integer
        Get
            Return Me.AlchemyBase.curAlchemy.ReportCols
        End Get
    End Property

    Public Property DebugMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.DebugMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.DebugMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Omitting Category uses IS_DEFAULT_VALUE. Get and set must pass the same Category to refer to
    ''' the same limit.
    ''' </summary>
    Public Property TransLimit(Optional ByVal Category As csEngineConstants.LS_CONNECTION_TRANS_LIMIT = csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_DEFAULT_VALUE) As Integer
        Get
            Return Me.AlchemyBase.AlchemyTransLimitGet(Category)
        End Get
        Set(ByVal Value As Integer)
            ' The Category argument from the property call is passed along with the value. For
            ' example, TransLimit(cat) = 500 becomes AlchemyTransLimitSet(cat, 500), and a later
            ' read of TransLimit(cat) calls AlchemyTransLimitGet(cat).
            Me.AlchemyBase.AlchemyTransLimitSet(Category, Value)
        End Set
    End Property

    Public Property TransLimitOverride() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.TransLimitOverride
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.TransLimitOverride = Value
        End Set
    End Property

    Public Property OverrideCurrentPeriod() As Integer
        Get
            ' The getter returns the base's AlchemyPeriodCurrentPeriod.
            Return Me.AlchemyBase.AlchemyPeriodCurrentPeriod
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public Property OverrideCurrentDate() As DateTime
        Get
            ' The getter asks the base for the session date by calling AlchemyDateSessionNowGet
            ' with its argument set to True.
            Return Me.AlchemyBase.AlchemyDateSessionNowGet(True)
        End Get
        Set(ByVal Value As DateTime)
        End Set
    End Property

    Public Property UserOptionsDefaultsOnlyMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.UserOptionsDefaultsOnlyMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.UserOptionsDefaultsOnlyMode = Value
        End Set
    End Property

    Public ReadOnly Property DecimalSeparater() As String
        Get
            ' Read-only. The property keeps the spelling used by the curAlchemy field it reads.
            Return Me.AlchemyBase.curAlchemy.DecimalSeparater
        End Get
    End Property

    Public Property ShowDetailsState() As Boolean
        Get
            ' The show-details state goes through getter and setter methods on the base rather
            ' than a curAlchemy field.
            Return Me.AlchemyBase.AlchemyShowDetailsStateGet
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.AlchemyShowDetailsStateSet(Value)
        End Set
    End Property

    Public Property TemplateSaveMode() As Boolean
        Get
            Return Me.AlchemyBase.curAlchemy.TemplateSaveMode
        End Get
        Set(ByVal Value As Boolean)
            Me.AlchemyBase.curAlchemy.TemplateSaveMode = Value
        End Set
    End Property

    Public Sub SessionRefresh()
        ' Passes straight to AlchemyProductSessionStatesRefresh; nothing in this wrapper is reset.
        Me.AlchemyBase.AlchemyProductSessionStatesRefresh()
    End Sub

    Public Sub ShutDown()
        ' Passes straight to AlchemyShutdown. The AlchemyBase field is not cleared, so the wrapper
        ' still points at the same base after this call.
        Me.AlchemyBase.AlchemyShutdown()
    End Sub

    Public Function NumberFormatGetLocal(ByRef Mode As csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT, ByRef DecPlaces As Short) As String
        Dim mOK As String
        ' Mode and DecPlaces are passed on ByRef, so any change the base makes to them reaches the
        ' caller's variables as well as the returned format string.
        mOK = AlchemyBase.AlchemyNumberFormatGetLocal(Mode, DecPlaces)
        Return mOK
    End Function

    Public Sub HelpDisplay(ByRef HelpKey As String)
        Me.AlchemyBase.AlchemyHelp(HelpKey)
    End Sub

    Public Sub Clear()
        ' The base is always called with the fixed argument set False, True, True. Callers cannot
        ' choose other flags through this wrapper.
        Me.AlchemyBase.AlchemyClear(False, True, True)
    End Sub

    Public Sub DisplayTree(ByRef TableCode As String, ByRef FieldGroupFilter As String)
        ' Failures are shown in a warning window with the table code and are not raised to the
        ' caller.
        On Error GoTo ErrorHandler
        Me.AlchemyBase.AlchemyDisplayTreeObject(TableCode, FieldGroupFilter)
        Exit Sub
ErrorHandler:
        ' ErrorToString() with no argument gives the message for the current Err. With TableCode
        ' "ABC", the warning body is "TableCode=ABC", a line feed, then the error number, a space
        ' and that message.
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemySystem.DisplayTree", "TableCode=" & TableCode & vbLf & Err.Number & " " & ErrorToString())
    End Sub

    Public Sub DisplayTreeSilent(ByRef TableCode As String)
        On Error GoTo ErrorHandler
        ' Same pattern as DisplayTree, but with no field group filter: failures become a warning
        ' window instead of an exception.
        Me.AlchemyBase.AlchemyDisplayTreeSilent(TableCode)
        Exit Sub
ErrorHandler:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemySystem.DisplayTreeSilent", "TableCode=" & TableCode & vbLf & Err.Number & " " & ErrorToString())
    End Sub

    Public Function Execute() As Boolean
        ' SQL is passed ByRef but is dropped afterwards; only the Boolean result reaches the
        ' caller.
        Dim SQL As String = ""

        If Me.AlchemyBase.AlchemyExecute(SQL) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the SQL error text and command held on curAlchemy. Nothing here clears them, so they
    ''' stay until the engine overwrites them.
    ''' </summary>
    Public Sub ExecuteErrorDetails(ByRef ErrorDesc As String, ByRef ErrorSQlcmd As String)
        With Me.AlchemyBase
            ' Both output parameters are overwritten on every call, whatever values the caller
            ' passed in.
            ErrorSQlcmd = .curAlchemy.FeedBackSqlErrorSqlcmd
            ErrorDesc = .curAlchemy.FeedBackSqlErrorDesc
        End With
    End Sub

    Public Function QueryBufferGet(ByRef Buffer As String, ByRef NoCrLfFormat As Boolean) As Boolean
        ' Buffer and NoCrLfFormat are passed ByRef, so the base can write to both. The Boolean
        ' result is returned unchanged.
        Return Me.AlchemyBase.AlchemyQueryBufferGet(Buffer, NoCrLfFormat)
    End Function

    Public Function QueryBufferSet(ByRef Buffer As String, ByRef ErrorMessages As String) As csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK
        ' The result is an LS_ALCHEMY_QUERY_CHECK value from the base rather than a Boolean.
        ' ErrorMessages is passed ByRef so the base can return its message text through it.
        Return Me.AlchemyBase.AlchemyQueryBufferSet(Buffer, ErrorMessages)
    End Function

    ''' <summary>
    ''' Clears the stored query by deleting three keys through Engine.Client, one call per key,
    ''' rather than calling a method on the base.
    ''' </summary>
    Public Sub QueryBufferClear()
        ' Keys are matched by exact text, including "AlchemyQueryMuliple".
        AlchemyBase.Engine.Client.Delete(csAlchemyConstants.LS_ALV, "AlchemyQueryCreated")
        AlchemyBase.Engine.Client.Delete(csAlchemyConstants.LS_ALV, "AlchemyQueryBuffer")
        AlchemyBase.Engine.Client.Delete(csAlchemyConstants.LS_ALV, "AlchemyQueryMuliple")
    End Sub

    Public Sub QueryBufferExport(ByRef Buffer As String)
        Me.AlchemyBase.AlchemyQueryBufferExport(Buffer)
    End Sub

    Public Function QueryBufferImport(ByRef Buffer As String, ByRef IsMultipleQuery As Boolean, ByRef Created As Date) As Boolean
        ' Buffer, IsMultipleQuery and Created are all ByRef, so the import's outputs come back
        ' through the caller's variables alongside the Boolean result.
        Return Me.AlchemyBase.AlchemyQueryBufferImport(Buffer, IsMultipleQuery, Created)
    End Function

    Public Function QueryBufferListAdd(ByRef ListBuffer As String, ByRef Row As Integer, ByRef Col As Integer, ByRef Tag As String) As Boolean
        ' Starts empty and is filled by AlchemyQueryBufferGet, which is asked for the buffer with
        ' NoCrLfFormat set to True.
        Dim Buffer As String = ""

        ' When AlchemyQueryBufferGet returns True, nothing is added and this returns True. The
        ' list is appended only when it returns False, and then this returns False.
        If Me.AlchemyBase.AlchemyQueryBufferGet(Buffer, True) Then
            Return True
        End If

        ' ListBuffer is ByRef, so the caller's list string receives the base's update. The new
        ' entry combines the fetched Buffer with the caller's Row, Col and Tag.
        AlchemyBase.AlchemyQueryBufferAddToList(ListBuffer, Buffer, Row, Col, Tag)
        Return False
    End Function

    Public Function QueryBufferListStart(ByRef ListBuffer As String) As Boolean
        ' Delegates to AlchemyQueryBufferListFind; its result is returned unchanged.
        Return Me.AlchemyBase.AlchemyQueryBufferListFind(ListBuffer)
    End Function

    Public Function QueryBufferListCount() As Integer
        ' The valid indexes for QueryBufferListDetails run from 1 up to this count.
        Return Me.AlchemyBase.curAlchemyQueryBuffer.Count
    End Function

    Public Sub QueryBufferListDetails(ByRef index As Integer, ByRef Row As Integer, ByRef Col As Integer, ByRef Tag As String, ByRef Buffer As String)
        With Me.AlchemyBase

            ' Index is 1-based, valid from 1 to Count. Out of range shows a warning and leaves
            ' Row, Col, Tag and Buffer as the caller passed them.
            If index > .curAlchemyQueryBuffer.Count Or index < 1 Then
                ' Or evaluates both comparisons. With a Count of 3, an index of 0 or 4 shows a
                ' warning such as "Invalid Index 4", while 1 through 3 read the item.
                AlchemyBase.Engine.Debug.WarningWindow("QueryBufferListDetails", "Invalid Index " & index)
                Exit Sub
            End If

            ' The inner With rebinds to the chosen list item, so the four reads below come from
            ' that entry, not from AlchemyBase.
            With .curAlchemyQueryBuffer.Item(index)
                Row = .Row
                Col = .Col
                Tag = .Tag
                Buffer = .Buffer
            End With
        End With
    End Sub

    Public Function WindowCode(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        ' Unlike WindowDate and WindowPeriod, neither this nor WindowNumber trims the values or
        ' resets LookupControlTags.ParmCount. The caller supplies the pass values and result
        ' variables separately.
        Return Me.AlchemyBase.AlchemyFieldLookupString(PassValueFrom, PassValueTo, ValueFrom, ValueTo, MaxLength, SingleMode)
    End Function

    Public Function WindowNumber(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        Return Me.AlchemyBase.AlchemyFieldLookupNumber(PassValueFrom, PassValueTo, ValueFrom, ValueTo, MaxLength, SingleMode)
    End Function

    Public Function WindowDate(ByRef ValueFrom As String, ByRef ValueTo As String, ByRef SingleMode As Boolean, ByRef ShowTime As Boolean) As Boolean
        Dim PassValueFrom As String
        Dim PassValueTo As String

        ' The window receives trimmed copies, so the caller's strings are untouched unless written
        ' back below.
        PassValueFrom = Trim(ValueFrom)
        PassValueTo = Trim(ValueTo)

        ' The lookup parameter count is cleared before every date window.
        AlchemyBase.curAlchemy.LookupControlTags.ParmCount = 0

        ' The caller's values are replaced only when AlchemyDateWindow returns False. On True they
        ' keep their original, untrimmed text.
        If AlchemyBase.AlchemyDateWindow(PassValueFrom, PassValueTo, SingleMode, ShowTime) Then
            WindowDate = True
        Else
            WindowDate = False
            ' For example, a ValueFrom of "  X  " goes to the window as "X". Only when the window
            ' returns False is ValueFrom overwritten with the value left in PassValueFrom.
            ValueFrom = PassValueFrom
            ValueTo = PassValueTo
        End If

    End Function

    Public Function WindowTime(ByRef ValueFrom As String, ByRef ValueTo As String, ByRef SingleMode As Boolean, ByRef ShowTime As Boolean) As Boolean
        Dim PassValueFrom As String
        Dim PassValueTo As String

        ' After an error the warning is shown and the function returns False, the Boolean default.
        On Error GoTo ErrorHandler

        ' Trimmed like WindowDate, but this path does not reset LookupControlTags.ParmCount before
        ' the lookup.
        PassValueFrom = Trim(ValueFrom)
        PassValueTo = Trim(ValueTo)

        ' Trimmed copies go in as the starting values, while ValueFrom and ValueTo are passed
        ' ByRef so the lookup can write results straight into the caller's variables.
        If Me.AlchemyBase.AlchemyFieldLookupTime(PassValueFrom, PassValueTo, ValueFrom, ValueTo, SingleMode) Then
            Return True
        Else
            Return False
        End If

        Exit Function
ErrorHandler:
        ' The warning names the routine and the error number. The function returns False because
        ' no return value was set before the jump.
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemySystem.WindowTime", "Error " & Err.Number & " " & ErrorToString())
    End Function

    Public Function WindowPeriod(ByRef ValueFrom As String, ByRef ValueTo As String, ByRef SingleMode As Boolean) As Boolean
        Dim PassValueFrom As String
        Dim PassValueTo As String

        On Error GoTo ErrorHandler

        PassValueFrom = Trim(ValueFrom)
        PassValueTo = Trim(ValueTo)

        ' As with WindowDate, the lookup parameter count is reset before the period window opens.
        AlchemyBase.curAlchemy.LookupControlTags.ParmCount = 0

        ' The trimmed copies go in as starting values, and ValueFrom and ValueTo are passed ByRef
        ' so the period lookup can write its results into the caller's variables.
        If Me.AlchemyBase.AlchemyFieldLookupPeriodBasic(PassValueFrom, PassValueTo, ValueFrom, ValueTo, SingleMode) Then
            Return True
        Else
            Return False
        End If

        Exit Function
ErrorHandler:
        ' Reached only on an error. The warning is shown and the function returns False.
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemySystem.WindowPeriod", "Error " & Err.Number & " " & ErrorToString())
    End Function

    Public Function PeriodConvert(ByRef PeriodValue As String, ByRef YearPeriod As Integer) As Boolean
        ' PeriodValue and YearPeriod are passed ByRef, so AlchemyConvPeriodSmart can return its
        ' converted year-period through YearPeriod as well as its Boolean result.
        PeriodConvert = AlchemyBase.AlchemyConvPeriodSmart(PeriodValue, YearPeriod)
    End Function

    Public Function DateResolve(ByRef FilterBuffer As String) As DateTime
        ' FilterBuffer is passed ByRef to AlchemyDateResolve, and the DateTime it returns is
        ' passed back unchanged.
        DateResolve = Me.AlchemyBase.AlchemyDateResolve(FilterBuffer)
    End Function

End Class

Option Explicit On

''' <summary>
''' Wrapper over the shared filter list in AlchemyBase.curAlchemy.Filter, plus a per-instance
''' cursor, mFilterCurrent, for walking that list with Find, Eof and MoveNext. Filters added or
''' cleared elsewhere change what Count and Eof report here.
''' </summary>
Public Class csAlchemyFilter


#Region "INITIALIZE"
    Dim AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' For new calls... Pass directly throuh to AlchemyBase object
    ''' Stores Pointer to the csAlchemy code
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        ' Every member dereferences AlchemyBase, so this must run before any other call.
        AlchemyBase = pAlchemyBase
    End Sub
#End Region


    ''' <summary>
    ''' Clears the current Alchemy filter values. This is Generally used before exiting a Alchemy.
    ''' </summary>
    Public Sub Clear()
        AlchemyBase.AlchemyClear(False, True, False)
    End Sub

    ''' <summary>
    ''' Converts non english values to english values. The commonly used case for this
    ''' is dates and currency. 
    ''' </summary>
    Public Sub ConvToEnglish(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String)
        AlchemyBase.AlchemyConvToEnglish(CodePath, ValueFrom, ValueTo, False)
    End Sub

    ''' <summary>
    ''' Readsa code path and a value instructed to be in English and converts it to the local default langauge.
    ''' </summary>
    Public Sub ConvToLocal(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String)
        AlchemyBase.AlchemyConvToLocal(CodePath, ValueFrom, ValueTo, False)
    End Sub

    ''' <summary>
    ''' Converts a output value to its comparable filter value. Filter values often have the same or more components then output values.
    ''' </summary>
    Public Function ConvOutputValueToFilter(ByRef Value As Object, ByRef ExtractType As LS_ALCHEMY_EXTRACT_MODE) As Object

        ' Extract modes from 10000 to 19999 are rebuilt by AlchemyFilterCompOpSegmentBuild. All
        ' other values are returned as passed, except a Date that compares equal to 0, which
        ' becomes an empty string.
        Select Case ExtractType
            Case 10000 To 19999
                ConvOutputValueToFilter = AlchemyBase.AlchemyFilterCompOpSegmentBuild(Value, ExtractType)
            Case Else
                ConvOutputValueToFilter = Value
                If VarType(ConvOutputValueToFilter) = VariantType.Date Then
                    If CDate(ConvOutputValueToFilter).ToOADate() = 0 Then
                        ConvOutputValueToFilter = ""
                    End If
                End If
        End Select


    End Function

    ''' <remarks>Calls csAlchemy AlchemyFilterAdd</remarks>
    Public Sub Add(ByRef CodePath As String, _
                   ByRef ValueFrom As String, _
                   ByRef ValueTo As String, _
                   ByRef CodePathNo As Int16, _
                    Optional ByRef ReplaceExistingDetailsIfPossible As Boolean = False, _
                    Optional ByRef NoCheckingFilterValues As Boolean = False)

        AlchemyBase.AlchemyFilterAdd(CodePath, ValueFrom, ValueTo, CodePathNo, ReplaceExistingDetailsIfPossible, NoCheckingFilterValues, "")

    End Sub

    ''' <summary>
    ''' Returns True of filtertext contains any wildcard search strings like *, #, ~
    ''' or SQL = query telders.
    ''' </summary>
    Public Function IsSqlLikeSearch(ByRef FilterValue As String) As Boolean
        Return AlchemyBase.AlchemyFilterIsSqlLikeSearch(FilterValue)
    End Function

    ''' <summary>
    ''' Sometimes on filter is the default balance filter and needs values when the
    ''' calc is used. This routine returns the default lo/hi values for the codepath
    ''' on filter
    ''' </summary>
    Public Sub DefaultValues(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String)
        AlchemyBase.AlchemyFilterDefaultValuesGet(CodePath, ValueFrom, ValueTo)
    End Sub

    ''' <summary>
    ''' Checks if the valueFrom field is in a valid format
    ''' for the fieldtype.
    ''' If a range field checks if the HIGH field is in a valid
    ''' format for the field type as well as making sure the
    ''' high is higher the low
    ''' Error Message is returned on failure.
    ''' True is returned on success.
    ''' </summary>
    ''' <param name="CodePath">Codepath to be checked</param>
    ''' <param name="ValueFrom">Low value of the range</param>
    ''' <param name="ValueTo">High value of the range</param>
    ''' <param name="ErrorMessage">Error message if failed</param>
    Public Function CheckValues(ByRef CodePath As String, _
        ByRef ValueFrom As String, ByRef ValueTo As String, _
        ByRef ErrorMessage As String) As Boolean


        Return AlchemyBase.AlchemyFilterCheckValues(CodePath, ValueFrom, ValueTo, ErrorMessage)

    End Function

    ''' <summary>
    ''' Checks if valueFrom Or ValueTo are longer then the maximun data size for the 
    ''' standard set length.
    ''' Returns True if the filter values are longer then the standard codepath length.
    ''' Error message return as string parameter.
    ''' </summary>
    Public Function CheckValuesLength(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Return AlchemyBase.AlchemyFilterCheckValuesLength(CodePath, ValueFrom, ValueTo, ErrorMessage)
    End Function

    Public Function GlobalSuperFieldMode() As Boolean
        GlobalSuperFieldMode = AlchemyBase.curAlchemy.Filter.GobalSuperFieldsPresent
    End Function


    ''' <summary>
    ''' converts a filtervalue to its Raw Value. This includes formating any date is there is 
    ''' a start date setting, formating the value as the actual values. The return value can be
    ''' used in a filter field. Basically it converts any aliases before putting them into 
    ''' the filter structures.
    ''' </summary>
    Public Function ConvToRaw(ByRef CodePath As String, ByRef Value As String) As String
        Dim FilterCount As Int16

        ConvToRaw = ""

        ' Uses AlchemyFilterAdd as a converter: success is detected by the filter count changing,
        ' and the raw value is then read from the last filter, index FilterCount. Value is passed
        ' as both the low and the high value. The added filter is then taken off again, so the
        ' current list is as it was.
        FilterCount = AlchemyBase.curAlchemy.Filter.FilterCount
        AlchemyBase.AlchemyFilterAdd(CodePath, Value, Value, 0, False, False, "")
        If AlchemyBase.curAlchemy.Filter.FilterCount <> FilterCount Then
            ConvToRaw = AlchemyBase.curAlchemy.Filter.Item(AlchemyBase.curAlchemy.Filter.FilterCount).Value(1)
            AlchemyBase.curAlchemy.Filter.FilterCount = FilterCount
            ReDim Preserve AlchemyBase.curAlchemy.Filter.Item(FilterCount)
        Else
            ' If the count does not change, the value was not added, so the result stays an empty
            ' string.
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyFilter.ConvToRaw", "CodePath=" & CodePath & " Invalid Value=" & Value)
        End If
    End Function

    ''' <summary>
    ''' Starts at 0, so Eof is True until Find is called.
    ''' </summary>
    Private mFilterCurrent As Int16

    ''' <summary>
    ''' Used to loop through filters. The current record is set to the requested index.
    ''' 1 is the first record and the last record is the Count. 
    ''' This simply sets the current pointer. It is widely used inside and outside of the 
    ''' Agora objects as a exception error system. Return False if no error was detected.
    ''' The default value is 0 used in a lot of old calls.
    ''' 20080625 changed default from 0 to 1 for all calls.
    ''' </summary>
    ''' <returns>FALSE if ok.
    ''' TRUE if the index is outside of the field count</returns>
    Public Function Find(Optional ByRef Index As Int16 = 0) As Boolean

        ' An Index of 0 or less, including the default, moves to the first filter and returns
        ' False. An Index above Count warns, still moves to 1, and returns True. With no filters,
        ' Find() sets the pointer to 1 and Eof is then True because 1 is greater than 0.
        If Index > 0 Then
            If Index > AlchemyBase.curAlchemy.Filter.FilterCount Then
                AlchemyBase.Engine.Debug.WarningWindow("oAlchemyFilter.Find", "Index is greater then field count " & CStr(Index))
                mFilterCurrent = 1
                Find = True
                Exit Function
            End If
            mFilterCurrent = Index
        Else
            mFilterCurrent = 1
        End If
    End Function

    ''' <summary>
    ''' Returns TRUE if the pointer is exceed the end of records.
    ''' The pointer can imediatly go this way
    ''' </summary>
    ReadOnly Property Eof() As Boolean
        Get
            ' True at 0 or past the last filter. For example, with 3 filters, Find(3) and then
            ' MoveNext gives a pointer of 4, so Eof is True.
            Return (mFilterCurrent > AlchemyBase.curAlchemy.Filter.FilterCount Or mFilterCurrent = 0)
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw code path at the current pointer location/
    ''' </summary>
    ReadOnly Property CodePath() As String
        Get
            ' This and the item properties below read Item(mFilterCurrent) directly, so read them
            ' only while Eof is False.
            Return AlchemyBase.curAlchemy.Filter.Item(mFilterCurrent).CodePath
        End Get
    End Property

    ''' <summary>
    ''' Returns the filter number for the codepath.
    ''' </summary>
    ReadOnly Property CodePathNo() As Int16
        Get
            Return AlchemyBase.curAlchemy.Filter.Item(mFilterCurrent).CodePathNo
        End Get
    End Property

    ''' <summary>
    ''' Value (1 or 2) will always contain the lo or high value. Even for single field
    ''' filters the value will be in value(1). 
    ''' </summary>
    Default ReadOnly Property Value(ByVal no1to2 As Int16) As String
        Get
            ' The display form of the value. ValueQuery returns the value used for the query.
            Return AlchemyBase.curAlchemy.Filter.Item(mFilterCurrent).ValueDisplay(no1to2)
        End Get
    End Property
    ReadOnly Property ValueCount() As Int32
        Get
            ' Counts from index 1. A ValueDisplay array of length 3 gives 2, matching the 1-based
            ' no1to2 index.
            Return AlchemyBase.curAlchemy.Filter.Item(mFilterCurrent).ValueDisplay.Length - 1
        End Get
    End Property
    ReadOnly Property ValueQuery(ByVal no1to2 As Int16) As String
        Get
            Return AlchemyBase.curAlchemy.Filter.Item(mFilterCurrent).Value(no1to2)
        End Get
    End Property


    ReadOnly Property Compare() As LS_ALCHEMY_FILTER_COMPARE
        Get
            Return AlchemyBase.curAlchemy.Filter.Item(mFilterCurrent).Compare
        End Get
    End Property

    Public ReadOnly Property CurrentProductCode() As String
        Get
            Return AlchemyBase.curAlchemy.Display.ProductCode
        End Get
    End Property
    Public ReadOnly Property CurrentTableInternalCode() As String
        Get
            Return AlchemyBase.curAlchemy.Display.TableCode
        End Get
    End Property

    ''' <summary>
    ''' Increases the current point location of the filter item.
    ''' </summary>
    Public Sub MoveNext()
        ' No bound is checked here; Eof reports when the pointer has passed Count.
        mFilterCurrent = mFilterCurrent + 1
    End Sub
    ''' <summary>
    ''' Returns the number of filters applied
    ''' </summary>
    Public Function Count() As Int16
        Return AlchemyBase.curAlchemy.Filter.FilterCount
    End Function

End Class

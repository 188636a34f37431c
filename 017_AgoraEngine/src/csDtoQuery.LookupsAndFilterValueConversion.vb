Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class csDtoQuery

#Region " Class level declarations "

#End Region


#Region " Field Lookup "

    '============================================================================
    ' Method: FieldLookupGet
    ' 
    ' Description: Give a code path and previous selected
    ' filter values (Lookup) will give a recordset with
    ' current selection highlighted and available
    ' values with RecordCount correctly set
    '============================================================================
    '
    '
    Public Function FieldLookupGet(ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList

        Dim ValueFound As Boolean

        Dim pEntityDesc As String = ""
        Dim pEntityCodeEndUser As String = ""
        Dim xWKLookupValue() As String = New String() {"", ""}
        Dim xcLookup As New csDtoLookup
        Dim xFeedBackList As New csDtoQueryFeedBackList

        If Not pLookup Is Nothing Then
            If Not pLookup.Value Is Nothing Then
                ' The incoming value array must hold at least two elements. This runs outside the
                ' Try, so a shorter array throws to the caller instead of becoming feedback.
                pEntityDesc = RTrim(pLookup.Value(0))
                pEntityCodeEndUser = RTrim(pLookup.Value(1))
                ValueFound = True
                ' Keep a full copy of the caller's values, not just the first two. They are
                ' written back onto the new lookup so the previous selection stays highlighted.
                ReDim xWKLookupValue(pLookup.Value.Length - 1)
                For i As Int32 = 0 To pLookup.Value.Length - 1
                    xWKLookupValue(i) = pLookup.Value(i)
                Next i
            End If
            ' From here on, every early return leaves pLookup as Nothing. Callers get either a
            ' complete lookup or none.
            pLookup = Nothing
        End If

        Try


            If pCodePath = "" Then

                xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CODEPATH, "", "Can't display Field Lookup because CodePath is blank", pQueryItem.ProductCode)
                Return xFeedBackList

            End If

            '----------------------------------------
            'Transfer definition to Alchemy
            '----------------------------------------
            xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_1_PRODUCT, False)

            ' A non-Nothing Item means at least one validation error was recorded. Every caller in
            ' this class treats that as failure and stops.
            If Not xFeedBackList.Item Is Nothing Then
                Return xFeedBackList
            End If

            ' Super fields are only validated to the super-field level. Other fields need the
            ' query validated down to its filters.
            If Alchemy.Field.IsSuper(pCodePath) Then
                xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_2_SUPER_FIELD, False)
            Else
                xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_4_FILTERS, False)
            End If

            If Not xFeedBackList.Item Is Nothing Then
                Return xFeedBackList
            End If

            'Set a Tab filter in the applications header screens
            'then when we show a lookup we send as filter text the title tab default value to
            'obtain a better response time in high volume databases
            'We receive as parameter the Value of the start tab of the application (we can use a systemparameter)
            'Routine to check it is valid code, Alchemy should give me the CodeInternal
            'With this CodeInternal, we can set Table filter in query object.
            If Alchemy.Field.CodeCheck(pCodePath) Then
                xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CODEPATH, _
                                     Engine.Language.TransMes("@ITEM_KEY_INV", pCodePath, Nothing, Nothing, Nothing, Nothing), "Can't display lookup with a Invalid Filter CodePath " & pCodePath, pCodePath)
                Return xFeedBackList
            End If

            xcLookup = Alchemy.Field.LookupWindow(pCodePath, pEntityDesc, pEntityCodeEndUser, "")

            If xcLookup Is Nothing Then

                xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CODEPATH, _
                                     Engine.Language.TransMes("@ITEM_KEY_INV", pCodePath, Nothing, Nothing, Nothing, Nothing), "Can't display lookup with a Invalid Filter CodePath " & pCodePath, pCodePath)
                Return xFeedBackList

            End If

        Catch ex As Exception

            ' Unlike the other entries, the message here goes in the second argument and the third
            ' is left blank.
            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Can't display Field Lookup for CodePath " & pCodePath & vbLf & ex.Message, "", pQueryItem.ProductCode)
            xcLookup = Nothing

        End Try

        ' After an exception xcLookup is Nothing, so no partial lookup is handed back.
        pLookup = xcLookup

        If Not pLookup Is Nothing Then

            '------------------------------------------------------------
            'Retn field details
            '------------------------------------------------------------
            '
            pLookup.CodePath = pCodePath

            If ValueFound Then
                ' ReDim without Preserve discards any values LookupWindow set and replaces them
                ' with the caller's saved selection.
                ReDim pLookup.Value(UBound(xWKLookupValue))
                For i As Int32 = 0 To UBound(xWKLookupValue)
                    pLookup.Value(i) = xWKLookupValue(i)
                Next
            End If

        End If

        Return xFeedBackList

    End Function

#End Region

#Region " Table Lookup "

    '============================================================================
    ' Method: TableLookupGet
    ' Return information of a select lookup (Lookup) and available values, obtain a lookup of a table.
    ' This function retunr the list of field in one Table Lookup but not values for the list
    ' for obtain the values for the lookup use FieldLookupGet called until EndofFile
    '============================================================================
    '
    Public Function TableLookupGet(ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
        ' Hidden tables are excluded unless the three-argument overload asks for them.
        Return _TableLookupGet(pQueryItem, pLookup, False)
    End Function
    Public Function TableLookupGet(ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup, ShowHiddenTables As Boolean) As csDtoQueryFeedBackList
        Return _TableLookupGet(pQueryItem, pLookup, ShowHiddenTables)
    End Function

    Private Function _TableLookupGet(ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup, ShowHiddenTables As Boolean) As csDtoQueryFeedBackList

        Dim ValueFound As Boolean
        Dim pEntityDesc As String = ""
        Dim xValue As String

        Dim xRet(1) As String
        xRet(0) = ""
        xRet(1) = ""

        ' Two blank values act as the default. They are used only when the caller supplied no
        ' values.
        Dim WKLookupValue() As String = xRet

        Dim xFeedBackList As New csDtoQueryFeedBackList

        Try

            '----------------------------------------
            'Transfer definition to Alchemy
            '----------------------------------------
            xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_2_SUPER_FIELD, False)

            ' Here pLookup has not been cleared yet, so on a validation failure the caller keeps
            ' its original lookup.
            If Not xFeedBackList.Item Is Nothing Then
                Return xFeedBackList
            End If

            'Set a Tab filter in the applications header screens
            'then when we show a lookup we send as filter text the title tab default value to
            'obtain a better response time in high volume databases
            'We receive as parameter the Value of the start tab of the application (we can use a systemparameter)
            'Routine to check it is valid code, Alchemy should give me the CodeInternal
            'With this CodeInternal, we can set Table filter in query object.

            xValue = Alchemy.AlchemyBase.AlchemyQueryModeFilter(Alchemy.System.QueryMode)

            If Not pLookup Is Nothing Then
                If Not pLookup.Value Is Nothing Then
                    ' Only the first value (the description) is used as the search text, so the
                    ' array needs at least one element.
                    pEntityDesc = RTrim(pLookup.Value(0))
                    ValueFound = True
                    ReDim WKLookupValue(pLookup.Value.Length - 1)
                    For i As Int32 = 0 To pLookup.Value.Length - 1
                        WKLookupValue(i) = pLookup.Value(i)
                    Next i
                End If
                pLookup = Nothing
            End If

            pLookup = Alchemy.Table.Window("", xValue, pEntityDesc, ShowHiddenTables)

            If pLookup Is Nothing Then
                xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE, "Can't display Table Lookup", "", pQueryItem.ProductCode)
                Return xFeedBackList
            End If

            '
            If Not pLookup Is Nothing Then
                ' A table lookup is not tied to a field, so the code path is cleared.
                pLookup.CodePath = ""

                If ValueFound Then
                    ReDim pLookup.Value(UBound(WKLookupValue))
                    For i As Int32 = 0 To UBound(WKLookupValue)
                        pLookup.Value(i) = WKLookupValue(i)
                    Next
                End If

            End If


        Catch ex As Exception

            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "", pQueryItem.ProductCode)

        End Try

        Return xFeedBackList

    End Function

#End Region

#Region " Get Table Details for a Table CodePath "


    Public Function TableDetailsGet(ByVal pQueryItem As csDtoQueryItem, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
        'Return detail information of a Table CodePath

        Dim WKFilterGroup As String
        Dim xFeedBackList As New csDtoQueryFeedBackList
        Dim xTableItem As New csDtoTableItem

        Try

            ' Cleared first so that every failure path, including exceptions, returns Nothing
            ' rather than a partial item.
            pTableItem = Nothing

            '----------------------------------------
            'Transfer definition to Alchemy
            '----------------------------------------
            xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE, False)

            If Not xFeedBackList.Item Is Nothing Then
                Return xFeedBackList
            End If

            ' A True result from Find is treated as the table code not being found.
            If Alchemy.Table.Find(pQueryItem.TableCode) Then
                xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE, "Table code not found " & pQueryItem.TableCode)
                Return xFeedBackList
            End If

            With xTableItem

                .CodeInternal = Alchemy.Table.CodeInternal
                .CodeEndUser = Alchemy.Table.CodeUser
                .Description = Alchemy.Table.Description
                .DecriptionExtended = Alchemy.Table.DescriptionExtended

                'Include all extended in XML file
                If .DecriptionExtended Is Nothing Then
                    ' Nothing is replaced with an empty string so the value can always be written
                    ' out.
                    .DecriptionExtended = ""
                End If

                .SqlTableName = Alchemy.Table.SqlTableName
                WKFilterGroup = Alchemy.Table.FilterGroup
                .FilterGroup = WKFilterGroup

                '------------------------------------------
                'Dimension group code
                '------------------------------------------
                .DimensionCategory = Alchemy.Table.DimensionCategory
                ' A Nothing category throws here and is reported as an internal error.
                .IsDimension = (.DimensionCategory.Trim <> "")

                '------------------------------------------
                'Fact group code
                '------------------------------------------
                .FactCategory = Alchemy.Table.FactCategory
                .IsFact = (.FactCategory.Trim <> "")

                '-------------------------------------------------------------
                'Define Table actions permissions
                '-------------------------------------------------------------
                '
                With .Permissions

                    ' Permissions are substring tests on the filter group, so each key matches
                    ' anywhere in the text. For example "SumRpt,AllowUpdate" gives SummaryReport
                    ' and AllowUpdate True, every other flag False, and Hidden False.
                    .SummaryLink = (InStr(WKFilterGroup, "SumLnk") <> 0)
                    .SummaryReport = (InStr(WKFilterGroup, "SumRpt") <> 0)
                    .DetailReport = (InStr(WKFilterGroup, "DetRpt") <> 0)
                    .DataLink = (InStr(WKFilterGroup, "DatLnk") <> 0)
                    .Tasks = (InStr(WKFilterGroup, "Task") <> 0)


                    'Hidden = .FALSE. if there is a access to link, txtrpt, rpt, dtl or tasks
                    'If all this permissions are denied, =.true.
                    If .SummaryLink Or .SummaryReport Or .DataLink Or .DetailReport Or .Tasks Then
                        ' Hidden is True only when all five report and link permissions are
                        ' denied. The Allow flags below do not affect it.
                        .Hidden = False
                    Else
                        .Hidden = True
                    End If

                    'can insert detail?  
                    .AllowDelete = (InStr(Alchemy.Table.FilterGroup, "AllowDelete") <> 0)
                    .AllowUpdate = (InStr(Alchemy.Table.FilterGroup, "AllowUpdate") <> 0)
                    .AllowInsert = (InStr(Alchemy.Table.FilterGroup, "AllowInsert") <> 0)

                End With

            End With

            pTableItem = xTableItem

        Catch ex As Exception

            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message)

        End Try

        Return xFeedBackList

    End Function

#End Region

#Region " Convert query values to neutral "

    Public Function ConvertFilterValuesToNeutral(ByVal CurrentLanguage As csEngineConstants.LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

        'When Pdc call with cant_verify_neutral_data discarded while end user chosse another language
        'PDC works with filters with language dependence
        'With this function , we transfer all filters to neutral data and when you want to save
        'call again DTOQPDC to verify cant_verify_neutral_data

        Dim xOldLanguage As csEngineConstants.LS_LANGUAGE
        Dim ErrorString As String
        Dim xFeedBackList As New csDtoQueryFeedBackList

        Try

            '-----------------------------------------------------
            'Ensure the CurrentLanguage, receive > to Ensure
            'is language
            '-----------------------------------------------------
            'The language was changed >> Save 
            'substitute the value of AlchemyConvToNeutral by the value of language CurrentLanguage
            xOldLanguage = Engine.Language.Translation

            ' The conversion routines work in the engine's current language, so it must be
            ' switched before any filter is converted.
            Engine.Language.Translation = CurrentLanguage

            '----------------------------------------
            'Transfer definition to Alchemy
            '----------------------------------------
            xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE, False)

            If Not xFeedBackList.Item Is Nothing Then
                Return xFeedBackList
            End If

            ' The loop counter is Int16, so more than 32767 filters overflows and is reported as
            ' an internal error. A Nothing filter list also throws and ends up as an internal
            ' error.
            For i As Int16 = 0 To pQueryItem.FilterList.Item.GetUpperBound(0)

                With pQueryItem.FilterList.Item(i)

                    ' An invalid code path is recorded and the loop moves on. One bad filter does
                    ' not stop the conversion of the rest.
                    If Alchemy.Field.CodeCheck(.CodePath) Then

                        xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CODEPATH, _
                                          Engine.Language.TransMes("@INVALID_ANA", .CodePath, Alchemy.Product.Description, Nothing, Nothing, Nothing), _
                                          "", .CodePath)

                    Else

                        '============================================================================
                        ' Method: to convert local filter values to neutral a filter value
                        ' Takes a Filter CodePath, and filter value in local format based on flag beexact
                        ' and Convert this filter value to a filter value in neutral format based on flag beexact
                        '============================================================================
                        '

                        ErrorString = Alchemy.AlchemyBase.AlchemyConvToEnglish(.CodePath, .Value(0), .Value(1), True)

                        If ErrorString <> "" Then
                            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE, ErrorString, "", pQueryItem.ProductCode)
                        End If

                    End If

                End With

            Next i


        Catch ex As Exception
            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "", pQueryItem.ProductCode)
        Finally
            ' This restores the caller's language whether conversion succeeded, returned early or
            ' threw.
            Engine.Language.Translation = xOldLanguage
        End Try

        Return xFeedBackList

    End Function

    Public Function ConvertFilterValuesToLanguage(ByVal ToLanguage As csEngineConstants.LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

        'With this function , we transfer all filters to the format of language ToLanguage

        Dim xOldLanguage As csEngineConstants.LS_LANGUAGE
        Dim ErrorString As String
        Dim xFeedBackList As New csDtoQueryFeedBackList

        Try

            '-----------------------------------------------------
            'Ensure the ToLanguage is the current language
            '-----------------------------------------------------
            xOldLanguage = Engine.Language.Translation

            ' The target language must be current before conversion, because the local format is
            ' taken from the engine's translation setting.
            Engine.Language.Translation = ToLanguage

            '----------------------------------------
            'Transfer definition to Alchemy
            '----------------------------------------
            xFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE, False)

            If Not xFeedBackList.Item Is Nothing Then
                Return xFeedBackList
            End If

            ' The same Int16 range and Nothing-list behaviour apply as in
            ' ConvertFilterValuesToNeutral.
            For i As Int16 = 0 To pQueryItem.FilterList.Item.GetUpperBound(0)

                With pQueryItem.FilterList.Item(i)

                    If Alchemy.Field.CodeCheck(.CodePath) Then

                        xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CODEPATH, _
                                          Engine.Language.TransMes("@INVALID_ANA", .CodePath, Alchemy.Product.Description, Nothing, Nothing, Nothing), _
                                          "", .CodePath)

                    Else

                        '============================================================================
                        ' Convert the neutral filter value to a filter value in local format
                        '============================================================================
                        '

                        ErrorString = Alchemy.AlchemyBase.AlchemyConvToLocal(.CodePath, .Value(0), .Value(1), True)

                        If ErrorString <> "" Then
                            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE, ErrorString, "", pQueryItem.ProductCode)
                        End If

                    End If

                End With

            Next i


        Catch ex As Exception
            xFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "", pQueryItem.ProductCode)
        Finally
            ' This always restores the previous language, so the switch to ToLanguage never
            ' outlasts this call.
            Engine.Language.Translation = xOldLanguage
        End Try

        Return xFeedBackList

    End Function

#End Region

End Class

''' <summary>
''' Front end wrapper over csAlchemyBase for questions about a field, keyed by code path. Most
''' members pass the call straight through. SqlField, CubeCategory and HasLookupExtractMode also
''' read curAlchemyDef.Product(AlchemyBase.gProductCurrent) directly, so their answers follow
''' whichever product is current at the time of the call.
''' </summary>
Public Class csAlchemyField

#Region "INITIALIZE"
    Dim AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' For new calls... Pass directly throuh to AlchemyBase object
    ''' Stores Pointer to the csAlchemy code
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        ' Every member dereferences AlchemyBase, so this must run before any other call. Until
        ' then each call fails with a null reference.
        AlchemyBase = pAlchemyBase
    End Sub
#End Region


    ''' <summary>
    ''' Checks if the code path entered is a valid data type
    ''' codepath spaces are ignored
    ''' </summary>
    ''' <returns>Return whether the code path is valid or not</returns>
    Public Function CodeCheck(ByVal CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldCodeCheck(CodePath)
    End Function
    ''' <summary>
    ''' Checks if the code path entered is a valid data type
    ''' If partial treeview mode is selerct then only those lookup values that are
    ''' selected will be checked.
    ''' </summary>
    ''' <returns>Return whether the code path is valid or not</returns>
    Public Function CodeCheckPartialTreeMode(ByVal CodePath As String, ByRef TreeView1 As Object) As Boolean
        Return AlchemyBase.AlchemyFieldCodeCheckPartialTreeMode(CodePath, TreeView1)
    End Function
    ''' <summary>
    ''' Returns the Maximum Length for a data point or the WHOLE data point if
    ''' a lookup is used. Maximum length returned for a day period = 10
    ''' </summary>
    ''' <returns>The length </returns>
    Public Function MaxLength(ByVal CodePath As String) As Int16
        Return AlchemyBase.AlchemyFieldMaxLengthFromCodePath(CodePath)
    End Function

    ''' <summary>
    ''' Returns whether a data point has a unique code. Implies that there is a
    ''' lookup table defined for this data point. In the agora files this is the
    ''' UniqueCode data True for UE_ prefixed codes.
    ''' </summary>
    ''' <returns>TRUE if the data point has a lookup table</returns>
    Public Function IsUniqueCode(ByVal CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsUniqueCodeFromCodePath(CodePath)
    End Function
    ''' <summary>
    ''' Returns number of decimal places for a specific data point.
    ''' Data of statistical types will have many decimal places.
    ''' </summary>
    ''' <returns>Number of decimal places</returns>
    Public Function DecimalPlaces(ByVal CodePath As String) As Int16
        Return AlchemyBase.AlchemyFieldDecimalPlacesFromCodePath(CodePath)
    End Function
    ''' <summary>
    ''' Returns the range for a specific data point. Range data points are generally
    ''' used in a Between function, such as 10 to 20. 
    ''' </summary>
    ''' <remarks>Calls csAlchemy.vb function: AlchemyFieldRange</remarks>
    Public Function Range(ByVal CodePath As String) As LS_ALCHEMY_FIELD_RANGE
        Return AlchemyBase.AlchemyFieldRange(CodePath)
    End Function
    ''' <summary>
    ''' Returns the variable type for a specific Data Point or codepath.
    ''' An error message box is revealed if the data data does not exist
    ''' </summary>
    ''' <remarks>Calls csAlchemy.vb function:    AlchemyFieldVarTypeFromCodePath</remarks>
    Public Function VariableType(ByVal CodePath As String) As LS_ALCHEMY_FIELD_VARTYPE
        Return AlchemyBase.AlchemyFieldVarTypeFromCodePath(CodePath)
    End Function
    ''' <summary>
    ''' Returns the description of the data point.
    ''' This is the data (descriptive data point name) that will be used for headers.
    ''' </summary>
    ''' <remarks>Calls csAlchemy.vb function
    ''' AlchemyFieldDescriptionFromCodePath</remarks>
    Public Function Description(ByVal CodePath As String) As String
        Return AlchemyBase.AlchemyFieldDescriptionFromCodePath(CodePath)
    End Function
    ''' <summary>
    ''' Returns the extended description of the data point. 
    ''' For field long descriptive data point name is returned.
    ''' </summary>
    ''' <remarks>Calls csAlchemy.vb function
    ''' AlchemyFieldDescriptionExtendedFromCodePath</remarks>
    Public Function DescriptionExtended(ByVal CodePath As String) As String
        Return AlchemyBase.AlchemyFieldDescriptionExtendedFromCodePath(CodePath)
    End Function


    ''' <summary>
    ''' Returns True if the Code path has a group filter on it else False
    ''' </summary>
    ''' <remarks>Only used by QD's</remarks>
    Public Function HasGroupFilter(ByVal CodePath As String, ByRef GroupFilterCode As String) As Boolean
        Return AlchemyBase.AlchemyFieldHasGroupFilter(CodePath, GroupFilterCode)
    End Function

    ''' <summary>
    ''' Returns the sql fieldcode for a codepath.
    ''' </summary>
    ''' <remarks>Mostly used for calculating fields in the output. 
    ''' If calculated fields are handled this function must reules values of calculated 
    ''' fields</remarks>
    Public Function SqlField(ByRef CodePath As String, ByRef RemoveAliase As Boolean, ByRef WhereClauseMode As Boolean) As String
        ' Builds the SQL text for one field from its SQLref. Calculated fields and lookup join
        ' fields show a warning window and return an empty string. A code path that AlchemyNo
        ' rejects also returns an empty string.
        Dim TabCodeForeign As Int16
        Dim DataNo As Int16
        Dim SQLSectionSave As LS_ATOM_SQL_SECTION
        Dim Value As String
        ' Set first so that every early Exit Function returns an empty string rather than Nothing.
        SqlField = ""
        ' The caller's SQLSection is saved here and put back at the end. The early exits below all
        ' happen before SQLSection is switched, so they need no restore. Any exit added after the
        ' switch must restore the section as well.
        SQLSectionSave = AlchemyBase.curAlchemy.SQLSection
        If AlchemyBase.AlchemyFieldIsCalculated(CodePath) Then
            ' Calculated fields are rejected before AlchemyNo is called, so no table lookup is
            ' tried for them.
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyField.SqlField", "User defined fields are not supported " & vbLf & CodePath)
            Exit Function
        End If
        ' A True result from AlchemyNo ends the call with an empty string. TabCodeForeign and
        ' DataNo are only used after it returns False.
        If AlchemyBase.AlchemyNo(CodePath, TabCodeForeign, DataNo, 0, "oAlchemyField.SqlField") Then Exit Function
        ' Lookup join fields are rejected after the path is resolved, so their SQLref is never
        ' read.
        If curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(TabCodeForeign).Item(DataNo).SQLType = LS_ALCHEMY_SQL_TYPE.IS_LOOKUP_IS_JOIN Then
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyField.SqlField", "Field Joins are not supported " & vbLf & CodePath)
            Exit Function
        End If
        ' The section is switched before the tag calls below, so those calls run with WHERE or
        ' OUTPUT in effect according to WhereClauseMode.
        If WhereClauseMode Then
            AlchemyBase.curAlchemy.SQLSection = LS_ATOM_SQL_SECTION.IS_WHERE
        Else
            AlchemyBase.curAlchemy.SQLSection = LS_ATOM_SQL_SECTION.IS_OUTPUT
        End If
        ' SQLref is read from the product in gProductCurrent, and TabCodeForeign and DataNo index
        ' that product's tables.
        Value = curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(TabCodeForeign).Item(DataNo).SQLref
        ' FuncSum tags are expanded before the aliases are stripped and before the general tag
        ' pass.
        If InStr(Value, "{FuncSum") <> 0 Then
            AlchemyBase.AlchemyControlTagsFuncSum(Value, "(")
        End If
        ' Only the {id1} and {id2} aliases are stripped. Every other tag in SQLref is left for the
        ' resolution calls below.
        If RemoveAliase Then
            ' The dotted forms are removed before the bare ones. For example, "{id1}.Amt" becomes
            ' "Amt", whereas removing "{id1}" first would leave ".Amt". The InStr test only skips
            ' the four Replace calls when no "{id" is present.
            If InStr(Value, "{id") <> 0 Then
                Value = Replace(Value, "{id1}.", "")
                Value = Replace(Value, "{id2}.", "")
                Value = Replace(Value, "{id1}", "")
                Value = Replace(Value, "{id2}", "")
            End If
        End If

        ' Value goes through tag resolution, then special filter tags, then the filter pass, in
        ' that order, and is returned as these calls leave it.
        AlchemyBase.AlchemyControlTagsResolveAll(Value)
        AlchemyBase.AlchemySqlFilterSpecialTags(Value)
        AlchemyBase.AlchemySqlFilter(Value)

        SqlField = Value
        ' Puts back the section saved at the start, so the caller's SQLSection is the same after a
        ' successful call.
        AlchemyBase.curAlchemy.SQLSection = SQLSectionSave
    End Function

    ''' <summary>
    ''' Using the writer gives a category to the field
    ''' <list>
    '''     <code>IS_DIMENSION</code>
    '''     <code>IS_MEASURES</code>
    '''     <code>IS_VALUE_HIERARCHY</code>
    '''     <code>IS_VALUE</code>
    '''     <code>IS_VALUE_WITH_DESCRIPTION</code>
    ''' </list>
    ''' </summary>
    ''' <remarks>New Function under development.
    ''' Logic is under development as this call become more popular
    ''' </remarks>
    Public Function CubeCategory(ByVal CodePath As String) As LS_ALCHEMY_FIELD_CUBE_CATEGORY
        ' Picks a cube category. The default is IS_VALUE. IS_VALUE is also the result when the
        ' code path or its lookup cannot be resolved, and for any var type or lookup category not
        ' handled below.
        Dim LookupCode As String
        Dim DataNo As Int16
        Dim TabNo As Int16
        Dim LookupIndex As Int16
        CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE
        ' Calculated fields are decided by their formula format alone and always leave at the Exit
        ' Function after this Select. They never reach the group filter or lookup checks. Date and
        ' time formats give IS_VALUE_HIERARCHY, IS_PERIOD gives IS_DIMENSION, and currency,
        ' double, long and integer give IS_MEASURES. Any other format stays IS_VALUE.
        If AlchemyBase.AlchemyFieldIsCalculated(CodePath) Then
            Select Case AlchemyBase.AlchemyFieldCalGetFormat(CodePath)
                Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE, _
                     LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, _
                     LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                    CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE_HIERARCHY
                    Exit Function
                    'Time of day
                Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME, _
                     LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                    ' Time formats do not exit here, but the Exit Function after the Select
                    ' returns the same result.
                    CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE_HIERARCHY

                    'time PERIOD of day
                Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                    CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_DIMENSION

                Case LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY, _
                     LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, _
                     LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, _
                     LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                    CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_MEASURES
            End Select
            Exit Function
        End If

        Select Case AlchemyBase.AlchemyFieldVarTypeFromCodePath(CodePath)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE, _
                 LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, _
                 LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE_HIERARCHY
                Exit Function
                'Time of day
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME, _
                 LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE_HIERARCHY
                Exit Function

                'time PERIOD of day
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_DIMENSION
                Exit Function

            ' Only a "Sum" group filter makes a non-calculated field a measure; its numeric var
            ' type alone does not. Without such a filter the field falls through to the lookup
            ' check.
            Case Else
                'Numeric data is Category measure. Also need to check other filters 
                'for forced or non aggregate filters on.
                If AlchemyBase.AlchemyFieldHasGroupFilter(CodePath, "Sum") Then
                    CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_MEASURES
                    Exit Function
                End If
        End Select
        'check if suspect field is a lookup.....
        If AlchemyBase.AlchemyNo(CodePath, TabNo, DataNo, 0, "oAlchemyField.CubeCategory") Then Exit Function
        LookupCode = curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(TabNo).Item(DataNo).Lookup
        ' A field with no lookup code keeps IS_VALUE.
        If LookupCode <> "" Then
            ' A lookup code that AlchemyLookupIndex rejects ends the call with IS_VALUE.
            If AlchemyBase.AlchemyLookupIndex(LookupCode, LookupIndex, "oAlchemyField.CubeCategory") Then Exit Function
            With curAlchemyDef.Product(AlchemyBase.gProductCurrent)
                Select Case .Lookup.Table(LookupIndex).Category
                    Case LS_ALCHEMY_LOOKUP.IS_LS_CODE_TABLES
                        CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_DIMENSION
                        Exit Function

                    Case LS_ALCHEMY_LOOKUP.IS_USER_CODE_TABLES
                        ' A user code table whose Count is 1 gives IS_VALUE. Any other Count,
                        ' including 0, gives IS_VALUE_WITH_DESCRIPTION. Lookup categories other
                        ' than these two keep IS_VALUE.
                        If .Lookup.Table(LookupIndex).Count = 1 Then
                            CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE
                        Else
                            CubeCategory = LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_VALUE_WITH_DESCRIPTION
                        End If
                End Select
            End With
        End If
    End Function

    ''' <summary>
    ''' Returns the description for a specific Data Point. Plus a code for the codepath
    ''' passed. Default will be the coding for the product/table dictionary only.
    ''' </summary>
    Public Function DescriptionWithPath(ByVal CodePath As String, Optional ByVal AppendThisDescription As String = "") As String
        Return AlchemyBase.AlchemyFieldDescriptionWithPath(CodePath, AppendThisDescription)
    End Function

    ''' <summary>
    ''' Returns the codepath's level in the primary table. 
    ''' Tables one away from the primary table will return 1.
    ''' The primary field will always return 0.
    ''' </summary>
    Public Function Level(ByVal CodePath As String) As Int16
        Return AlchemyBase.AlchemyFieldLevel(CodePath)
    End Function

    ''' <summary>
    ''' Returns True if a field is required to be returned as default all values
    ''' needed to be returned. The users can choose select All within the field
    ''' selection screen. When runing in no window mode all FRONT END fields will
    ''' be set to request all values for field that are of related level or less.
    ''' </summary>
    Public Function IsRequiredInOutputAll(ByVal CodePath As String, ByVal LevelCutOff As Int16) As Boolean
        Return AlchemyBase.AlchemyFieldIsRequiredInOutputAll(CodePath, LevelCutOff)
    End Function

    ''' <summary>
    ''' Returns True if the data field is a header only.
    ''' Header only code are data fields that have no value underneith of it.
    ''' A good example of this is a Invoice database that has invoice detail attached to
    ''' it. Almost all information is available in the detail file and is related to all 
    ''' information available in the header file. Very little information is available in
    ''' the header file that is not available in the detail file. 
    ''' A common example is Invoice datea. In universal terms 
    ''' </summary>
    Public Function IsHeader(ByVal CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsHeader(CodePath)
    End Function
    ''' <summary>
    ''' NOT USED and I don't think it works. It's lolooking for the agora group ==> Code path has a group
    ''' </summary>
    Public Function IsGroup(ByVal CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsGroup(CodePath)
    End Function
    ''' <summary>
    ''' Returns True if the field is used in a value window for relative periods
    ''' For example a agora date data field can accept a value of "1month(-3),1.5years(#)". 
    ''' #,#(-3), and #(-1.5) are all valid relative periods. #(-3) is 3 days from today
    ''' 1.5years(-3) is a period calculation based on a periods value and a relative to 
    ''' date. The default date is the current work system date.
    '''    "1month(-3)" is a relative peirod data field value. It means January 1969, if
    ''' today was January 1969 - 3 days. 
    ''' </summary>
    Public Function IsRelativePeriod(ByVal CodePath As String, ByVal ValueFrom As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsRelativePeriodFilter(CodePath, ValueFrom)
    End Function

    ''' <summary>
    ''' Returns whether the data data is a super type.
    ''' Table joins are possible via some joins. 
    ''' A common field used in eCommerce datasets is Price Levels. 
    ''' In the Fashion industry each product has many price levels. 
    ''' Each Price level is represented by a specific price. 
    ''' Most fashion companies have 1 - 10 different price levels. Each invoice will be
    ''' associated with 1-10 pricein the related information file. 
    ''' In the example below there are two price levels used on the invoice: Recommended 
    ''' and Discount.
    ''' 
    '''       InvoiceNo  | PriceLevel | Price
    '''     ---------------------------------
    '''          17390  | Recommended|  40.00
    '''          17390  | Discount   |  20.00
    ''' 
    ''' Either price fields can be selected then linked to a calculated field by using
    ''' a super group. Invoice super groups start with "/". This is a common field use
    ''' in Alchemy using this structure. 
    ''' The alchemy code path for recommeded price is 
    '''      /PriceCodeRecommended.Price
    '''  and for the discount price
    '''      /PriceCodeDiscount.Price
    '''  
    '''  The next step is to create a cal field 
    '''  
    '''      ( /PriceRecommended - /PriceDiscount ) /PriceRecommended
    ''' </summary>
    Public Function IsSuper(ByVal CodePath As String) As Boolean
        IsSuper = AlchemyBase.AlchemyFieldIsSuper(CodePath)
    End Function

    ''' <summary>
    ''' Returns True if a table is in the branch system and thus
    ''' is not available to the current table. If the current table is 
    ''' a "Item" transactions and no account. Customer and staff codes 
    ''' will returns True. Branch tables are linked via a super group.
    ''' </summary>
    Public Function IsConsoldationPossible(ByVal CodePath As String) As Boolean
        Return AlchemyBase.AlchemyProductIsConsoldationPossible(CodePath)
    End Function

    ''' <summary>
    '''Returns Whether Code Path is Preceded by "_" to indicate it is a table modifier.
    '''Table Modifier are not actually in the table of reference. 
    '''They generally are a waiting filter that is totally independant of the main table
    '''of reference. 
    '''For example if you select transaction code with a date in transaction header 
    '''and filter by transaction date versus any date in year 2000; Agora automatically
    '''adds a table modifier, "_Date". "_" then followed by the data within the table of
    '''reference to the front of the codepath. 
    ''' </summary>
    Public Function IsTableModifier(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldTableModifierIs(CodePath)
    End Function

    ''' <summary>
    ''' Hierarchy code paths are used to account structures. For example you can give
    ''' each account a hierarchy as follows <Account "SalesToCustomer"<Branch "GlobalTrade"
    ''' And so forth. Selecting a Hierarchy fields will allow the user to select all accounts
    ''' within all hierarchy groups and filter them appropriatly.
    ''' </summary>
    Public Function IsHierarchy(ByRef CodePath As String,
                              Optional ByRef AgoraHierarchiesOnly As Boolean = False,
                              Optional ByRef QuickCheck As Boolean = False) As Boolean

        Return AlchemyBase.AlchemyFieldIsHierarchy(CodePath, _
                                                  AgoraHierarchiesOnly, _
                                                   QuickCheck)
    End Function
    Public Function IsHierarchyPossible(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsHierarchyPossible(CodePath)
    End Function

    ''' <summary>
    ''' Many codepaths can be joined to the table of reference at multiple levels. A good
    ''' example is a agora table such as executive code. An executive code can take more
    ''' then one role. An executive can be an administrative officer, sales team member or 
    ''' responsible for the manufacturing reporting. 
    ''' A select fields will ask you if you want to allow duplicates. If you select YES then you will 
    ''' be able to get values for all roles of executive, this also means that you would 
    ''' get multiple lines per record if there are multiply values of executive within
    ''' the same table.
    ''' 
    ''' This option will return True if the filed can have onlt one related key value.
    ''' 
    ''' row bookings is one.
    ''' 
    ''' </summary>
    ''' <remarks>Used by:
    ''' <list>
    ''' <code>    Agora Ai to manage joins</code>
    ''' <code>    Agora eCommerce to optimize sql</code>
    ''' </list></remarks>
    Public Function IsFilterOnceOnly(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsFilterOnceOnly(CodePath)
    End Function

    ''' <summary>
    ''' Code paths can be generic. Generic variables represent a group of fields with the
    ''' numeric part of its field code inplaces with a #. 
    ''' For example all standard agora code being with UE_. The code path tor all user 
    ''' field 1's = "UE_001." and field 999 = "UE_999." 
    ''' 
    ''' The generic variable looks like "UE_###." as its useful for section.
    ''' 
    ''' This routine works but is slightly assymetrical with its cousin."GenarateNumberFromHashCode"
    ''' </summary>
    ''' <remarks>Used by Agora User Interface to strip out multiple fields</remarks>
    Public Function IsPlaceHolder(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsPlaceHolder(CodePath)
    End Function

    ''' <summary>
    ''' The route for selecting agora field external codes from a user defined field lookup
    ''' 
    ''' Joins can be ccreated based on user defined lookup tables. 
    ''' A good example of this is ISO currency codes. The data the user defined can point
    ''' to the ISO data for all company's.
    ''' </summary>
    ''' <remarks>Set and used in Agora Ai</remarks>
    Public Function IsJoinLookup(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsJoinLookup(CodePath)
    End Function

    ''' <summary>
    ''' Agora has a very unique way of working with table modifiers
    ''' When a field is added to the select field list the user is asked if they would
    ''' like to apply a waiting filter. This waiting filter is applied and placed in the
    ''' table modifier area. 
    ''' All table modifier are preceeded by a "_". 
    ''' 
    ''' Lets say you were going to look at transactions after the year 2000. You will create a
    ''' field for the transation code and it will automatically ask you for a filter period
    ''' for Date. Next the date will be applied as a filter on the Transaction field and 
    ''' copied over to the table modifier. These selections are hidden and you proceed
    ''' to select other fields and filter.
    ''' 
    ''' All the filters in the chain have a table modifier waiting. The table modifier
    ''' maybe referenced by several filters however it is only applied once.
    ''' 
    ''' This routine returns a table modifier code and date etc to filtered by.
    ''' It is important to note that a table modifier can be mannually selected
    ''' and filtered at the start of the selection process. This table modifier will 
    ''' still be hidden...
    ''' </summary>
    ''' <param name="CodePath">Code path leading to table to be joined to the parent.</param>
    ''' <param name="TableModCodePath">The date returned on the table </param>
    Public Function IsTableModifierRequired(ByRef CodePath As String, ByRef TableModCodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldTableModifierRequired(CodePath, TableModCodePath)
    End Function

    ''' <summary>
    ''' Returns whether the code path represents a calculated field. 
    ''' Calculated fields can be of any data type. 
    ''' Calculated fields like fields are properties of tables.
    ''' Calculated fields are always prefixed by >Cal. 
    ''' For example the calculated code for day format transaction date would be.
    '''       >Cal_DateYMDDisplay.Transaction.Date
    ''' R/O we kontrole hierdie key reference as wetiggies as
    ''' 
    ''' "TransactionDate.Day"
    ''' We created a new calculated code path ">Cal_DateYMDDisplay.Transaction.Date" that 
    ''' points to the same transaction date field but as a date string notation
    ''' </summary>
    Public Function IsCalculated(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsCalculated(CodePath)
    End Function

    ''' <summary>
    ''' Returns True if the data fiel is the lookup driver field. 
    ''' True is returned of the value is the data value or an official locally entered
    ''' code value.
    ''' This type of datafield is used to stratagically extract values for lookups.
    ''' </summary>
    ''' <remarks>This type of look up is used when the engine if family! 
    ''' For lookups it is very common that you will select the raw data code as a select 
    ''' field but the fammilys description. The use will filter by the codes in the family
    ''' but the engine will do queries based on the imported data.
    ''' </remarks>
    Public Function IsLookupDriver(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIsLookupDriver(CodePath)
    End Function

    ''' <summary>
    ''' Returns the primary description for a calculated field. 
    ''' Every calculated field has a description. 
    ''' </summary>
    ''' <remarks>Calls csAlchemy 
    ''' AlchemyFieldCalGetDescription(CodePath as string)</remarks>
    Public Function CalculatedGetDescription(ByRef CodePath As String) As String
        Return AlchemyBase.AlchemyFieldCalGetDescription(CodePath)
    End Function

    ''' <summary>
    ''' Returns the primary formula for a calculated code. NOT USED I BLIEVE>>
    ''' </summary>
    ''' <remarks>Calls csAlchemy AlchemyFieldCalGetFormula(CodePath as string)</remarks>
    Public Function CalculatedGetFormula(ByRef CodePath As String) As String
        Return AlchemyBase.AlchemyFieldCalGetFormula(CodePath)
    End Function

    ''' <summary>
    ''' Returns the data type of the return value from the calculated code.
    ''' </summary>
    ''' <remarks>Calls FieldCalGetFormat</remarks>
    Public Function CalculatedGetFormat(ByVal CodePath As String) As LS_ALCHEMY_FIELD_VARTYPE
        Return AlchemyBase.AlchemyFieldCalGetFormat(CodePath)
    End Function

    ''' <summary>
    ''' Calculated fields that are mathematical in nature are able to be selected and 
    ''' filtered for a low or high value. Most agora user interface allow users to filter
    ''' the calculated field to be within a value range. Records (aboutinformation) not fitting
    ''' the filter(s) are filtered out.
    ''' 
    ''' Some string type calculated fields cannot be used for
    ''' filtering. This routine retruns False if a calculated fields cannot 
    ''' be filtered on.
    ''' </summary>
    ''' <remarks>Calls csAlchemy FieldCalGetAllowFilter(CodePath as string)</remarks>
    Public Function CalculatedAllowFilter(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldCalGetAllowFilter(CodePath)
    End Function

    ''' <summary>
    ''' Creates a Code Path from a Formula for those calculated fields that have yet to 
    ''' be added to the user defined calculation tables and therefor yet to have a code path. 
    ''' </summary>
    ''' <param name="Description">Title for the formula</param>
    ''' <param name="Formula">Formula for the calculated field. Formatting is the same 
    ''' throughout the Alchemy Suite.</param>
    ''' <param name="DataVarType">Eata type of calculated field</param>
    ''' <param name="AllowFiltering">Create a standard calculated code path is the same code path
    ''' but with the >Cal indicator replaced with >Cale if AllowFilter is set to FALSE. 
    ''' Defaults to True => Allow filtering.</param>
    Public Function CalculatedCreateCodePath(ByRef Description As String, ByRef Formula As String, ByRef DataVarType As LS_ALCHEMY_FIELD_VARTYPE, Optional ByRef AllowFiltering As Boolean = True) As String
        Return AlchemyBase.AlchemyFieldCalCreateFormula(Description, Formula, DataVarType, AllowFiltering)
    End Function

    Public Function CalculatedWindow(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldCalWindow(CodePath)
    End Function

    ''' <summary>
    ''' Returns whether the field is mandatory or not. 
    ''' Really stupid to have a master "key" reference field thats going nowwhere.
    ''' </summary>
    ''' <remarks>Calls csAlchemy AlchemyFieldManditory(CodePath as string, SubTablesAsWellPlease as lonf) as boolean</remarks>
    Public Function Manditory(ByRef CodePath As String, ByRef SubTablesAsWellPlease As Boolean) As Boolean

        Return AlchemyBase.AlchemyFieldManditory(CodePath, SubTablesAsWellPlease)

    End Function

    ''' <summary>
    ''' Mandatory fields must have atleast one filter applied on the data field in one offthe
    ''' lines of one chain of join lines. 
    ''' </summary>
    ''' <remarks>Calls csAlchmey AlchemyFieldManditoryFilterStart</remarks>
    Public Sub ManditoryFilterStart(Optional ByRef SuperFieldsPlease As Boolean = False)

        AlchemyBase.AlchemyFieldManditoryFilterStart(SuperFieldsPlease)

    End Sub

    ''' <remarks>Calls csAlchemy AlchemyFieldManditoryFilterGet(CodePath as string) as boolean</remarks>
    Public Function ManditoryFilterGet(ByRef CodePath As String) As Boolean

        Return AlchemyBase.AlchemyFieldManditoryFilterGet(CodePath)

    End Function

    ''' <summary>
    ''' Lookup tables are groups of code available to a field.
    ''' 
    ''' Raw data lookups can be either strings or numeric data.
    ''' 
    ''' Strings coded with local code have two descriptions one in agora local language and
    ''' English. This route returns True if a lookup is set.
    ''' 
    ''' Check function CodeLookUpType to understand if its a native string or numeric lookup 
    ''' and or name of the lookup table and attendnate variables. 
    ''' Value type 400 has lookup of same name in related table.
    ''' Value type 100's are numeric lokup 
    ''' Value type 200's and above are String lookup.
    ''' no lookup = 0 for strings type 200
    ''' </summary>
    ''' <remarks>Calls csAlchemy AlchemyFieldIHasLookup(CodePath As String) As Boolean</remarks>
    Public Function HasLookup(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldIHasLookup(CodePath)
    End Function
    ''' <summary>
    ''' Numeric data lookups are data field values codes represented by both numbers and in 
    ''' the lookup table string values. These datavalues are positive whole integers.
    ''' 
    ''' The lookup value can be converted to its description with a simple sql join query
    ''' 
    ''' select * from [table_A], [table_code] T2 where [table_A].[datavalue] = T2.[codevalue]
    ''' </summary>
    ''' <remarks>Calls csAlchemy AlchemyFieldHasFixedLookup(CodePath As String) As Boolean</remarks>
    Public Function HasLookupFixed(ByRef CodePath As String) As Boolean
        Return AlchemyBase.AlchemyFieldHasFixedLookup(CodePath)
    End Function

    Public Function HasLookupExtractMode(ByRef CodePath As String) As LS_ALCHEMY_EXTRACT_MODE
        'return none if no lookup available
        Dim TabCodeForeign As Int16
        Dim DataNo As Int16
        ' Returns IS_NONE when the code path cannot be resolved, when the field has no lookup
        ' code, or when its SQLType is not one of the three join types handled below. A field can
        ' therefore have a lookup and still report IS_NONE.
        HasLookupExtractMode = LS_ALCHEMY_EXTRACT_MODE.IS_NONE

        If AlchemyBase.AlchemyNo(CodePath, TabCodeForeign, DataNo, 0, "oAlchemySystem.HasLookupExtractMode") Then Exit Function
        With curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(TabCodeForeign).Item(DataNo)
            If .Lookup = "" Then Exit Function

            ' Each handled SQLType maps to exactly one extract mode. A new join type needs its own
            ' Case here, or it reports IS_NONE.
            Select Case .SQLType
                Case LS_ALCHEMY_SQL_TYPE.IS_LOOKUPTEXTCODE_JOIN
                    'alphanumeric lookup with local codes and english semi codes 
                    HasLookupExtractMode = LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_CODE
                Case LS_ALCHEMY_SQL_TYPE.IS_LOOKUPTEXTESC_JOIN
                    'alphanumeric level 2 lookup
                    HasLookupExtractMode = LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_DESC
                Case LS_ALCHEMY_SQL_TYPE.IS_LOOKUPTEXTUTJOIN
                    'numeric lookup
                    HasLookupExtractMode = LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_SHORT_DESC
            End Select
        End With
    End Function

    ''' <summary>
    ''' These four members take a front end code path key rather than a plain code path, and hand it
    ''' to AlchemyBase as given.
    ''' </summary>
    Public Function CodePathGetExtractType(ByRef FrontEndCodePathKey As String) As LS_ALCHEMY_EXTRACT_MODE
        CodePathGetExtractType = AlchemyBase.AlchemyBaseKeyGetExtractType(FrontEndCodePathKey)
    End Function
    Public Function CodePathGetBaseKey(ByRef FrontEndCodePathKey As String) As String
        CodePathGetBaseKey = AlchemyBase.AlchemyBaseKeyGet(FrontEndCodePathKey)
    End Function

    Public Function CodePathGetIndex(ByRef FrontEndCodePathKey As String) As Int16
        CodePathGetIndex = AlchemyBase.AlchemyBaseKeyGetIndex(FrontEndCodePathKey)
    End Function

    Public Function CodePathGetNo(ByRef FrontEndCodePathKey As String) As Int16
        CodePathGetNo = AlchemyBase.AlchemyFieldCodePathNo(FrontEndCodePathKey)
    End Function

    ''' <summary>
    ''' Returns a dataconteiner of DTOLookup listing the values
    ''' </summary>
    Public Function LookupWindow(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef AdditionCode As String) As csDtoLookup
        Return AlchemyBase.AlchemyFieldLookupWindow(CodePath, ValueFrom, ValueTo, AdditionCode)
    End Function

    ''' <summary>
    '''     Returns the Lookup Code associated with the Field/Data Point.
    '''     If the return value "" is returned there is no related lookup code.
    ''' </summary>
    ''' <param name="CodePath">
    '''     Required. A valid Field or Data Point
    ''' </param>
    Public Function LookupCode(ByRef CodePath As String) As String
        Return AlchemyBase.AlchemyLookupCode(CodePath)
    End Function

    ''' <summary>
    '''     Returns the Category of the related lookup code of a coded field.
    ''' </summary>
    ''' <param name="CodePath">
    '''     Required. A valid Field or Data Point
    ''' </param>
    ''' <remarks>
    '''     Calls csAlchemy.AlchemyLookupCategory
    ''' </remarks>
    Public Function LookupCategory(ByRef CodePath As String) As LS_ALCHEMY_LOOKUP
        Dim LookupCode As String
        LookupCode = AlchemyBase.AlchemyLookupCode(CodePath)

        ' An empty lookup code returns IS_NONE without calling AlchemyLookupCategory.
        If LookupCode = "" Then
            LookupCategory = LS_ALCHEMY_LOOKUP.IS_NONE
        Else
            Return AlchemyBase.AlchemyLookupCategory(LookupCode, 0, "oAlchemyField.LookupCategory")
        End If
    End Function

    ''' <summary>
    ''' Returns True if the selected code can be a single code "radio button" 
    ''' selection allowed ALL,(#) codes, 0 code selected, a - code or a + code.
    ''' Calls csAlchemy.AlchemyLookupAllowsALL()
    ''' </summary>
    Public Function LookupAllowsALL(ByRef CodePath As String, ByVal SingleMode As Boolean) As Boolean
        Dim Code As String
        Code = AlchemyBase.AlchemyLookupCode(CodePath)
        ' A field without a lookup code always allows ALL, whatever SingleMode is.
        If Code = "" Then
            LookupAllowsALL = True
        Else
            Return AlchemyBase.AlchemyLookupAllowsALL(Code, SingleMode)
        End If
    End Function

    ''' <summary>
    '''     Returns the description for a lookup value for a default language.
    ''' </summary>
    ''' <param name="CodePath">Required. Valid coded field.</param>
    ''' <remarks>Calls csAlchemy.AlchemyLookupDescription()</remarks>
    Public Function LookupDescription(ByRef CodePath As String)
        ' Declared without a return type, so it returns Object. A field with no lookup code gets
        ' an empty string, and AlchemyLookupDescription is not called.
        Dim LookupCode As String
        LookupCode = AlchemyBase.AlchemyLookupCode(CodePath)
        If LookupCode = "" Then
            LookupDescription = ""
        Else
            Return AlchemyBase.AlchemyLookupDescription(LookupCode, "oAlchemyField.LookupDescription")
        End If
    End Function

End Class

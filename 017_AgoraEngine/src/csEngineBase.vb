' Stores and queries per-node attribute values in the lasAG_HTREEATTRVALUE table and builds a file
' check-out and check-in scheme on top of them, alongside many engine-wide cache fields and
' constants. Every value query goes through GetTreeAttrValues. It first makes sure the two
' check-out attribute definitions exist, then reads rows through the shared _FileAttrDr reader
' into a 1-based growable structure. The single-node, multi-node and filtered finders only build
' SQL text for it; the filtered finder first sorts its filters by AttrID with
' TreeAttrFiltersQuickSort so that equal AttrIDs sit together. Check-out state is two attribute
' values per node, a user code and a timestamp, whose attribute ids TreeAttrAddMasterItems caches
' in mFileAttrCheckoutUser and mFileAttrCheckoutDateTime.
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals
#Region "Read me first"
    ' role :-
    '   Manage entire blob
    '   See csEngineAttributeRoutines notebook for detailed description of how attributes work

#End Region
#Region "Constants"
#Region "File System Object Functions Constants"
#End Region
#End Region
#Region "Retrieve Blob Role"

#End Region
#Region "Update and Create Blob Role"

#End Region
#Region "File Find Attribute Helpers"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' role :-
    '   Speed constants and routines

    Private Sub TreeAttrFiltersQuickSort(ByRef List As LS_FILE_ATTRIBUTE_FILTER_STRUCT, ByVal min As Integer, ByVal Max As Integer)
        ' Sorts List.Item(min..Max) in place by ascending AttrID using quicksort with a random
        ' pivot. The pivot is lifted out, leaving a hole at min that the Hi and Lo scans fill in
        ' turn, and the pivot drops into the last hole before both sides recurse. Items whose
        ' AttrID equals the pivot's end up to its right, and the order among equal AttrIDs is not
        ' kept. Callers pass 1-based bounds such as (1, Count).
        Dim Hi As Integer
        Dim i As Integer
        Dim Lo As Integer
        Dim MedValue As LS_FILE_ATTRIBUTE_FILTER_ITEM_STRUCT

        ' Ranges of zero or one item are already sorted. This also ends the recursion and handles
        ' a Count of 0 from TreeAttrValuesFindFiltered (min 1, Max 0).
        If Max <= min Then Exit Sub

        ' Rnd() is in [0,1), so i lands in min..Max: for min 1 and Max 4 the product lies in [1,5)
        ' and Int gives 1 to 4. A random pivot keeps already sorted input from hitting the worst
        ' case.
        i = Int((Max - min + 1) * Rnd() + min)
        MedValue = List.Item(i)
        ' Copies item(min) into the pivot's old slot so that slot min becomes the first hole.
        List.Item(i) = List.Item(min)

        Lo = min
        Hi = Max
        Do
            ' Scans down past items not smaller than the pivot, since they already sit on the
            ' right side.
            Do While List.Item(Hi).AttrID >= MedValue.AttrID
                Hi = Hi - 1
                If Hi <= Lo Then Exit Do
            Loop
            ' The scans have met, so Lo is the hole where the pivot belongs.
            If Hi <= Lo Then
                List.Item(Lo) = MedValue
                Exit Do
            End If

            ' A smaller item found at Hi fills the hole at Lo, which makes Hi the hole.
            List.Item(Lo) = List.Item(Hi)

            Lo = Lo + 1
            ' Scans up past items smaller than the pivot, which already sit on the left side.
            Do While List.Item(Lo).AttrID < MedValue.AttrID
                Lo = Lo + 1
                If Lo >= Hi Then Exit Do
            Loop
            ' Setting Lo to Hi makes the recursion below split around the pivot's final slot.
            If Lo >= Hi Then
                Lo = Hi
                List.Item(Hi) = MedValue
                Exit Do
            End If

            ' A larger-or-equal item found at Lo fills the hole at Hi. Lo becomes the hole again
            ' and the outer loop resumes the downward scan.
            List.Item(Hi) = List.Item(Lo)
        Loop

        ' The pivot at Lo is in its final place, so only the two sides around it recurse.
        TreeAttrFiltersQuickSort(List, min, Lo - 1)
        TreeAttrFiltersQuickSort(List, Lo + 1, Max)
    End Sub

#End Region
#Region "Blob Attribute I/O Tables"
#End Region
#Region "TreeAttrValueMaintenance"

    ''' <summary>
    ''' Runs pSql and copies each row into a 1-based result holding Item(1) to Item(Count), with Max
    ''' as the current array upper bound. A column is read only if the query returned it, so both
    ''' SELECT * and narrower selects work. A query with no rows, or any error, gives an empty
    ''' structure with Count 0; errors are also reported through SystemWarning together with the SQL
    ''' text.
    ''' </summary>
    Private Function GetTreeAttrValues(ByRef pSql As String) As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim ColumnList As String
        Dim EmptyResult As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT

        ColumnList = ""

        ' Makes sure the check-out attribute definitions exist and their ids are cached before any
        ' value query; the call does real work only the first time.
        TreeAttrAddMasterItems()

        ' _FileAttrDr is a shared field, so any reader left open by an earlier call is closed
        ' before a new one is opened into it.
        sql_IDataReaderClose(_FileAttrDr)
        ConnectOpenIDataReaderPrimary(_FileAttrDr, pSql)

        If Not _FileAttrDr.Read() Then
            GetTreeAttrValues = EmptyResult
        Else
            ' Builds a delimited upper-case name list such as ";NODEID;;ATTRID;;NUMBERVALUE;". The
            ' semicolons on both sides make InStr match whole names only.
            For i = 0 To _FileAttrDr.FieldCount - 1
                ColumnList = ColumnList & ";" & UCase(_FileAttrDr.GetName(i)) & ";"
            Next
            ' Uses Do...Loop While because the Read above has already moved onto the first row.
            Do
                GetTreeAttrValues.Count = GetTreeAttrValues.Count + 1
                ' Grows the array two slots at a time. On the first row Count 1 exceeds Max 0, so
                ' Max becomes 2 and Item(0..2) is allocated; row 3 raises Max to 4. Slot 0 is
                ' never filled.
                If GetTreeAttrValues.Count > GetTreeAttrValues.Max Then
                    GetTreeAttrValues.Max = GetTreeAttrValues.Max + 2
                    ReDim Preserve GetTreeAttrValues.Item(GetTreeAttrValues.Max)
                End If
                ' Upper-casing the literal matches the upper-cased column names, so the test
                ' ignores case.
                If InStr(ColumnList, UCase(";NodeID;")) <> 0 Then
                    GetTreeAttrValues.Item(GetTreeAttrValues.Count).NodeID = CInt(_FileAttrDr("NodeID"))
                End If
                If InStr(ColumnList, UCase(";AttrID;")) <> 0 Then
                    GetTreeAttrValues.Item(GetTreeAttrValues.Count).AttrID = CInt(_FileAttrDr("AttrID"))
                End If
                ' The three value columns are checked in order and each non-null one overwrites
                ' Value. When a row has more than one filled, DateValue wins over StringValue,
                ' which wins over NumberValue. A row with all three null leaves Value unset.
                If InStr(ColumnList, UCase(";NumberValue;")) <> 0 Then
                    If Not IsDBNull(_FileAttrDr("NumberValue")) Then
                        GetTreeAttrValues.Item(GetTreeAttrValues.Count).Value = _FileAttrDr("NumberValue")
                    End If
                End If
                If InStr(ColumnList, UCase(";StringValue;")) <> 0 Then
                    If Not IsDBNull(_FileAttrDr("StringValue")) Then
                        GetTreeAttrValues.Item(GetTreeAttrValues.Count).Value = _FileAttrDr("StringValue")
                    End If
                End If
                If InStr(ColumnList, UCase(";DateValue;")) <> 0 Then
                    If Not IsDBNull(_FileAttrDr("DateValue")) Then
                        GetTreeAttrValues.Item(GetTreeAttrValues.Count).Value = _FileAttrDr("DateValue")
                    End If
                End If
            Loop While _FileAttrDr.Read()
        End If

        ' Errors while closing are ignored so the rows already read are still returned; the field
        ' is cleared for the next call.
        On Error Resume Next
        sql_IDataReaderClose(_FileAttrDr)
        _FileAttrDr = Nothing
        Exit Function

ErrorHandler:
        sql_IDataReaderClose(_FileAttrDr)
        SystemWarning("GetTreeAttrValues", "Error " & Err.Number & " " & Err.Description & vbLf & "SQL=" & pSql)
        ' Replaces any rows read before the failure with the empty structure.
        GetTreeAttrValues = EmptyResult
    End Function

    ''' <summary>
    ''' Returns all attribute values for a set of nodes, ordered by NodeID. It returns only one
    ''' attribute's values when AttrID is non-zero or Code names an attribute. pNodes is read from
    ''' index 1 up to its upper bound, so index 0 is skipped.
    ''' </summary>
    Public Function TreeAttrValuesFindForNodes(ByRef Category As Integer, ByRef pNodes() As Integer, Optional ByRef AttrID As Integer = 0, Optional ByRef Code As String = "") As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Dim i As Short
        Dim Attrs As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Dim NodeList As String
        Dim sSql As String = ""

        NodeList = ""
        ' An upper bound of 0 means there are no nodes from index 1 on, so the function returns
        ' Nothing without running a query.
        If UBound(pNodes, 1) = 0 Then
            Return Nothing
        End If

        ' Joins the ids with commas and no trailing comma; for example, pNodes(1..3) = 5, 8, 12
        ' gives "5,8,12".
        For i = 1 To UBound(pNodes, 1)
            NodeList &= CStr(pNodes(i))
            If i <> UBound(pNodes, 1) Then
                NodeList &= ","
            End If
        Next

        ' A non-empty Code is turned into an AttrID through TreeAttrFind in Category, taking the
        ' first match. Because AttrID is ByRef, the caller's variable is overwritten as well.
        If Not IsNothing(Code) And Not (Code = "") Then
            Attrs = TreeAttrFind(Category, 0, Code)
            AttrID = Attrs.Item(1).AttrID
        End If

        ' An AttrID of 0 selects every attribute of the listed nodes.
        If IsNothing(AttrID) Or AttrID = 0 Then
            sSql = "SELECT * from lasAG_HTREEATTRVALUE WHERE NodeID In ( " & NodeList & ")"
        Else
            sSql = "SELECT * from lasAG_HTREEATTRVALUE WHERE NodeID In ( " & NodeList & ") AND AttrID = " & CStr(AttrID)
        End If
        sSql &= " ORDER BY NodeID "

        Return GetTreeAttrValues(sSql)
    End Function

    ''' <summary>
    ''' Builds one WHERE clause from all the filter items. Items that share an AttrID are joined
    ''' with OR inside one parenthesised group, and the groups are joined with AND. Each item
    ''' becomes "AttrID = n AND &lt;typed column&gt; &lt;operator&gt; &lt;value&gt;". Because AND
    ''' binds tighter than OR, each item's AttrID test stays paired with its own value test.
    ''' </summary>
    Public Function TreeAttrValuesFindFiltered(ByRef pAttributeFilter As LS_FILE_ATTRIBUTE_FILTER_STRUCT) As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Dim i As Integer
        Dim Operand As String
        Dim sSql As String = ""
        Dim sWhere As String = ""

        Operand = ""
        sSql = "SELECT * from lasAG_HTREEATTRVALUE"

        ' Sorting puts equal AttrIDs next to each other, so the grouping below only needs to
        ' compare each item with the one before it. The sort changes the order of the caller's
        ' structure, since it is passed ByRef.
        TreeAttrFiltersQuickSort(pAttributeFilter, 1, pAttributeFilter.Count)

        sWhere = ""
        ' With Count 0 the loop never runs, so the query returns every row of the table.
        For i = 1 To pAttributeFilter.Count
            ' For example, sorted items (3, number > 2), (7, string = 'A') and (7, string = 'B')
            ' give roughly WHERE ( AttrID = 3 AND NumberValue > 2) AND (AttrID = 7 AND StringValue
            ' = 'A' OR AttrID = 7 AND StringValue = 'B' ).
            If i = 1 Then
                sWhere = " WHERE ( "
            ElseIf pAttributeFilter.Item(i).AttrID = pAttributeFilter.Item(i - 1).AttrID Then
                sWhere &= " OR "
            Else
                sWhere &= ") AND ("
            End If
            sWhere &= "AttrID = " & CStr(pAttributeFilter.Item(i).AttrID)

            Select Case pAttributeFilter.Item(i).Conditional
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.EqualTo
                    Operand = " = "
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.GreaterThan
                    Operand = " > "
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.GreaterThanEqualTo
                    Operand = " >= "
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.LessThan
                    Operand = " < "
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.LessThanEqualTo
                    Operand = " <= "
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.NotEqualTo
                    Operand = " <> "
                Case LS_FILE_ATTRIBUTE_FILTER_CONDITION.LikeValue
                    Operand = " LIKE "
            End Select

            ' The item's type picks the column and the formatting. Strings go through Scp and are
            ' quoted, and dates are formatted by sql_DatePrimary. Numbers use the invariant
            ' culture with the "R" round-trip format, so 2.5 is written as "2.5" even under a
            ' comma-decimal locale.
            Select Case pAttributeFilter.Item(i).AttributeType
                Case LS_FILE_ATTRIBUTE_TYPE.AttrString
                    sWhere = sWhere & " AND StringValue " & Operand & " '" & Scp(pAttributeFilter.Item(i).Value) & "' "
                Case LS_FILE_ATTRIBUTE_TYPE.AttrNumber
                    sWhere = sWhere & " AND NumberValue " & Operand & CDbl(pAttributeFilter.Item(i).Value).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                Case LS_FILE_ATTRIBUTE_TYPE.AttrDate
                    sWhere = sWhere & " AND DateValue " & Operand & sql_DatePrimary(CDate(pAttributeFilter.Item(i).Value))
            End Select

            ' Closes the final group; each earlier group is closed by the ") AND (" separator.
            If i = pAttributeFilter.Count Then
                sWhere &= ")"
            End If
        Next

        sSql &= sWhere
        sSql &= " ORDER BY NodeID, AttrID "

        Return GetTreeAttrValues(sSql)
    End Function

    ''' <summary>
    ''' Single-node form of TreeAttrValuesFindForNodes, following the same Code and AttrID rules but
    ''' with no ORDER BY. An error raised here, such as one from the code lookup, is reported
    ''' through SystemWarning, and the function then returns the structure's default with Count 0.
    ''' </summary>
    Public Function TreeAttrValuesFindForNode(ByRef Category As Integer, ByRef NodeID As Integer, Optional ByRef AttrID As Integer = 0, Optional ByRef Code As String = "") As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        On Error GoTo ErrorHandler
        Dim Attrs As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Dim sSql As String

        If Not IsNothing(Code) And Not (Code = "") Then
            Attrs = TreeAttrFind(Category, 0, Code)
            AttrID = Attrs.Item(1).AttrID
        End If

        If IsNothing(AttrID) Or AttrID = 0 Then
            sSql = "SELECT * from lasAG_HTREEATTRVALUE WHERE NodeID = " & CStr(NodeID)
        Else
            sSql = "SELECT * from lasAG_HTREEATTRVALUE WHERE NodeID = " & CStr(NodeID) & " AND AttrID = " & CStr(AttrID)
        End If

        Return GetTreeAttrValues(sSql)

ErrorHandler:
        SystemWarning("TreeAttrValuesFindForNode", "Error " & Err.Number & " " & Err.Description & vbLf & "SQL=" & sSql)
    End Function

    ''' <summary>
    ''' Deletes a node's value for one attribute, or all of its values when AttrID is 0. Returns 0
    ''' when the command runs without error and -1 after an error, which is also reported through
    ''' SystemWarning.
    ''' </summary>
    Public Function TreeAttrValueDelete(ByRef NodeID As Integer, Optional ByRef AttrID As Integer = 0) As Integer
        On Error GoTo ErrorHandler
        Dim sSql As String

        If IsNothing(AttrID) Or AttrID = 0 Then
            sSql = "DELETE FROM lasAG_HTREEATTRVALUE WHERE NodeID = " & CStr(NodeID)
        Else
            sSql = "DELETE FROM lasAG_HTREEATTRVALUE WHERE NodeID = " & CStr(NodeID) & " AND AttrID = " & CStr(AttrID)
        End If

        ConnectExecuteIDbCommandPrimary(sSql, True)
        Exit Function

ErrorHandler:
        TreeAttrValueDelete = -1
        SystemWarning("TreeAttrDelete", "Error " & Err.Number & " " & Err.Description & vbLf & "SQL=" & sSql)
    End Function

#End Region
#Region "TreeAttrValueCheckOut"

    ''' <summary>
    ''' Checks out a node by storing two attribute values: the current user's code and the check-out
    ''' time. The empty code makes the lookup use the cached user attribute id, so Category plays no
    ''' part in the query. Only the first returned row is compared with the user's code.
    ''' </summary>
    Public Function TreeAttrCheckOutFile(ByRef Category As Integer, ByRef NodeID As Integer) As LS_FILE_CHECKOUT
        Dim Values As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Dim Result As LS_FILE_CHECKOUT

        Values = TreeAttrValuesFindForNode(Category, NodeID, mFileAttrCheckoutUser.AttrID, "")
        ' No stored user value means the node is free, so both values are inserted, each under its
        ' own attribute's category. A node the current user already holds is reported as such and
        ' nothing is written.
        If Values.Count = 0 Then
            TreeAttrValueInsert(mFileAttrCheckoutUser.Category, NodeID, mFileAttrCheckoutUser.AttrID, CurUser.Code)
            TreeAttrValueInsert(mFileAttrCheckoutDateTime.Category, NodeID, mFileAttrCheckoutDateTime.AttrID, Now)
            Result = LS_FILE_CHECKOUT.Success
        ElseIf CurUser.Code = Values.Item(1).Value Then
            Result = LS_FILE_CHECKOUT.CheckOutByCurrentUser
        Else
            Result = LS_FILE_CHECKOUT.CheckOutByAnotherUser
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Releases a check-out only when the stored user code matches the current user, and then
    ''' removes both the user and the time values. Otherwise nothing is deleted and the result gives
    ''' the reason.
    ''' </summary>
    Public Function TreeAttrCheckInFile(ByRef Category As Integer, ByRef NodeID As Integer) As LS_FILE_CHECKOUT
        Dim Values As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Dim Result As LS_FILE_CHECKOUT

        Values = TreeAttrValuesFindForNode(Category, NodeID, mFileAttrCheckoutUser.AttrID, "")
        If Values.Count = 0 Then
            Result = LS_FILE_CHECKOUT.FileNotCheckOut
        ElseIf CurUser.Code = Values.Item(1).Value Then
            TreeAttrValueDelete(NodeID, mFileAttrCheckoutUser.AttrID)
            TreeAttrValueDelete(NodeID, mFileAttrCheckoutDateTime.AttrID)
            Result = LS_FILE_CHECKOUT.Success
        Else
            Result = LS_FILE_CHECKOUT.CheckOutByAnotherUser
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Read-only form of the same test: reports whether the node is free, held by the current user
    ''' or held by someone else.
    ''' </summary>
    Public Function TreeAttrCheckStatus(ByRef Category As Integer, ByRef NodeID As Integer) As LS_FILE_CHECKOUT
        Dim Values As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Dim Result As LS_FILE_CHECKOUT

        Values = TreeAttrValuesFindForNode(Category, NodeID, mFileAttrCheckoutUser.AttrID, "")
        If Values.Count = 0 Then
            Result = LS_FILE_CHECKOUT.FileNotCheckOut
        ElseIf CurUser.Code = Values.Item(1).Value Then
            Result = LS_FILE_CHECKOUT.CheckOutByCurrentUser
        Else
            Result = LS_FILE_CHECKOUT.CheckOutByAnotherUser
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Builds on TreeAttrCheckStatus and removes both check-out values only when the current user
    ''' holds the node. Any other status is passed back unchanged, so a free node returns
    ''' FileNotCheckOut.
    ''' </summary>
    Public Function TreeAttrUndoCheckOut(ByRef Category As Integer, ByRef NodeID As Integer) As LS_FILE_CHECKOUT
        Dim Status As LS_FILE_CHECKOUT = TreeAttrCheckStatus(Category, NodeID)
        Dim Result As LS_FILE_CHECKOUT

        If Status = LS_FILE_CHECKOUT.CheckOutByCurrentUser Then
            TreeAttrValueDelete(NodeID, mFileAttrCheckoutUser.AttrID)
            TreeAttrValueDelete(NodeID, mFileAttrCheckoutDateTime.AttrID)
            Result = LS_FILE_CHECKOUT.Success
        Else
            Result = Status
        End If
        Return Result
    End Function

#End Region
#Region "TreeAttrFile Maintenance" 'see csEngineAttributeRoutines notebook for details

#End Region
#Region "TreeAttr Get routines"

#End Region
#Region "General Blob Routines"
    ''' <summary>
    ''' Reader shared by every GetTreeAttrValues call; it is closed before each query and set to
    ''' Nothing afterwards.
    ''' </summary>
    Private _FileAttrDr As System.Data.IDataReader

    Const LS_FILE_ATTRIB_TABLENAME As String = "lasAG_HTREEATTR"
    Const LS_FILE_ATTRIB_VALUES_TABLENAME As String = "lasAG_HTREEATTRVALUE"
    ''' <summary>
    ''' Codes that TreeAttrAddMasterItems looks for, and creates if missing, in category 20000 to
    ''' define the two check-out attributes.
    ''' </summary>
    Public Const LS_ATTRIB_CHECKOUT_USER As String = "Checkout User"
    Public Const LS_ATTRIB_CHECKOUT_DATETIME As String = "Checkout Date Time"

    ''' <summary>
    ''' Cached definitions of the two check-out attributes, filled by TreeAttrAddMasterItems. Their
    ''' AttrID and Category are used to select and write each node's check-out values.
    ''' </summary>
    Private mFileAttrCheckoutUser As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCT
    Private mFileAttrCheckoutDateTime As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCT
#Region "SyncClientStart"
    Private _SyncClientStart_AlreadyInHere As Boolean
#End Region
#Region "EngineLoggingIsTurnedOnInRegistry"
    Private _EngineLoggingIsTurnedOnInRegistry_AlreadyDone As Boolean
    Private _EngineLoggingIsTurnedOnInRegistry_LastResult As Boolean
#End Region
#End Region
#Region "Blob Read routines" 'see csEngineBase notebook for details.  Used to read a document
    Private mBlobRset As System.Data.IDataReader
    Private mBlobStream As Object
    Public Const LS_BLOB_TABLENAME As String = "lasAG_BLOB"

    Public Const LS_BLOB_UNZIPPED_FILE As String = "Image.dat"
    Public Const LS_BLOB_ZIPPED_FILE As String = "Image.zip"
    Public Const LS_BLOB_WORK_FILE As String = "Image.$$$"
    Public Const LS_BLOB_FORMAT_ID As Short = 9999 ' previously AGORA_ENGINE_BLOB_FORMAT_ID, just a way of ensuring only blobs recognised by us used, and are same format
    Private _BlobTempDirectoryBaseDir As String = "" ' base session temp work directory for blob

#End Region
#Region "Blob Attribute Helpers"

    ''' <summary>
    ''' Ensures the check-out user attribute (string) and check-out time attribute (date) exist in
    ''' category 20000, then caches both definitions. The Static flag belongs to the instance and is
    ''' set before the work starts, so the body runs at most once even if it fails or is re-entered.
    ''' </summary>
    Public Sub TreeAttrAddMasterItems()
        Static AlreadyDone As Boolean
        If AlreadyDone Then Exit Sub
        AlreadyDone = True

        Dim i As Integer
        Dim Attrs As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Dim FoundDateTime, FoundUser As Boolean

        ' The first pass only finds out which of the two codes are missing, matching Code exactly.
        Attrs = TreeAttrFind(20000, 0, "")
        For i = 1 To Attrs.Count
            If Attrs.Item(i).Code = LS_ATTRIB_CHECKOUT_USER Then
                FoundUser = True
            End If
            If Attrs.Item(i).Code = LS_ATTRIB_CHECKOUT_DATETIME Then
                FoundDateTime = True
            End If
        Next

        ' Missing attributes are created with the code also used as the description, each with the
        ' type its check-out value needs.
        If Not FoundUser Then
            TreeAttrInsert(20000, LS_ATTRIB_CHECKOUT_USER, LS_FILE_ATTRIBUTE_TYPE.AttrString, LS_ATTRIB_CHECKOUT_USER, "")
        End If
        If Not FoundDateTime Then
            TreeAttrInsert(20000, LS_ATTRIB_CHECKOUT_DATETIME, LS_FILE_ATTRIBUTE_TYPE.AttrDate, LS_ATTRIB_CHECKOUT_DATETIME, "")
        End If

        ' Reads the list again after any inserts so the cached structures carry the ids those
        ' inserts were given.
        Attrs = TreeAttrFind(20000, 0, "")
        For i = 1 To Attrs.Count
            If Attrs.Item(i).Code = LS_ATTRIB_CHECKOUT_USER Then
                mFileAttrCheckoutUser = Attrs.Item(i)
            End If
            If Attrs.Item(i).Code = LS_ATTRIB_CHECKOUT_DATETIME Then
                mFileAttrCheckoutDateTime = Attrs.Item(i)
            End If
        Next
    End Sub

#End Region
    Private _IsMONOCheckDone As Boolean
    Private _IsMONOResult As Boolean
#Region "GetUniqueID"
    ' role :-
    '   Unique IDs are used to stamp blob SubItems when changes are detected.
    '   Different types of unique ID for each entity type (Nodes/Revisions)

    'local
    Private _UniqueIDCurrency_LastTimePortion As String = ""
    Private _UniqueIDCurrency_Counter As Decimal
    Private _UniqueIDNumber_LastTimePortion As String = ""
    Private _UniqueIDNumber_Counter As Integer
#End Region
#Region "Get Secure Temp Directories"
    'role :-
    '   Get a temp directory that only the current user has access to remove, under application
    '   user data tree.
    'Name method
    '   Deletes
    '       *.dmp files

    ' manifestation :-
    '   Base directory is (C:\ProgramData\Roaming\Agora|Agora\<file version number> OR C:\Documents and Settings<current login>\Agora|Agora\<file version number>)

    Private _GetUserAppDataDir_LastValue As String = ""
    Private _GetUserAppDataDir_AlreadyDone As Boolean


    Private _GetUserDocumentsDir_LastValue As String = ""
    Private _GetUserDocumentsDir_AlreadyDone As Boolean

#End Region
#Region "GetWindowsVersion"

#End Region
#Region "VAL"

    ' see csEngineBase notebook for details

    Private _ValDouble_DecSep As String = ""
    Private _ValDouble_SepDone As Boolean

    Private _ValCurrency_DecSep As String = ""
    Private _ValCurrency_SepDone As Boolean

#End Region
#Region "Logging Functions" 'see csEngineBase notebook for details

    Private _LogWriter As System.IO.StreamWriter = Nothing
    Private _LogFileName As String = ""

#End Region
#Region "Dictionary"
    Private _DictionaryDr As System.Data.IDataReader
    Const LE_DICT_PARMS_MAX As Short = 30

    Structure LE_DICT_PARMS_ITEM_STRUCT
        Dim Category As Integer
        Dim AttrNo As Integer
        Dim Code As String
    End Structure

    Dim DictParm As LE_DICT_PARMS_STRUCT ' a structure to cache the dictionary parameter lookups
#End Region
#Region "Language"
    Private _JetLangDictDR As System.Data.IDataReader
    Private _JetClientDR As System.Data.IDataReader
    Private _JetConfigDR As System.Data.IDataReader
    Private _JetClientGroup As String = ""
    Private _JetClientKeyID As String = ""
    Private _JetClientValue As String = ""
    ''' <summary>
    ''' These are Friend, unlike the Private fields around them, so other code in the same assembly
    ''' can read and set them directly.
    ''' </summary>
    Friend _JetConfigGroup As String = ""
    Friend _JetConfigType As String = ""
    Friend _JetConfigCode As String = ""
    Friend _JetConfigDescription As String = ""
    Friend _JetConfigValue As String = ""

    'LanguageTranslate caches -
    Private _LanguageLastCode As String = "", _LanguageLastText As String = ""
    Private _LanguageLastTransIndex As LS_LANGUAGE

    Dim mLangComboEventSuppress As Boolean 'suppress events
    Dim mLangComboUserDefinedName As Boolean

    Private _LangLocalInfoNumber As Globalization.NumberFormatInfo = Nothing

#End Region
#Region "Report"
#End Region
#Region "CalendarDateToSQLDatePeriod"
#End Region
#Region "Run SQL on a Particular Table Only Functions"

    Private gTableSchema As LS_TABLE_SCHEMA_STRUCT
#End Region
#Region "SerialChange - find serial change on critical tables" 'see csEngineBase notebook for details

#End Region
#Region "SerialDisplay"
#End Region

    Const LS_SERIAL_AUTHOR_PRODUCT_REG_TOO_LONG_TAG As String = "<APR_IS_TOO_LONG>"

    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue, so these fields start at the earliest
    ''' possible date rather than holding no value.
    ''' </summary>
    Private _SerialChangeLastHitWasDateTime As Date = Nothing
    Private _SerialChangeLastResult As Date = Nothing

#Region "SerialUserClearChange - find serial user change (cache to do once only)" 'see csEngineBase notebook for details
    Private _SerialUserClearChangeLastHitWasDateTime As Date = Nothing
    Private _SerialUserClearChangeLastResult As Date = Nothing
#End Region
#Region "Level Stuff - Exposed Group"
    'role :-
    '   Determine what state the environment is in, if not fit for purpose throw a warning at the system
    'name prefix
    '   ge...
    Private _IsRenverexNetwork_LastResult As String = ""
#End Region

#Region "ServerRegFind"
    Private _ServerRegFindIsActive As Boolean
    Private _ServerRegFindDR As System.Data.IDataReader
    Private _ServerRegFindExtendedDR As System.Data.IDataReader
    ''' <summary>
    ''' Created together with the instance by New, unlike the reader fields, which start as Nothing.
    ''' </summary>
    Private _ServerRegDb As New csConnectionDetails

#End Region
#Region "ServerRegInsert"
    Private _ServerRegisterCommitDR As System.Data.IDataReader
#End Region
#Region "Translate.Form.NET"
    Private _TranslateFormNETWarningDoneCount As Integer
#End Region
#Region "FormulaOneDefaultCharSet"
    Private _FormulaOneDefaultCharSet_LocalInfoObtained As Short
    Private _FormulaOneDefaultCharSet_LocalInfoOverride As Short
#End Region
#Region "TreeFind"
    Private _TreeDr As System.Data.IDataReader
    Private _TreeDrSecView As System.Data.IDataReader
    Private _TreeGetSecMaskInfo As Boolean
    Private curHTreeList As LS_TREE_NODE_LIST_STRUCT
    Public curHTree As LS_TREE_NODE_ITEM_STRUCT
#End Region
#Region "User"
    Private _UserDR As System.Data.IDataReader
    Private _UserSystemLoggingStateAdd_ErrMessageCount As Integer
    Private _UserSystemLoggingStateAdd_LogClearAlreadyDone As Boolean
    Private _UserFindFastMode As Boolean = False
#End Region

    ''' <summary>
    ''' The standard Windows predefined registry key handles. As VB Integer hex literals with the
    ''' top bit set, their values are negative.
    ''' </summary>
    Public Const LS_WIN_REG_HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const LS_WIN_REG_HKEY_CURRENT_USER As Integer = &H80000001

End Class

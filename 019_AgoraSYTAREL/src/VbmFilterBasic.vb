Imports Agora.Engine


''' <summary>
''' Holds a single filter (a filter can have multiple filters which are held in this object)
''' </summary>
Public Class VbmFilterBasic
    Implements ICloneable


    Public Description As String = ""
    Public Expression As FilterExpression


    'Below here is the code to convert a filter expression into a sorted list of guids of items which are to be shown 
    'The filter holds the items with a "value" of clShow 
    Private _GuidPathCache As New SortedList(Of String, String)

    ''' <summary>
    ''' MemberwiseClone copies the reference to _GuidPathCache, so the copy and the original share
    ''' one cache. Only Expression gets its own copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As VbmFilterBasic
        Dim oFilterBasic As VbmFilterBasic

        oFilterBasic = Me.MemberwiseClone
        oReturn = oFilterBasic
        ' Expression may be Nothing, in which case the copy has Nothing too.
        If oReturn.Expression Is Nothing = False Then
            oFilterBasic.Expression = Expression.Clone
        End If

        Return oFilterBasic

    End Function

    Function Equals(ByVal o As VbmFilterBasic) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        If Me.Description <> o.Description Then Return False
        ' Two missing expressions are equal. One missing and one present are not. The branch below
        ' runs only when both are present.
        If Me.Expression Is Nothing And Not (o.Expression Is Nothing) Then Return False
        If Not (Me.Expression Is Nothing) And o.Expression Is Nothing Then Return False
        If Not (Me.Expression Is Nothing And o.Expression Is Nothing) Then
            If Me.Expression.Equals(o.Expression) = False Then Return False
        End If

        Return True
    End Function

    Public Sub Persist(ByVal Writer As System.Xml.XmlTextWriter)
        '****************************************************************************************************************************************
        'Purpose: Persist this object to file
        'Parameters: Writer: The XML writer to use. It'll already be pointing to the start of the expression list
        'Returns: Nothing
        '****************************************************************************************************************************************

        'Write the description
        Writer.WriteElementString("Description", Description.ToString)

        ' Expression must be set before this is called. It is written inside an Item element,
        ' which Restore expects.
        Writer.WriteStartElement("Item")
        Me.Expression.Persist(Writer, "")
        Writer.WriteEndElement()

    End Sub

    Public Sub Restore(ByVal Connection As TreeItemConnection, ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer)
        '****************************************************************************************************************************************
        'Purpose: Restore an filter from file
        'Parameters:  Reader: The XML Reader to use. It'll already be pointing to the start of the filter
        'Returns: Nothing
        '****************************************************************************************************************************************

        'Read the description
        Me.Description = Reader.ReadElementString("Description")

        'Read the expression itself
        Reader.ReadStartElement("Item")
        ' A new expression for this connection replaces any existing one before it is read.
        Me.Expression = New FilterExpression(Connection.ConnectionIndex, FilterExpressionStyleValue.Filter)
        Me.Expression.Restore(Reader, BackupVersion)
        Reader.ReadEndElement()

    End Sub

    ''' <summary>
    ''' Returns False only when the expression fails to evaluate. In that case FilteredGuids is left
    ''' unchanged.
    ''' </summary>
    Public Function Evaluate(ByRef FilteredGuids As SortedList(Of String, Boolean), ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), ByRef FilteredGuidsFile As SortedList(Of String, Boolean), ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), ByRef FilteredGuidsBudget As SortedList(Of String, Boolean)) As Boolean
        '****************************************************************************************************************************************
        'Purpose: Evaluate this filter
        'Parameters:  ResultFile: The item holding the result for files  
        '             ResultGroup: The item holding the result for groups  
        '             ResultBudget: The item holding the result for budgets 
        '             FilteredGuidsFile: The list of files
        '             FilteredGuidsGroup: The list of groups
        '             FilteredGuidsBudget: The list of budgets
        'Returns: true if successful, false if not
        '****************************************************************************************************************************************

        If Description = oAgora.Translate("@ALL") Then
            'The "ALL" filter is simple  
            EvaluateFinalise(FilteredGuids, ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget, False)
            ' The ALL filter is recognised by its translated description, so the match depends on
            ' the current language. It skips the expression and path building, and the per-type
            ' lists are copied as they stand.
            Return True
        End If

        'Evaluate the filter expression
        Dim bFilterIsOk As Boolean = Expression.Evaluate(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)
        If bFilterIsOk = False Then Return False

        ' Paths are enabled here so that the ancestors of every matching item are shown too.
        EvaluateFinalise(FilteredGuids, ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget, True)
        Return True

    End Function

    Private Sub EvaluateFinalise(ByRef FilteredGuids As SortedList(Of String, Boolean), ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), ByVal FilteredGuidsFile As SortedList(Of String, Boolean), ByVal FilteredGuidsGroup As SortedList(Of String, Boolean), ByVal FilteredGuidsBudget As SortedList(Of String, Boolean), ByVal IsEnablePaths As Boolean)
        '****************************************************************************************************************************************
        'Purpose: Finalise the evaluation of this filter
        'Parameters:  ResultFile: The item holding the result for files  
        '             ResultGroup: The item holding the result for groups  
        '             ResultBudget: The item holding the result for budgets 
        '             FilteredGuidsFile: The list of files
        '             FilteredGuidsGroup: The list of groups
        '             FilteredGuidsBudget: The list of budgets
        '             IsEnablePaths: If true then the paths are established from group1 to row, otherwise only the selected items get included
        'Returns: Nothing
        'Notes:
        '      Results in an update to FilteredGuids
        '****************************************************************************************************************************************

        'Add any groups or budgets which are not currently in the filtered guids list but are the parent of guids which are in the filtered guids 
        'so that we can ensure that the ancestor groups are added irrespective of whether or not the parent item is currently shown
        If IsEnablePaths = True Then BuildGuidPaths(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)

        'Update the filtered guids with the latest data
        FilteredGuids.Clear()

        ' FilteredGuids is rebuilt from the file, group and budget lists. Add throws if a guid
        ' appears in more than one list, so the three lists must not share keys.
        Dim sGuid As String

        For Each sGuid In FilteredGuidsFile.Keys
            FilteredGuids.Add(sGuid, FilteredGuidsFile.Item(sGuid))
        Next sGuid

        For Each sGuid In FilteredGuidsGroup.Keys
            FilteredGuids.Add(sGuid, FilteredGuidsGroup.Item(sGuid))
        Next sGuid

        For Each sGuid In FilteredGuidsBudget.Keys
            FilteredGuids.Add(sGuid, FilteredGuidsBudget.Item(sGuid))
        Next sGuid

    End Sub

    Private Sub BuildGuidPaths(ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), ByVal FilteredGuidsFile As SortedList(Of String, Boolean), ByVal FilteredGuidsGroup As SortedList(Of String, Boolean), ByVal FilteredGuidsBudget As SortedList(Of String, Boolean))
        '****************************************************************************************************************************************
        'Purpose: Make the paths to the filtered items visible
        'Parameters:  ResultFile: The item holding the result for files  
        '             ResultGroup: The item holding the result for groups  
        '             ResultBudget: The item holding the result for budgets 
        '             FilteredGuidsFile: The list of files
        '             FilteredGuidsGroup: The list of groups
        '             FilteredGuidsBudget: The list of budgets
        'Returns: Nothing
        'Notes: Appends from group 1 to all the files listed
        '****************************************************************************************************************************************

        'Clear the cache to avoid bugs
        _GuidPathCache.Clear()

        ' Each file, group or budget flagged True must exist in its Result list, or Item throws
        ' KeyNotFoundException.
        Dim sGuid As String = ""

        ' Files are not added to here, so their list can be enumerated directly. For each shown
        ' file, the path of its budget group is made visible.
        For Each sFileGuid As String In FilteredGuidsFile.Keys
            If FilteredGuidsFile.Item(sFileGuid) = True Then
                sGuid = FindPath(ResultFile.Item(sFileGuid).BudgetGroupGuid, ResultGroup, ResultBudget)
                EnsurePathToGuidIsVisible(sGuid, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)
            End If
        Next

        ' Enumerate a copy, because EnsurePathToGuidIsVisible can add keys to FilteredGuidsGroup.
        ' Changing a SortedList while walking its Keys throws InvalidOperationException.
        Dim oGroupSort As New SortedList(Of String, Boolean)(FilteredGuidsGroup)
        'loop through the filtered groups and find their parents etc
        For Each sGroupGuid As String In oGroupSort.Keys
            If FilteredGuidsGroup.Item(sGroupGuid) = True Then
                sGuid = FindPath(ResultGroup.Item(sGroupGuid).ParentGuid, ResultGroup, ResultBudget)
                EnsurePathToGuidIsVisible(sGuid, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)
            End If
        Next

        ' A copy is used for the same reason as with groups, since budget keys can be added during
        ' the loop.
        Dim oBudgetSort As New SortedList(Of String, Boolean)(FilteredGuidsBudget)
        For Each sbudgetGuid As String In oBudgetSort.Keys
            If FilteredGuidsBudget.Item(sbudgetGuid) = True Then
                ' A budget's own guid is passed, so the path ends at the budget itself.
                sGuid = FindPath(ResultBudget.Item(sbudgetGuid).Guid, ResultGroup, ResultBudget)
                EnsurePathToGuidIsVisible(sGuid, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)
            End If
        Next

    End Sub

    Private Sub EnsurePathToGuidIsVisible(ByVal Path As String, ByRef FilteredGuidsFile As SortedList(Of String, Boolean), ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), ByRef FilteredGuidsBudget As SortedList(Of String, Boolean))
        '****************************************************************************************************************************************
        'Purpose: Flag every item on a path as visible
        'Parameters:  Path: The path to process 
        '             FilteredGuidsFile: The list of file guids
        '             FilteredGuidsGroup: The list of group guids
        '             FilteredGuidsBudget: The list of budget guids
        'Returns: Nothing
        '****************************************************************************************************************************************

        If Path = "" Then Exit Sub 'no update

        'Split path into components
        ' Paths are delimited by a back slash e.g. FR51\FR52\FR53...
        Dim Components As String() = Path.Split(New Char() {"\"c})

        'Flag the budget and all its parent groups as "visible"
        FilteredGuidsBudget(Components(1)) = True

        ' Paths begin with a backslash, so component 0 is empty, component 1 is the budget and the
        ' rest are groups from the top down. For example, "\B\G1\G2" flags budget B and groups G1
        ' and G2. Assigning through the indexer adds a missing key or turns False into True.
        For i As Integer = 2 To Components.Length - 1
            FilteredGuidsGroup(Components(i)) = True
        Next

    End Sub

    ''' <summary>
    ''' Climbs ParentGuid links until it reaches a budget, so group parents must lead to a budget
    ''' without a loop. It returns Nothing for a guid that is neither a group nor a budget. In VB,
    ''' Nothing compares equal to "", so callers treat it like an empty path.
    ''' </summary>
    Private Function FindPath(ByVal Guid As String, ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), ByVal ResultBudget As SortedList(Of String, VbmBudgetItem)) As String
        '****************************************************************************************************************************************
        'Purpose: Find a path, caching result on the way for subsequent calls
        'Parameters:  Guid: The guid to process
        '             ResultGroup: The group collection
        '             ResultBudget: The budget collection
        'Returns: A string path
        'Notes: Cache is based on guid, and is cleared on each subsequent expression (this is necessary to avoid bugs)
        '****************************************************************************************************************************************

        Dim sPath As String = "" 'Dont update

        'See whether the guid is in the cache already
        If _GuidPathCache.TryGetValue(Guid, sPath) = True Then
            'Cache hit
            Return sPath
        End If

        'See whether we have a group here
        Dim oGroup As VbmBudgetGroupItem = Nothing
        ' A group whose parent chain never reaches a budget gets no path and is not cached.
        If ResultGroup.TryGetValue(Guid, oGroup) = True Then
            'Yes we do..
            'Find the path for the group's PARENT
            sPath = FindPath(oGroup.ParentGuid, ResultGroup, ResultBudget)
            'Next find the path to this guid and return it 
            If sPath <> "" Then
                sPath = sPath & "\" & Guid
                _GuidPathCache.Add(Guid, sPath)
                Return sPath
            Else
                'We have a rogue parent guid (not part of the tree)
                Return ""
            End If
        End If

        'See whether we have a budget here
        Dim oBudget As VbmBudgetItem = Nothing
        ' TryGetValue left sPath empty, so a budget path is a backslash followed by the guid, such
        ' as "\B". This is the root that every group path extends.
        If ResultBudget.TryGetValue(Guid, oBudget) = True Then
            'Note that the budget guid already includes the group guid so there is no need to lookup the parent
            sPath = sPath & "\" & Guid
            _GuidPathCache.Add(Guid, sPath)
            Return sPath
        End If

        'The path is missing 
        Return Nothing 'Error

    End Function
End Class

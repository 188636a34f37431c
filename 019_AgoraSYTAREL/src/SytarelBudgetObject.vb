' Turns any of several budget-tree objects into one value holding a style, Guid, name and parent
' reference. The constructor first unwraps tree-node wrappers to the record they show, then reads
' the fields from whichever record type it finds. An exception while reading sets the style to
' Invalid; an unknown type leaves it at its default. The Budget and ProfileGuid properties use the
' style to choose which table handler to query through a given connection, and keep their first
' non-empty result in the structure. Because this is a Structure, each copy carries its own cache
' and its own copy of the fields.
Option Explicit On

Public Structure SytarelBudgetObject
    Public sub New(ByVal [Object] As Object)
        ' _Object keeps the argument as it was passed, before any unwrapping. So Object returns
        ' the wrapper (for example a TreeItemBudget) and not the record it holds.
        _Object = [Object]
        _CacheBudget = Nothing
        _CacheProfileGuid = ""

        ' With Nothing, all other fields keep their defaults. Guid, Name and ParentGuid are then
        ' Nothing rather than empty strings, and Style is the enum's default value.
        If [Object] Is Nothing = True Then Exit Sub
        ' Any exception while reading the item is swallowed, and the style is then reset to
        ' Invalid.
        Try
            ' A tree node is replaced by its Item, so a node and the record it shows give
            ' identical descriptions.
            If TypeOf [Object] Is TreeItemBudget Then
                [Object] = DirectCast([Object], TreeItemBudget).Item
            ElseIf TypeOf [Object] Is TreeItemGroup Then
                [Object] = DirectCast([Object], TreeItemGroup).Item
            ElseIf TypeOf [Object] Is TreeItemFileWorkbook Then
                [Object] = DirectCast([Object], TreeItemFileWorkbook).Item
            ElseIf TypeOf [Object] Is TreeItemFileStoredFile Then
                [Object] = DirectCast([Object], TreeItemFileStoredFile).Item
            End If

            If TypeOf [Object] Is VbmBudgetItem Then
                _Style = VbmBudgetObjectStyle.Budget
                Dim oItem As VbmBudgetItem = DirectCast([Object], VbmBudgetItem)
                _Guid = oItem.Guid
                _Name = oItem.Name
                ' A budget is the top of the hierarchy, so it gets an empty ParentGuid and an
                ' Invalid ParentStyle.
                _ParentGuid = ""
                _ParentStyle = VbmBudgetObjectStyle.Invalid
                Exit Sub
            ElseIf TypeOf [Object] Is VbmBudgetGroupItem Then
                _Style = VbmBudgetObjectStyle.Group
                Dim oItem As VbmBudgetGroupItem = DirectCast([Object], VbmBudgetGroupItem)
                _Guid = oItem.Guid
                _Name = oItem.Name
                _ParentGuid = oItem.ParentGuid
                ' A ParentType other than Budget or Group leaves ParentStyle at its default.
                select case oItem.ParentType
                case VbmBudgetGroupParentType.Budget
                    _ParentStyle = VbmBudgetObjectStyle.Budget
                case VbmBudgetGroupParentType.Group
                    _ParentStyle = VbmBudgetObjectStyle.Group
                End Select
                Exit Sub
            ElseIf TypeOf [Object] Is VbmBudgetFileItemHelperWorkbook then
                _style = VbmBudgetObjectStyle.Workbook
                Dim oItem As VbmBudgetFileItemHelperWorkbook = DirectCast([Object], VbmBudgetFileItemHelperWorkbook)
                _Guid = oItem.File.Guid
                _Name = oItem.File.Name
                ' Workbook and stored-file records always report a Group parent, taken from the
                ' file's BudgetGroupGuid.
                _ParentGuid = oItem.file.BudgetGroupGuid
                _ParentStyle = VbmBudgetObjectStyle.Group
                Exit Sub
            ElseIf TypeOf [Object] Is VbmBudgetFileItemHelperStoredFile then
                _style = VbmBudgetObjectStyle.StoredFile
                Dim oItem As VbmBudgetFileItemHelperStoredFile = DirectCast([Object], VbmBudgetFileItemHelperStoredFile)
                _Guid = oItem.File.Guid
                _Name = oItem.File.Name
                _ParentGuid = oItem.file.BudgetGroupGuid
                _ParentStyle = VbmBudgetObjectStyle.Group
                Exit Sub
            End If
        Catch
            _Style = VbmBudgetObjectStyle.Invalid
        End Try
    End Sub
    Private _Style As VbmBudgetObjectStyle
    Private _Guid As String
    private _Name As String
    private _ParentGuid As String
    private _ParentStyle As VbmBudgetObjectStyle

    Private _Object As Object
    private _CacheBudget As VbmBudgetItem
    private _CacheProfileGuid As String

    public ReadOnly Property Style As VbmBudgetObjectStyle
        get
            Return _Style
        End Get
    End Property

    public ReadOnly Property Guid As String
        get
            Return _Guid
        End Get
    End Property
    public readonly property Name As String
        get
            Return _Name
        End Get
    End Property

    public readonly property ParentGuid As String
        get
            Return _ParentGuid
        End Get
    End Property

    public readonly property ParentStyle As VbmBudgetObjectStyle
        get
            Return _ParentStyle
        End Get
    End Property

    public ReadOnly Property [Object] As Object
        get
            Return _Object
        End Get
    End Property

    Default public ReadOnly Property Budget(ByVal Connection As TreeItemConnection) As VbmBudgetItem
        get
            ' A lookup that returns Nothing is not cached, so the next read queries again. For
            ' Group, Workbook and StoredFile, the found record is itself indexed with the
            ' connection to reach the VbmBudgetItem. Any other style, including Invalid, returns
            ' Nothing. Once the cache is filled, the Connection argument is ignored, so a
            ' different connection gets the same item.
            if _CacheBudget is nothing = false then return _CacheBudget
            Select Case _Style
                Case VbmBudgetObjectStyle.Budget
                    _CacheBudget = Connection.Database.TableHandlers.Budget.FindByGuid(_Guid)
                Case VbmBudgetObjectStyle.Group
                    _CacheBudget = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(_Guid)(Connection)
                Case VbmBudgetObjectStyle.Workbook
                    _CacheBudget = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(_Guid)(Connection)
                Case VbmBudgetObjectStyle.StoredFile
                    _CacheBudget = Connection.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(_Guid)(Connection)
            End Select
            return _CacheBudget
        End Get
    End Property
    public ReadOnly Property ProfileGuid(ByVal Connection As TreeItemConnection) As String
        get
            ' An empty string counts as not yet cached, so an empty ProfileGuid is looked up again
            ' on every read. For workbooks and stored files the value comes from the record's
            ' File. As with Budget, once the cache is filled a later call with another connection
            ' gets the cached value.
            if _CacheProfileGuid <> "" then return _CacheProfileGuid
            Select Case _Style
                Case VbmBudgetObjectStyle.Budget
                    _CacheProfileGuid = Connection.Database.TableHandlers.Budget.FindByGuid(_Guid).ProfileGuid
                Case VbmBudgetObjectStyle.Group
                    _CacheProfileGuid = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(_Guid).ProfileGuid
                Case VbmBudgetObjectStyle.Workbook
                    _CacheProfileGuid = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(_Guid).File.ProfileGuid
                Case VbmBudgetObjectStyle.StoredFile
                    _CacheProfileGuid = Connection.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(_Guid).File.ProfileGuid
            End Select
            return _CacheProfileGuid
        End Get
    End Property
End Structure

''' <summary>
''' Exposes table metadata and lookups by forwarding each call to a shared csAlchemyBase, and keeps
''' no state beyond that reference, so Initialize must run first. Find, Eof and MoveNext drive
''' iteration inside the base. The code, description, category and SQL-name properties take no table
''' argument, so they report on whichever table the base's own state selects. AccessDenied and
''' VisibleInQueryMode combine a table's filter group with the filter string the base derives from a
''' query mode.
''' </summary>
Public Class csAlchemyTable
    Private AlchemyBase As csAlchemyBase

    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        Me.AlchemyBase = pAlchemyBase
    End Sub

    Public Function GetDetails(ByRef TableInternalCode As String, ByRef TableUserCode As String, ByRef Description As String) As Boolean
        Return Me.AlchemyBase.AlchemyTableGetDetails(TableInternalCode, TableUserCode, Description)
    End Function

    Public Function CodeCheck(ByRef TableInternalCode As String) As Boolean
        Return Me.AlchemyBase.AlchemyTableCodeCheck(TableInternalCode)
    End Function

    ''' <summary>
    ''' Returns True in two cases: the code resolves to table number 0, which is reported to the
    ''' debug warning window as invalid, or the base denies the table under the current query mode's
    ''' filter. An unknown code therefore counts as denied.
    ''' </summary>
    Public Function AccessDenied(ByRef TableInternalCode As String) As Boolean
        Dim mOK As Boolean = False
        Dim No As Short

        No = AlchemyBase.AlchemyTableNo(TableInternalCode)

        If No = 0 Then
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyTable.AccessDenied", "Invalid Table Internal Code " & TableInternalCode)
            mOK = True
            Return mOK
        End If

        With Me.AlchemyBase
            ' The table number is looked up again rather than reusing No. The query mode comes
            ' from curAlchemy at call time, so the result follows the active mode.
            If .AlchemyTableAccessDenied(.AlchemyTableNo(TableInternalCode), .AlchemyQueryModeFilter(.curAlchemy.QueryMode), "") Then
                mOK = True
            End If
        End With

        Return mOK
    End Function

    Public Function Find(ByVal TableInternalCode As String, Optional ByRef IncludeSuperTable As Boolean = False, Optional ByRef IncludeHierarchies As Boolean = False) As Boolean
        Return Me.AlchemyBase.AlchemyTableFind(TableInternalCode, IncludeSuperTable, IncludeHierarchies)
    End Function

    Public Function Eof() As Boolean
        Return Me.AlchemyBase.AlchemyTableEof
    End Function

    Public Sub MoveNext()
        Me.AlchemyBase.AlchemyTableMoveNext()
    End Sub

    ''' <summary>
    ''' Reads the table code from curAlchemy.Display, not from the base's table cursor, so Find and
    ''' MoveNext do not change it.
    ''' </summary>
    Public ReadOnly Property CodeInternalCurrentDisplayTree() As String
        Get
            Return Me.AlchemyBase.curAlchemy.Display.TableCode
        End Get
    End Property

    Public ReadOnly Property CodeInternal() As String
        Get
            Return Me.AlchemyBase.AlchemyTableCodeInternal()
        End Get
    End Property

    Public ReadOnly Property CodeUser() As String
        Get
            Return Me.AlchemyBase.AlchemyTableCodeUser()
        End Get
    End Property

    Public ReadOnly Property FilterGroup() As String
        Get
            Return Me.AlchemyBase.AlchemyTableFilterGroup
        End Get
    End Property

    ''' <summary>
    ''' This is a substring test: InStr gives the 1-based position of the mode's filter inside the
    ''' current table's filter group, or 0 when it is absent. For example, group "AB" with filter
    ''' "B" gives 2 and True, while filter "C" gives 0 and False.
    ''' </summary>
    Public ReadOnly Property VisibleInQueryMode(ByVal QueryMode As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE) As Boolean
        Get
            Return InStr(AlchemyBase.AlchemyTableFilterGroup, AlchemyBase.AlchemyQueryModeFilter(QueryMode)) <> 0
        End Get
    End Property

    Public ReadOnly Property Visible(Optional ByVal ApplyUserProfileTableAccessLogic As Boolean = True, Optional ByVal ApplyFilterLogic As Boolean = True) As Boolean
        Get
            Return Me.AlchemyBase.AlchemyTableVisible(ApplyUserProfileTableAccessLogic, ApplyFilterLogic)
        End Get
    End Property

    Public ReadOnly Property Description(Optional ByVal SuperKeysNotDefinedMode As Boolean = False) As String
        Get
            Return Me.AlchemyBase.AlchemyTableDescription(SuperKeysNotDefinedMode)
        End Get
    End Property

    Public ReadOnly Property DescriptionExtended(Optional ByVal SuperKeysNotDefinedMode As Boolean = False) As String
        Get
            Return Me.AlchemyBase.AlchemyTableDescriptionExtended(SuperKeysNotDefinedMode)
        End Get
    End Property

    Public ReadOnly Property FactCategory() As String
        Get
            Return Me.AlchemyBase.AlchemyTableFactCategory()
        End Get
    End Property

    Public ReadOnly Property DimensionCategory() As String
        Get
            Return Me.AlchemyBase.AlchemyTableDimensionCategory()
        End Get
    End Property

    Public ReadOnly Property SqlTableName(Optional ByVal ResolveControlTags As Boolean = True) As String
        Get
            Return AlchemyBase.AlchemyTableSqlTableName(ResolveControlTags)
        End Get
    End Property

    Public Function Window(ByRef Title As String, ByRef FilterGroup As String, ByRef TableInternalCode As String, ByVal ShowHiddenTables As Boolean) As csDtoLookup
        Return Me.AlchemyBase.AlchemyTableWindow(Title, FilterGroup, TableInternalCode, ShowHiddenTables)
    End Function

End Class

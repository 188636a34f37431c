''' <summary>
''' Sorts in reverse case-insensitive order and holds plain data for nodes, tables, fields, Fenteno
''' entries and hierarchy entries. myReverserClass is an IComparer that can be passed to a sorting
''' method such as Array.Sort to get descending order. The other classes are property bags: each
''' property only reads or writes one private field, with no validation, parsing or change
''' notification, and an unset string stays Nothing. TableProperties, FieldProperties and
''' FentenoProperties tag their properties with CategoryAttribute, which a PropertyGrid uses to
''' group them under headings such as Details, Filter, Permissions, Field Attributes and Rules.
''' </summary>
Public Class myReverserClass ' Implements IComparer interface.
    Implements IComparer
    ' Calls CaseInsensitiveComparer.Compare with the parameters reversed.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' The parameterless constructor compares with the current thread's culture, so the order
        ' can shift with the culture; a new instance is created on every comparison.
        Dim r As New CaseInsensitiveComparer()

        ' Arguments that are not both strings go to the default comparer and need IComparable,
        ' otherwise an ArgumentException is thrown; Nothing counts as smallest, so after the swap
        ' Nothing values sort last.
        Return r.Compare(y, x)
    End Function 'IComparer.Compare
End Class 'myReverserClass

''' <summary>
''' Carries one node's data together with two expansion flags; nothing here links instances to each
''' other, so any structure among them is kept by whoever holds them.
''' </summary>
Public Class clsNodeProperties
    ''' <summary>
    ''' String fields start as Nothing; in VB, comparing such a value with "" using = gives True,
    ''' but calling a member such as Length on it throws.
    ''' </summary>
    Private xCategory As String
    Private xLookupCategory As String
    Private xTableUserCode As String
    Private xTableInternalCode As String
    Private xCodePath As String
    Private xDescription As String
    Private xDescription2 As String
    Private xProductCode As String
    ''' <summary>
    ''' MandatoryFields, ProductInfo and FentenoDetails are typed Object, so any value is accepted
    ''' and readers must cast back to whatever the writer stored or get an InvalidCastException.
    ''' </summary>
    Private xMandatoryFields As Object
    Private xProductInfo As Object
    Private xFentenoDetails As Object
    ''' <summary>
    ''' Both flags start False and are independent: setting Expanded never sets ExpandedOnce, so
    ''' code that relies on ExpandedOnce must set it itself.
    ''' </summary>
    Private _Expanded As Boolean
    Private _ExpandedOnce As Boolean
    ''' <summary>
    ''' TableModCodePath and TableModValue are stored separately; changing one leaves the other
    ''' untouched.
    ''' </summary>
    Private xTableModCodePath As String
    Private xTableModValue As String
#Region "   Properties  "
    Public Property Expanded() As Boolean
        Get
            Return _Expanded
        End Get
        Set(ByVal value As Boolean)
            _Expanded = value
        End Set
    End Property
    Public Property ExpandedOnce() As Boolean
        Get
            Return _ExpandedOnce
        End Get
        Set(ByVal value As Boolean)
            _ExpandedOnce = value
        End Set
    End Property
    Public Property MandatoryFields() As Object
        Get
            Return xMandatoryFields
        End Get
        Set(ByVal value As Object)
            xMandatoryFields = value
        End Set
    End Property
    Public Property FentenoDetails() As Object
        Get
            Return xFentenoDetails
        End Get
        Set(ByVal value As Object)
            xFentenoDetails = value
        End Set
    End Property
    Public Property ProductInfo() As Object
        Get
            Return xProductInfo
        End Get
        Set(ByVal value As Object)
            xProductInfo = value
        End Set
    End Property
    Public Property Category() As String
        Get
            Return xCategory
        End Get
        Set(ByVal value As String)
            xCategory = value
        End Set
    End Property
    Public Property LookupCategory() As String
        Get
            Return xLookupCategory
        End Get
        Set(ByVal value As String)
            xLookupCategory = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return xDescription
        End Get
        Set(ByVal value As String)
            xDescription = value
        End Set
    End Property
    Public Property Description2() As String
        Get
            Return xDescription2
        End Get
        Set(ByVal value As String)
            xDescription2 = value
        End Set
    End Property
    Public Property TableModCodePath() As String
        Get
            Return xTableModCodePath
        End Get
        Set(ByVal value As String)
            xTableModCodePath = value
        End Set
    End Property
    Public Property TableModValue() As String
        Get
            Return xTableModValue
        End Get
        Set(ByVal value As String)
            xTableModValue = value
        End Set
    End Property
    ''' <summary>
    ''' TableInternalCode and TableUserCode are independent values; setting one neither derives nor
    ''' changes the other.
    ''' </summary>
    Public Property TableInternalCode() As String
        Get
            Return xTableInternalCode
        End Get
        Set(ByVal value As String)
            xTableInternalCode = value
        End Set
    End Property
    Public Property TableUserCode() As String
        Get
            Return xTableUserCode
        End Get
        Set(ByVal value As String)
            xTableUserCode = value
        End Set
    End Property
    Public Property CodePath() As String
        Get
            Return xCodePath
        End Get
        Set(ByVal value As String)
            xCodePath = value
        End Set
    End Property
    Public Property ProductCode() As String
        Get
            Return xProductCode
        End Get
        Set(ByVal value As String)
            xProductCode = value
        End Set
    End Property
#End Region
End Class ' clsNodeProperties

''' <summary>
''' DefaultPropertyAttribute names CodeInternal by string, so renaming that property without
''' updating this text leaves a PropertyGrid with no default property and no error.
''' </summary>
<System.ComponentModel.DefaultPropertyAttribute("CodeInternal")> _
Public Class TableProperties
    Private _CodeInternal As String
    Private _CodeEndUser As String
    Private _Description As String
    Private _DescriptionExtended As String
    Private _FilterGroup As String
    Private _SqlTableName As String
    ''' <summary>
    ''' The permission fields are exposed under shorter property names, for example
    ''' _PermissionSummaryLink through SummaryLink and _PermissionHidden through Hidden, so a search
    ''' by field name will not find the public member.
    ''' </summary>
    Private _PermissionSummaryLink As String
    Private _PermissionSummaryRpt As String
    Private _PermissionDetailReport As String
    Private _PermissionDataLink As String
    Private _PermissionTask As String
    ''' <summary>
    ''' Permission flags are strings rather than Booleans, so nothing is checked or converted here;
    ''' readers decide which contents count as allowed.
    ''' </summary>
    Private _PermissionAllowDelete As String
    Private _PermissionAllowInsert As String
    Private _PermissionAllowUpdate As String
    Private _PermissionHidden As String


    ''' <summary>
    ''' Category names match as exact strings, so properties share a heading only while their text
    ''' is identical, here "Details".
    ''' </summary>
    <System.ComponentModel.Category("Details")> _
    Public Property CodeInternal() As String
        Get
            Return _CodeInternal
        End Get
        Set(ByVal value As String)
            _CodeInternal = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property CodeEndUser() As String
        Get
            Return _CodeEndUser
        End Get
        Set(ByVal value As String)
            _CodeEndUser = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property DescriptionExtended() As String
        Get
            Return _DescriptionExtended
        End Get
        Set(ByVal value As String)
            _DescriptionExtended = value
        End Set
    End Property

    ''' <summary>
    ''' FilterGroup is the only property in the Filter category.
    ''' </summary>
    <System.ComponentModel.Category("Filter")> _
    Public Property FilterGroup() As String
        Get
            Return _FilterGroup
        End Get
        Set(ByVal value As String)
            _FilterGroup = value
        End Set
    End Property

    <System.ComponentModel.Category("Permissions")> _
    Public Property SummaryLink() As String
        Get
            Return _PermissionSummaryLink
        End Get
        Set(ByVal value As String)
            _PermissionSummaryLink = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property SummaryRpt() As String
        Get
            Return _PermissionSummaryRpt
        End Get
        Set(ByVal value As String)
            _PermissionSummaryRpt = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property DetailReport() As String
        Get
            Return _PermissionDetailReport
        End Get
        Set(ByVal value As String)
            _PermissionDetailReport = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property DataLink() As String
        Get
            Return _PermissionDataLink
        End Get
        Set(ByVal value As String)
            _PermissionDataLink = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property Task() As String
        Get
            Return _PermissionTask
        End Get
        Set(ByVal value As String)
            _PermissionTask = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property AllowDelete() As String
        Get
            Return _PermissionAllowDelete
        End Get
        Set(ByVal value As String)
            _PermissionAllowDelete = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property AllowInsert() As String
        Get
            Return _PermissionAllowInsert
        End Get
        Set(ByVal value As String)
            _PermissionAllowInsert = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property AllowUpdate() As String
        Get
            Return _PermissionAllowUpdate
        End Get
        Set(ByVal value As String)
            _PermissionAllowUpdate = value
        End Set
    End Property
    <System.ComponentModel.Category("Permissions")> _
    Public Property Hidden() As String
        Get
            Return _PermissionHidden
        End Get
        Set(ByVal value As String)
            _PermissionHidden = value
        End Set
    End Property
End Class
''' <summary>
''' Describes one field's settings; numeric-looking values such as MaxLength, DecimalPlaces and
''' Depth are stored as strings with no range or format check, so consumers must parse them and
''' handle Nothing.
''' </summary>
Public Class FieldProperties
    Private _CodePath As String
    Private _Description As String
    ''' <summary>
    ''' DescriptionWithPath is stored, not built from Description and CodePath, so it goes stale if
    ''' either changes and it is not set again.
    ''' </summary>
    Private _DescriptionWithPath As String
    Private _Comments As String
    Private _Category As String
    Private _DataType As String
    Private _AttributeDepth As String
    ''' <summary>
    ''' Flag-like attributes and rules such as IsMeasure, IsJoin and AllowOutput are strings, so a
    ''' reader must interpret their contents and treat an unset value as Nothing.
    ''' </summary>
    Private _AttributeIsMeasure As String
    Private _AttributeIsSpecial As String
    Private _AttributeMaxLength As String
    Private _AttributeDecimalPlaces As String
    Private _AttributeLookupCategory As String
    Private _RulesIsHeader As String
    Private _RulesIsJoin As String
    Private _RulesIsJoinLookup As String
    ''' <summary>
    ''' Several property names drop the field's prefix or words: FilterMode uses _RulesIsFilterMode,
    ''' AllowOutput uses _RulesIsAllowOutput and Consolidation uses _RulesAllowConsolidation.
    ''' </summary>
    Private _RulesIsFilterMode As String
    Private _RulesIsAllowOutput As String
    Private _RulesAllowMultipleFilters As String
    Private _RulesAllowComparisonOperators As String
    Private _RulesAllowLikeSearchers As String
    Private _RulesAllowSegments As String
    Private _RulesAllowHierarchies As String
    Private _RulesAllowConsolidation As String
    Private _RulesDependsOnTableModifierCodePath As String


    <System.ComponentModel.Category("Details")> _
    Public Property CodePath() As String
        Get
            Return _CodePath
        End Get
        Set(ByVal value As String)
            _CodePath = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property DescriptionWithPath() As String
        Get
            Return _DescriptionWithPath
        End Get
        Set(ByVal value As String)
            _DescriptionWithPath = value
        End Set
    End Property
        <System.ComponentModel.Category("Details")> _
    Public Property DataType() As String
        Get
            Return _DataType
        End Get
        Set(ByVal value As String)
            _DataType = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal value As String)
            _Comments = value
        End Set
    End Property

    <System.ComponentModel.Category("Details")> _
    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal value As String)
            _Category = value
        End Set
    End Property

    ''' <summary>
    ''' The category text "Field Attributes" contains a space, so a property must use exactly that
    ''' text to join this heading.
    ''' </summary>
    <System.ComponentModel.Category("Field Attributes")> _
    Public Property DecimalPlaces() As String
        Get
            Return _AttributeDecimalPlaces
        End Get
        Set(ByVal value As String)
            _AttributeDecimalPlaces = value
        End Set
    End Property

    <System.ComponentModel.Category("Field Attributes")> _
    Public Property Depth() As String
        Get
            Return _AttributeDepth
        End Get
        Set(ByVal value As String)
            _AttributeDepth = value
        End Set
    End Property

    <System.ComponentModel.Category("Field Attributes")> _
    Public Property IsMeasure() As String
        Get
            Return _AttributeIsMeasure
        End Get
        Set(ByVal value As String)
            _AttributeIsMeasure = value
        End Set
    End Property
    <System.ComponentModel.Category("Field Attributes")> _
    Public Property IsSpecial() As String
        Get
            Return _AttributeIsSpecial
        End Get
        Set(ByVal value As String)
            _AttributeIsSpecial = value
        End Set
    End Property
    <System.ComponentModel.Category("Field Attributes")> _
    Public Property LookupCategory() As String
        Get
            Return _AttributeLookupCategory
        End Get
        Set(ByVal value As String)
            _AttributeLookupCategory = value
        End Set
    End Property
    <System.ComponentModel.Category("Field Attributes")> _
    Public Property MaxLength() As String
        Get
            Return _AttributeMaxLength
        End Get
        Set(ByVal value As String)
            _AttributeMaxLength = value
        End Set
    End Property

    <System.ComponentModel.Category("Rules")> _
    Public Property IsHeader() As String
        Get
            Return _RulesIsHeader
        End Get
        Set(ByVal value As String)
            _RulesIsHeader = value
        End Set
    End Property
    <System.ComponentModel.Category("Rules")> _
    Public Property IsJoin() As String
        Get
            Return _RulesIsJoin
        End Get
        Set(ByVal value As String)
            _RulesIsJoin = value
        End Set
    End Property
    <System.ComponentModel.Category("Rules")> _
    Public Property IsJoinLookup() As String
        Get
            Return _RulesIsJoinLookup
        End Get
        Set(ByVal value As String)
            _RulesIsJoinLookup = value
        End Set
    End Property
    <System.ComponentModel.Category("Rules")> _
    Public Property FilterMode() As String
        Get
            Return _RulesIsFilterMode
        End Get
        Set(ByVal value As String)
            _RulesIsFilterMode = value
        End Set
    End Property
    <System.ComponentModel.Category("Rules")> _
    Public Property AllowOutput() As String
        Get
            Return _RulesIsAllowOutput
        End Get
        Set(ByVal value As String)
            _RulesIsAllowOutput = value
        End Set
    End Property
    <System.ComponentModel.Category("Rules")> _
    Public Property AllowMultipleFilters() As String
        Get
            Return _RulesAllowMultipleFilters
        End Get
        Set(ByVal value As String)
            _RulesAllowMultipleFilters = value
        End Set
    End Property
    <System.ComponentModel.Category("Rules")> _
    Public Property AllowComparisonOperators() As String
        Get
            Return _RulesAllowComparisonOperators
        End Get
        Set(ByVal value As String)
            _RulesAllowComparisonOperators = value
        End Set
    End Property

    <System.ComponentModel.Category("Rules")> _
    Public Property AllowSegments() As String
        Get
            Return _RulesAllowSegments
        End Get
        Set(ByVal value As String)
            _RulesAllowSegments = value
        End Set
    End Property

    <System.ComponentModel.Category("Rules")> _
    Public Property AllowHierarchies() As String
        Get
            Return _RulesAllowHierarchies
        End Get
        Set(ByVal value As String)
            _RulesAllowHierarchies = value
        End Set
    End Property

    <System.ComponentModel.Category("Rules")> _
    Public Property Consolidation() As String
        Get
            Return _RulesAllowConsolidation
        End Get
        Set(ByVal value As String)
            _RulesAllowConsolidation = value
        End Set
    End Property

    ''' <summary>
    ''' DependsOnTableModifierCodePath is a plain string; nothing here checks it against any table
    ''' modifier or code path.
    ''' </summary>
    <System.ComponentModel.Category("Rules")> _
    Public Property DependsOnTableModifierCodePath() As String
        Get
            Return _RulesDependsOnTableModifierCodePath
        End Get
        Set(ByVal value As String)
            _RulesDependsOnTableModifierCodePath = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is spelled _RulesAllowLikeSearchers while the property is
    ''' AllowLikeSearches.
    ''' </summary>
    <System.ComponentModel.Category("Rules")> _
    Public Property AllowLikeSearches() As String
        Get
            Return _RulesAllowLikeSearchers
        End Get
        Set(ByVal value As String)
            _RulesAllowLikeSearchers = value
        End Set
    End Property
End Class
''' <summary>
''' Holds descriptive details for one Fenteno entry; all six public properties sit in the Details
''' category, so a PropertyGrid shows them under one heading.
''' </summary>
Public Class FentenoProperties
    Private _Code As String
    Private _Description As String
    ''' <summary>
    ''' CompileDate is kept as text, so no date format or culture is applied or checked.
    ''' </summary>
    Private _CompileDate As String
    Private _HasSuperField As String
    Private _IsPrimary As String
    Private _IsVisible As String
    Private _FentenoCode As String
    Private _AlriVikubCode As String
    Private _Version As String

    ''' <summary>
    ''' Code reads and writes _FentenoCode, the same field family as SubCode.
    ''' </summary>
    <System.ComponentModel.Category("Details")> _
    Public Property Code() As String
        Get
            Return _FentenoCode
        End Get
        Set(ByVal value As String)
            _FentenoCode = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    ''' <summary>
    ''' SubCode reads and writes _AlriVikubCode, a field separate from the one behind Code, so the
    ''' two values change independently.
    ''' </summary>
    <System.ComponentModel.Category("Details")> _
    Public Property SubCode() As String
        Get
            Return _AlriVikubCode
        End Get
        Set(ByVal value As String)
            _AlriVikubCode = value
        End Set
    End Property
    <System.ComponentModel.Category("Details")> _
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    <System.ComponentModel.Category("Details")> _
    Public Property CompileDate() As String
        Get
            Return _CompileDate
        End Get
        Set(ByVal value As String)
            _CompileDate = value
        End Set
    End Property

    ''' <summary>
    ''' HasSuperField is a string, not a Boolean; callers interpret its contents.
    ''' </summary>
    <System.ComponentModel.Category("Details")> _
    Public Property HasSuperField() As String
        Get
            Return _HasSuperField
        End Get
        Set(ByVal value As String)
            _HasSuperField = value
        End Set
    End Property
End Class
''' <summary>
''' Stores codes, two values and a category as strings; its properties carry no CategoryAttribute,
''' so a PropertyGrid lists them all under the default Misc heading.
''' </summary>
Public Class HierarchyProperties
    Private xFilterCode As String
    Private xParentCode As String
    Private xChildCode As String
    Private xValue0 As String
    Private xValue1 As String
    ''' <summary>
    ''' ParentID and ParentCode are separate fields; setting one does not change the other.
    ''' </summary>
    Private xParentID As String
    Private xCategory As String
    Private xSelectedCodePath As String
    Private xLookupCategory As String
    Public Property SelectedCodePath() As String
        Get
            Return xSelectedCodePath
        End Get
        Set(ByVal value As String)
            xSelectedCodePath = value
        End Set
    End Property
    Public Property LookupCategory() As String
        Get
            Return xLookupCategory
        End Get
        Set(ByVal value As String)
            xLookupCategory = value
        End Set
    End Property

    Public Property FilterCode() As String
        Get
            Return xFilterCode
        End Get
        Set(ByVal value As String)
            xFilterCode = value
        End Set
    End Property

    Public Property ParentCode() As String
        Get
            Return xParentCode
        End Get
        Set(ByVal value As String)
            xParentCode = value
        End Set
    End Property
    Public Property ParentID() As String
        Get
            Return xParentID
        End Get
        Set(ByVal value As String)
            xParentID = value
        End Set
    End Property
    Public Property ChildCode() As String
        Get
            Return xChildCode
        End Get
        Set(ByVal value As String)
            xChildCode = value
        End Set
    End Property

    ''' <summary>
    ''' Value0 and Value1 are stored as given; nothing ties them to ChildCode or to each other.
    ''' </summary>
    Public Property Value0() As String
        Get
            Return xValue0
        End Get
        Set(ByVal value As String)
            xValue0 = value
        End Set
    End Property

    Public Property Value1() As String
        Get
            Return xValue1
        End Get
        Set(ByVal value As String)
            xValue1 = value
        End Set
    End Property
    Public Property Category() As String
        Get
            Return xCategory
        End Get
        Set(ByVal value As String)
            xCategory = value
        End Set
    End Property
End Class

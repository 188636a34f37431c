' DTO item and list classes of the engine that no web-service proxy copies: their public fields
' as the engine's own sections and the other parts read and write them.

''' <summary>
''' Base of the lookup lists that csDtoLookup.Details holds.
''' </summary>
<Serializable()> Public MustInherit Class csDtoLookupList
    Public Dummy As Integer
End Class

Public Enum LS_USER_PRODUCT_MAPPING_SOURCE
    IS_PROFILE = 0
    IS_SPECIFIC = 1
    ' Names the setup (034) uses.
    PROFILE = IS_PROFILE
    LS_USER_PRODUCT_MAPPING_SOURCE_PROFILE = IS_PROFILE
    SPECIFIED = IS_SPECIFIC
End Enum

Public Enum LS_USER_PROFILE_CATEGORY
    IS_NORMAL = 0
    IS_GUEST = 1
    IS_SUPER = 2
    IS_ADMIN = 3
End Enum

<Serializable()> Public Class csDtoUserAdminProductMappingDetails
    Public Source As LS_USER_PRODUCT_MAPPING_SOURCE
    Public SecurityEnabled As Boolean
    Public UserID As String = ""
    Public UserDescription As String = ""
    Public AdditionalOther As String = ""
    Public AdditionalPassword As String = ""
    Public InvalidCRC As Boolean
End Class

<Serializable()> Public Class csDtoUserAdminProductMappingItem
    Public Code As String = ""
    Public FentenoCode As String = ""
    Public AlriVikubCode As String = ""
    Public Description As String = ""
    Public IsSubConnection As Boolean
    Public Enabled As Boolean
    Public Branding As New csDtoProductBranding
    Public Details As New csDtoUserAdminProductMappingDetails
End Class

<Serializable()> Public Class csDtoUserAdminProductMapping
    Public Item() As csDtoUserAdminProductMappingItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserAdminProductMappingItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserAdminProductMappingItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserAdminIntegratedSecurityItem
    Public Code As String = ""
End Class

<Serializable()> Public Class csDtoUserAdminIntegratedSecurity
    Public Item() As csDtoUserAdminIntegratedSecurityItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserAdminIntegratedSecurityItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserAdminIntegratedSecurityItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserAdminItemLogonStatusItem
    Public ComputerName As String = ""
    Public LastLogon As Date
    Public ApplicationID As String = ""
End Class

<Serializable()> Public Class csDtoUserAdminItemLogonStatus
    Public Active As Boolean
    Public Item() As csDtoUserAdminItemLogonStatusItem
End Class

<Serializable()> Public Class csDtoCategoryFentenoItem
    Public ProductCode As String = ""
    Public TableCode As String = ""
    Public UniqueCode As String = ""
    Public SeedSQL As String = ""
    Public CombinationSQL As String = ""
    Public Version As String = ""
    Public Customised As Boolean
    Public ModifiedDate As Date
    Public Attributes As String = ""
End Class

<Serializable()> Public Class csDtoCategoryFentenoList
    Public Item() As csDtoCategoryFentenoItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoCategoryFentenoItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoCategoryFentenoItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoCategoryFieldItem
    Public CodePath As String = ""
    Public Code As String = ""
    Public DataType As csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE = csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
    Public TableCode As String = ""
    Public Description As String = ""
    Public Explanation As String = ""
    Public Length As Integer
    Public OptionalValue As Boolean
    Public Hidden As Boolean
    Public DefaultValueString As String = ""
    Public Validate As String = ""
    Public ValidateMessage As String = ""
End Class

<Serializable()> Public Class csDtoCategoryFieldList
    Public Item() As csDtoCategoryFieldItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoCategoryFieldItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoCategoryFieldItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoCategoryTableItem
    ''' <summary>
    ''' A header groups tables (and further headers) below it; a table carries its SQL and fields.
    ''' </summary>
    Public Enum LS_FENTENO_CATEGORY_TYPE
        IS_HEADER = 0
        IS_TABLE = 1
        Category = IS_HEADER
        Table = IS_TABLE
    End Enum
    Public Type As LS_FENTENO_CATEGORY_TYPE = LS_FENTENO_CATEGORY_TYPE.IS_HEADER
    Public Code As String = ""
    Public CodeUser As String = ""
    Public Description As String = ""
    Public Explanation As String = ""
    Public IsHidden As Boolean
    Public IsFact As Boolean
    Public IsDimension As Boolean
    Public DimensionCategory As String = ""
    Public FactCategory As String = ""
    Public Attributes As String = ""
    Public Alrivik As New csDtoCategoryFentenoList
    Public Fields As New csDtoCategoryFieldList
    Public Item() As csDtoCategoryTableItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoCategoryTableItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoCategoryTableItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoCategoryList
    Public Item() As csDtoCategoryTableItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoCategoryTableItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoCategoryTableItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserProfileProductMappingItem
    Public UserCode As String = ""
    Public UserName As String = ""
    Public SecurityEnabled As Boolean
    Public AdditionalOther As String = ""
    Public AdditionalPassword As String = ""
End Class

<Serializable()> Public Class csDtoUserProfileProductTableAccessItem
    Public CodeInternal As String = ""
    Public CodeUser As String = ""
End Class

<Serializable()> Public Class csDtoUserProfileProductTableAccessList
    Public Item() As csDtoUserProfileProductTableAccessItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserProfileProductTableAccessItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserProfileProductTableAccessItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserProfileProductViewsItem
    Public Code As String = ""
End Class

<Serializable()> Public Class csDtoUserProfileProductViewsList
    Public Item() As csDtoUserProfileProductViewsItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserProfileProductViewsItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserProfileProductViewsItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserProfileProductOptionGroupsItem
    Public ID As Integer
    Public Description As String = ""
    Public SubItemsIdList As String = ""
End Class

<Serializable()> Public Class csDtoUserProfileProductOptionGroupsList
    Public Item() As csDtoUserProfileProductOptionGroupsItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserProfileProductOptionGroupsItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserProfileProductOptionGroupsItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserProfileProductOptionsItem
    Public ID As Integer
    Public Description As String = ""
    Public State As Boolean
    Public GroupID As Integer
    ''' <summary>Set by the setup's (034) profile editors when they touch State.</summary>
    Public StateUpdate As Boolean
End Class

<Serializable()> Public Class csDtoUserProfileProductOptionsList
    Public Groups As New csDtoUserProfileProductOptionGroupsList
    Public Item() As csDtoUserProfileProductOptionsItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserProfileProductOptionsItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserProfileProductOptionsItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserProfileProductItem
    Public Code As String = ""
    Public FentenoCode As String = ""
    Public AlriVikubCode As String = ""
    Public Description As String = ""
    Public Enabled As Boolean
    Public Mapping As New csDtoUserProfileProductMappingItem
    Public SuppressTables As New csDtoUserProfileProductTableAccessList
    Public Views As New csDtoUserProfileProductViewsList
    Public TransLimit(5) As Integer
    Public Options As New csDtoUserProfileProductOptionsList
End Class

<Serializable()> Public Class csDtoUserProfileProductList
    Public Item() As csDtoUserProfileProductItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserProfileProductItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserProfileProductItem
        Return Item(Count - 1)
    End Function
End Class

<Serializable()> Public Class csDtoUserProfileSettingsItem
    Public VisionApps(139) As Boolean
    Public Products As New csDtoUserProfileProductList
End Class

<Serializable()> Public Class csDtoUserProfileItem
    Public Code As String = ""
    Public Description As String = ""
    Public Category As LS_USER_PROFILE_CATEGORY
    Public Settings As csDtoUserProfileSettingsItem
End Class

<Serializable()> Public Class csDtoUserProfileList
    Public Item() As csDtoUserProfileItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoUserProfileItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoUserProfileItem
        Return Item(Count - 1)
    End Function
End Class


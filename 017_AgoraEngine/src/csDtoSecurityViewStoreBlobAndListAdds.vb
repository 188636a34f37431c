' DTO item and list classes that the gateway (018) and the setup program (034) use and
' csDtoObjects/csDtoObjects2 lack: security views, server blobs, and the list helpers of the
' translation list and the user product mapping. Public fields as the web-service proxy copies
' (056) carry them.

''' <summary>
''' Whom a security view detail grants: one user code, or one user profile (group) code.
''' </summary>
Public Enum LS_SECURITY_VIEW_CATEGORY
    LS_SEC_VIEW_USER
    LS_SEC_VIEW_GROUP
End Enum

<Serializable()> Public Class csDtoSecurityViewDetailsItem
    Public Code As String = ""
    Public Category As LS_SECURITY_VIEW_CATEGORY
End Class

<Serializable()> Public Class csDtoSecurityViewDetailsList
    Public Item() As csDtoSecurityViewDetailsItem

    ''' <summary>
    ''' Appends a new item and returns it; an Item of Nothing means the list is empty.
    ''' </summary>
    Public Function Add() As csDtoSecurityViewDetailsItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoSecurityViewDetailsItem
        Return Item(Count - 1)
    End Function
End Class

''' <summary>
''' One security view: its name (Code), its bit position in the users' masks, whether it is the
''' administrator view (bit 1), and the users and user profiles it grants.
''' </summary>
<Serializable()> Public Class csDtoSecurityViewItem
    Public Code As String = ""
    Public BitPosition As Short
    Public IsAdmin As Boolean
    Public Details As New csDtoSecurityViewDetailsList
End Class

<Serializable()> Public Class csDtoSecurityViewList
    Public Item() As csDtoSecurityViewItem
End Class

''' <summary>
''' One object of the server blob store (lasAG_BLOB), keyed by Category and BlobID. FileName is
''' the file on this machine that holds the data, or the data itself when FileNameIsStringBuffer
''' is set, as the engine's BlobData* calls take them; Other is the caller's own number.
''' </summary>
<Serializable()> Public Class csDtoStoreServerBlobItem
    Public Category As Integer
    Public BlobID As Integer
    Public Other As Integer
    Public FileSize As Integer
    Public FileName As String = ""
    Public FileNameIsStringBuffer As Boolean
End Class

<Serializable()> Public Class csDtoStoreServerBlobList
    Public Item() As csDtoStoreServerBlobItem
End Class

Partial Public Class csDtoTranslateList
    ''' <summary>
    ''' Appends an item for the language key and returns it.
    ''' </summary>
    Public Function Add(ByVal LanguageKey As String) As csDtoTranslationItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoTranslationItem
        Item(Count - 1).Code = LanguageKey
        Return Item(Count - 1)
    End Function
End Class

Partial Public Class csDtoUserAdminProductMapping
    ''' <summary>
    ''' The user code the mapping belongs to; with each item's Code it makes the key
    ''' ("User.Product") of the item's additional password.
    ''' </summary>
    Public Code As String = ""
End Class

Partial Public Class csDtoLookupSelectionList
    ''' <summary>
    ''' Appends a new selection (Value(0) from, Value(1) to) and returns it.
    ''' </summary>
    Public Function Add() As csDtoLookupSelectionItem
        Dim Count As Integer
        If Item Is Nothing Then
            Count = 1
        Else
            Count = Item.Length + 1
        End If
        ReDim Preserve Item(Count - 1)
        Item(Count - 1) = New csDtoLookupSelectionItem
        ReDim Item(Count - 1).Value(1)
        Return Item(Count - 1)
    End Function
End Class

Partial Public Class csDtoQueryFilterList
    ''' <summary>
    ''' The filter at the array index, so that callers may write FilterList(i).
    ''' </summary>
    Default Public ReadOnly Property Filter(ByVal Index As Integer) As csDtoQueryFilterItem
        Get
            Return Item(Index)
        End Get
    End Property
End Class

Partial Public Class csDtoCategoryFentenoList
    ''' <summary>
    ''' The product whose category seed the list holds last.
    ''' </summary>
    Public CurrentFentenoCode As String = ""
End Class

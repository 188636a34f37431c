' The DTO sections that csDtoPublic creates and wires to the engine.

Public Class csDtoSystem
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Engine = pEngine
        Alchemy = pAlchemy
    End Sub
End Class

Public Class csDtoUserRemoteSecurity
    Public Enum LS_USER_REMOTE_SEC_CATEGORY
        ADMIN
        NORMAL
    End Enum
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Engine = pEngine
        Alchemy = pAlchemy
    End Sub
End Class

Public Class csDtoSecurityView
    Private Engine As csEnginePublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic)
        Engine = pEngine
    End Sub
End Class

Public Class csDtoProduct
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic
    Private Table As csDtoTable
    Private Language As csDtoLanguage

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic, ByRef pTable As csDtoTable, ByRef pLanguage As csDtoLanguage)
        Engine = pEngine
        Alchemy = pAlchemy
        Table = pTable
        Language = pLanguage
    End Sub
End Class

Public Class csDtoTable
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Engine = pEngine
        Alchemy = pAlchemy
    End Sub
End Class

Public Class csDtoLanguage
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Engine = pEngine
        Alchemy = pAlchemy
    End Sub

    ''' <summary>
    ''' The text of a language key in the current language, with %%1 to %%5 filled in.
    ''' </summary>
    Public Function TransMes(ByVal LanguageKey As String, ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As String, ByVal p5 As String) As String
        Return Engine.Language.TransMes(LanguageKey, p1, p2, p3, p4, p5)
    End Function

    ''' <summary>
    ''' A text whose @keys are translated in place.
    ''' </summary>
    Public Function TransMesPlus(ByVal LanguageKey As String) As String
        Return Engine.Language.TransMesPlus(LanguageKey)
    End Function

    ''' <summary>
    ''' Translates every key of the list (Code with its Parms) into Description, in the list's
    ''' language; the engine's own language is put back afterwards. Returns False on success.
    ''' </summary>
    Public Function TransKeysGet(ByRef pTransList As csDtoTranslateList) As Boolean
        Dim Current As LS_LANGUAGE = Engine.Language.Translation
        Dim P(4) As String
        Dim i As Integer
        If pTransList Is Nothing OrElse pTransList.Item Is Nothing Then Return False
        Try
            If pTransList.LangaugeId <> LS_LANGUAGE.USE_DEFAULT Then Engine.Language.Translation = pTransList.LangaugeId
            For Each Item As csDtoTranslationItem In pTransList.Item
                If Item Is Nothing Then Continue For
                For i = 0 To 4
                    P(i) = vbNullString
                    If Item.Parms IsNot Nothing AndAlso i <= UBound(Item.Parms) AndAlso Item.Parms(i) IsNot Nothing Then P(i) = Item.Parms(i).Value
                Next
                Item.Description = Engine.Language.TransMes(Item.Code, P(0), P(1), P(2), P(3), P(4))
            Next
        Finally
            Engine.Language.Translation = Current
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The languages of the engine (0 to MAX_COUNT) with their names and fonts; IdDefault is the
    ''' current language.
    ''' </summary>
    Public Function ListGet() As csDtoLanguageList
        Dim List As New csDtoLanguageList
        Dim Id As LS_LANGUAGE
        List.IdDefault = Engine.Language.CurrentDefaultTranslation
        ReDim List.Item(LS_LANGUAGE.MAX_COUNT)
        For Id = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.MAX_COUNT
            List.Item(Id) = New csDtoLanguageItem
            With List.Item(Id)
                .Index = CShort(Id)
                .Id = Id
                .Description = Engine.Language.WorldLanguageName(Id)
                .InternalDescription = Engine.Language.WorldLanguageSystemName(Id)
                .FontName = Engine.EngineBase.Lang.Item(Id).Font
                .FontNameFixedWidth = Engine.EngineBase.Lang.Item(Id).FontP
                .FontCharSet = Engine.Language.FormulaOneCharSet(Id)
            End With
        Next
        Return List
    End Function
End Class

Public Class csDtoTree
    Public Enum LS_TREE_NODE_CATEGORY
        IS_NORMAL
        IS_JOIN
        IS_JOIN_LOOKUP
        IS_GROUP_START
        IS_GROUP_END
        IS_SUPER_FIELD
        IS_HIERARCHY
        IS_UDO
        ' Names the query controls (011) use.
        FIELD = IS_NORMAL
        LS_TREE_NODE_CATEGORY_FIELDDETAIL_STACKGROUP = IS_GROUP_START
        LS_TREE_NODE_CATEGORY_FIELDDETAIL_STACKGROUP_EXIT = IS_GROUP_END
        FIELD_AG = 20
        FIELD_ETS = 21
        FIELD_PAR = 22
        LS_TREE_NODE_CATEGORY_TABLE = 23
        LS_TREE_NODE_CATEGORY_JOIN_HIERARCHY = 24
        LS_TREE_NODE_CATEGORY_LOOKUPFIELD_POPUP_VIEWER = 25
    End Enum
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic
    Private Query As csDtoQuery

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic, ByRef pQuery As csDtoQuery)
        Engine = pEngine
        Alchemy = pAlchemy
        Query = pQuery
    End Sub
End Class

Public Class csDtoTreeHierarchy
    Private Engine As csEnginePublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic)
        Engine = pEngine
    End Sub
End Class

Public Class csDtoField
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic
    Private Query As csDtoQuery

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic, ByRef pQuery As csDtoQuery)
        Engine = pEngine
        Alchemy = pAlchemy
        Query = pQuery
    End Sub
End Class

Public Class csDtoDictionary
    Private Engine As csEnginePublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic)
        Engine = pEngine
    End Sub

    ''' <summary>
    ''' The dictionary entries: one code, or every code for "" or "&lt;ALL&gt;". Each entry carries
    ''' its 16 descriptions (one per language).
    ''' </summary>
    Public Function ListGet(ByVal Code As String) As csDtoDictionaryList
        Dim List As New csDtoDictionaryList
        Dim Items As New List(Of csDtoDictionaryItem)
        Dim AllCodes As Boolean = (Code = "" Or Code = "<ALL>")

        If AllCodes Then
            ' The codes are read first: ItemGet finds each code on the same reader as the browse.
            Dim Codes As New List(Of String)
            If Engine.Dictionary.Find(Code) Then Return List
            Do While Not Engine.Dictionary.Eof
                Codes.Add(Engine.Dictionary.Code)
                Engine.Dictionary.MoveNext()
            Loop
            For Each EntryCode As String In Codes
                Items.Add(ItemGet(EntryCode))
            Next
        Else
            Items.Add(ItemGet(Code))
            If Items(0) Is Nothing Then Items.Clear()
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' One entry with its descriptions, or Nothing when the code is not in the dictionary.
    ''' </summary>
    Private Function ItemGet(ByVal Code As String) As csDtoDictionaryItem
        Dim Item As New csDtoDictionaryItem
        Dim Lang As LS_LANGUAGE

        Engine.Dictionary.Clear()
        If Engine.Dictionary.Find(Code) Then Return Nothing
        Item.Code = Engine.Dictionary.Code
        Item.Comment = Engine.Dictionary.Comment
        Item.CreatedBy = Engine.Dictionary.CreatedBy
        Item.UpdatedBy = Engine.Dictionary.UpdatedBy
        Item.Created = Engine.Dictionary.Created
        Item.Updated = Engine.Dictionary.Updated
        Item.Locked = (Engine.Dictionary.Locked <> 0)
        ReDim Item.Description(LS_LANGUAGE.MAX_COUNT)
        For Lang = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.MAX_COUNT
            Engine.Dictionary.ItemCurrentTransNo = Lang
            Item.Description(Lang) = Engine.Dictionary.ItemDescription
        Next
        Return Item
    End Function

    Public Function FindDescription(ByVal Code As String) As String
        Return Engine.Dictionary.FindDescription(Code)
    End Function

    ''' <summary>
    ''' Writes the entry (its comment, lock and descriptions) under its code. True when written.
    ''' </summary>
    Public Function Update(ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
        Dim Lang As LS_LANGUAGE

        Engine.Dictionary.Clear()
        With pDictionaryItem
            Engine.Dictionary.Code = .Code
            Engine.Dictionary.Comment = .Comment
            Engine.Dictionary.Locked = CShort(IIf(.Locked, 1, 0))
            Engine.Dictionary.Created = .Created
            Engine.Dictionary.Updated = Now
            If .Description IsNot Nothing Then
                For Lang = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.MAX_COUNT
                    If Lang > UBound(.Description) Then Exit For
                    Engine.Dictionary.ItemCurrentTransNo = Lang
                    Engine.Dictionary.ItemDescription = .Description(Lang)
                Next
            End If
        End With
        Return Not Engine.Dictionary.Update()
    End Function

    Public Function Delete(ByVal Code As String) As Boolean
        Engine.Dictionary.Delete(Code)
        Return True
    End Function

End Class

Public Class csDtoStore
    Private Engine As csEnginePublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic)
        Engine = pEngine
    End Sub
End Class

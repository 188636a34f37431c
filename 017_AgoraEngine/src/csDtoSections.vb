' The DTO sections that csDtoPublic creates and wires to the engine.

Public Class csDtoSystem
    ''' <summary>
    ''' Every public method reads engine state through this field, so Initialize must run first;
    ''' until it does, Engine is Nothing and any call fails with a NullReferenceException.
    ''' </summary>
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    ''' <summary>
    ''' Stores the references handed in. The objects are shared with the caller and the other
    ''' sections, not copied, so engine state changed elsewhere shows up here.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Engine = pEngine
        Alchemy = pAlchemy
    End Sub

    ''' <summary>
    ''' The serialisation state as the engine's serial check left it.
    ''' </summary>
    Public Function SerialisationDetailsGet() As csDtoSystemSerialisation
        ' Copies the engine's serialisation record field by field into a new object, so later
        ' changes to the engine record do not reach a DTO already returned.
        Dim Details As New csDtoSystemSerialisation
        With Engine.EngineBase.curSerialisation
            Details.Licensee = .Licensee
            Details.LicenseeNo = .LicenseeNo
            Details.ExpiryDate = .ExpiryDate
            Details.SoftwareSupplier = .SoftwareSupplier
            Details.ModeDemo = .DemoMode
            Details.ModeDeveloper = .DeveloperMode
            Details.IsInvalid = .SerialKeyInvalid
        End With
        Return Details
    End Function

    ''' <summary>
    ''' The engine assembly's version ("major.minor") and build ("build.revision").
    ''' </summary>
    Public Function AssemblyDetailsGet() As csDtoSystemAssembly
        ' The version comes from the assembly that declares csAgora. For example, a version of
        ' 4.2.1050.3 yields Version "4.2" and VersionBuild "1050.3".
        Dim Version As Version = GetType(csAgora).Assembly.GetName().Version
        Return New csDtoSystemAssembly With {.Version = Version.Major & "." & Version.Minor, .VersionBuild = Version.Build & "." & Version.Revision}
    End Function

    ''' <summary>
    ''' The data-link update folder of the server register (AGAUTOUPDATEDIR) and whether updates
    ''' from it are forced.
    ''' </summary>
    Public Function DataLinkUpdateSettingsGet() As csDtoSystemDataLinkSettings
        ' When the register entry is missing, Directory and ForceUpdate keep their defaults and
        ' IsValidDirectory comes out False.
        Dim Settings As New csDtoSystemDataLinkSettings
        With Engine.EngineBase
            ' ServerRegisterFind returns False when the entry is found, so the Not guards the read
            ' of curServerReg, which the find has just loaded.
            If Not .ServerRegisterFind(LS_SERVER_REG_AUTO_UPDATE_TAG) Then
                Settings.Directory = Trim(.curServerReg.Dtext1)
                ' Any nonzero Dlong counts as forced; DataLinkUpdateSettingsSet stores exactly 1
                ' or 0.
                Settings.ForceUpdate = (.curServerReg.Dlong <> 0)
            End If
        End With
        ' VB string comparison treats an unset Directory like "", so the short-circuit skips the
        ' file-system check for it. Otherwise the folder must exist on this machine at the moment
        ' of the call.
        Settings.IsValidDirectory = (Settings.Directory <> "" AndAlso IO.Directory.Exists(Settings.Directory))
        Return Settings
    End Function

    ''' <summary>
    ''' Stores the data-link update folder and its force flag. Returns True on success.
    ''' </summary>
    Public Function DataLinkUpdateSettingsSet(ByVal Settings As csDtoSystemDataLinkSettings) As Boolean
        ' The force flag goes into the numeric slot as 1 or 0 and the folder into the first text
        ' slot, the same places DataLinkUpdateSettingsGet reads. The commit returns True on
        ' failure, so Not turns it into this method's True-on-success.
        Return Not Engine.EngineBase.ServerRegisterCommit(LS_SERVER_REG_AUTO_UPDATE_TAG, CInt(IIf(Settings.ForceUpdate, 1, 0)), Settings.Directory, "", "", "", False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
    End Function
End Class

''' <summary>
''' Holds only the engine references set by Initialize, plus the category enum.
''' </summary>
Public Class csDtoUserRemoteSecurity
    Public Enum LS_USER_REMOTE_SEC_CATEGORY
        ''' <summary>
        ''' Implicit values: ADMIN is 0 and NORMAL is 1.
        ''' </summary>
        ADMIN
        NORMAL
        ' The name the setup's (034) tests use for a group that is not the system's.
        nonsystem = NORMAL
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

    ''' <summary>
    ''' The security views of the server register with their user profiles and users.
    ''' </summary>
    Public Function ListGet() As csDtoSecurityViewList
        ' ListGet walks the engine's shared SercurityView cursor from Find to Eof, and ItemGet
        ' reads whichever row the cursor is on. After the loop the cursor stands at Eof.
        Dim List As New csDtoSecurityViewList
        Dim Items As New List(Of csDtoSecurityViewItem)
        With Engine.SercurityView
            .Find()
            While Not .Eof
                Items.Add(ItemGet())
                .MoveNext()
            End While
        End With
        List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' The security view at this bit position; Nothing when there is none.
    ''' </summary>
    Public Function Find(ByVal BitPosition As Short) As csDtoSecurityViewItem
        ' Each lookup rebuilds the whole list from the engine, so it costs one full browse and
        ' leaves the engine cursor at Eof.
        For Each Item As csDtoSecurityViewItem In ListGet().Item
            If Item.BitPosition = BitPosition Then Return Item
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The security view with this code (its description); Nothing when there is none.
    ''' </summary>
    Public Function Find(ByVal Code As String) As csDtoSecurityViewItem
        For Each Item As csDtoSecurityViewItem In ListGet().Item
            ' The match ignores case and surrounding spaces, so " admin " finds a view stored as
            ' "ADMIN". The first match wins.
            If UCase(Trim(Item.Code)) = UCase(Trim(Code)) Then Return Item
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores a new security view at a free bit position (set on the item). Returns True on
    ''' success; ErrorMessage tells why not.
    ''' </summary>
    Public Function Create(ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        ' A code that already exists, in any case or spacing, is refused before any bit position
        ' is taken.
        If Find(pSecViewItem.Code) IsNot Nothing Then
            ErrorMessage = Engine.Language.TransMes("@DUPLICATE", pSecViewItem.Code, Nothing, Nothing, Nothing, Nothing)
            Return False
        End If
        ' The duplicate check above left the engine cursor at Eof. The browse is restarted before
        ' FreeBitPosition is asked, and its result is written back into the caller's item through
        ' ByRef.
        Engine.SercurityView.Find()
        pSecViewItem.BitPosition = Engine.SercurityView.FreeBitPosition()
        Return Commit(pSecViewItem, ErrorMessage)
    End Function

    ''' <summary>
    ''' Stores the security view at its bit position. Returns True on success.
    ''' </summary>
    Public Function Update(ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        ' Existence is checked by bit position only, so the code (description) stored at that
        ' position can be changed by this update.
        If Find(pSecViewItem.BitPosition) Is Nothing Then
            ErrorMessage = Engine.Language.TransMes("@NOT_FOUND", pSecViewItem.Code, Nothing, Nothing, Nothing, Nothing)
            Return False
        End If
        Return Commit(pSecViewItem, ErrorMessage)
    End Function

    Private Function Commit(ByVal pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        ' Both lists start with a placeholder at index 0 so that the engine receives arrays whose
        ' real entries run from 1, with a count of Count - 1. For example, two profiles and one
        ' user give a 3-element profile array with count 2 and a 2-element user array with count
        ' 1.
        Dim Profiles As New List(Of String) From {""}
        Dim Users As New List(Of String) From {""}
        If pSecViewItem.Details IsNot Nothing AndAlso pSecViewItem.Details.Item IsNot Nothing Then
            For Each Detail As csDtoSecurityViewDetailsItem In pSecViewItem.Details.Item
                ' Only LS_SEC_VIEW_GROUP details become profiles; a detail of any other category
                ' is sent as a user name.
                If Detail.Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP Then Profiles.Add(Detail.Code) Else Users.Add(Detail.Code)
            Next
        End If
        Try
            ' Whatever the engine throws is turned into a False result, and its message is handed
            ' back through ErrorMessage.
            Engine.SercurityView.Commit(pSecViewItem.BitPosition, pSecViewItem.Code, Profiles.ToArray(), CShort(Profiles.Count - 1), Users.ToArray(), CShort(Users.Count - 1))
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes the security view at this bit position. Returns True when it was there.
    ''' </summary>
    Public Function Delete(ByVal BitPosition As Short) As Boolean
        ' Returns False without touching the engine when nothing sits at that position.
        If Find(BitPosition) Is Nothing Then Return False
        Engine.SercurityView.Delete(BitPosition)
        Return True
    End Function

    ''' <summary>
    ''' Resolves the code the same way as Find(Code), ignoring case and spaces, then deletes by the
    ''' bit position found.
    ''' </summary>
    Public Function Delete(ByVal Code As String) As Boolean
        Dim Item As csDtoSecurityViewItem = Find(Code)
        If Item Is Nothing Then Return False
        Return Delete(Item.BitPosition)
    End Function

    ''' <summary>
    ''' Reads the row the engine cursor currently stands on, so it is only meaningful inside
    ''' ListGet's loop. Profiles come first and users after, both read 1-based, matching the layout
    ''' Commit sends.
    ''' </summary>
    Private Function ItemGet() As csDtoSecurityViewItem
        Dim Item As New csDtoSecurityViewItem
        Dim Details As New List(Of csDtoSecurityViewDetailsItem)
        Dim i As Short
        Dim View As csSercurityView = Engine.SercurityView
        With View
            ' RTrim removes the trailing padding of the stored description, so codes compare
            ' cleanly in Find.
            Item.Code = RTrim(.Description)
            Item.BitPosition = .BitPosition
            Item.IsAdmin = .IsAdmin
            For i = 1 To .UserProfileCount
                Details.Add(New csDtoSecurityViewDetailsItem With {.Code = View.UserProfile(i), .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP})
            Next
            For i = 1 To .UserNameCount
                Details.Add(New csDtoSecurityViewDetailsItem With {.Code = View.UserName(i), .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER})
            Next
        End With
        Item.Details.Item = Details.ToArray()
        Return Item
    End Function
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

    ''' <summary>
    ''' The products of the engine's connection list: only the enabled ones when
    ''' ActiveConnectionsOnly, without sub-connections when RemoveSubConnections.
    ''' </summary>
    Public Function ListGet(Optional ByVal GetIcons As Boolean = False, Optional ByVal BeforeLogonMode As Boolean = False, Optional ByVal ActiveConnectionsOnly As Boolean = False, Optional ByVal RemoveSubConnections As Boolean = False) As csDtoProductList
        ' The connection list is a shared engine cursor; ItemGet reads the row it currently stands
        ' on.
        Dim List As New csDtoProductList
        Dim Items As New List(Of csDtoProductItem)
        With Engine.Connection
            ' "<ALL>" with 0 restarts the browse over every connection before filtering.
            .ListFind("<ALL>", 0)
            While Not .ListEof
                ' A row is kept when it is enabled or the filter is off, and it is not a
                ' sub-connection being removed. For example, with ActiveConnectionsOnly True and
                ' RemoveSubConnections False, a disabled connection is skipped and an enabled
                ' sub-connection is kept.
                If (.ListEnabled Or Not ActiveConnectionsOnly) And Not (RemoveSubConnections And .ListIsSubConnection) Then Items.Add(ItemGet())
                .ListMoveNext()
            End While
        End With
        List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' The product of the connection list with this code (a sub-connection as "CODE:SUB"); Nothing
    ''' when there is none.
    ''' </summary>
    Public Function Find(ByVal ProductCode As String, Optional ByVal GetIcons As Boolean = False) As csDtoProductItem
        ' IsValid leaves the connection cursor on the matching row, and ItemGet reads that row. No
        ' engine call may come between the two.
        If Not IsValid(ProductCode) Then Return Nothing
        Return ItemGet()
    End Function

    ''' <summary>
    ''' True when the code is a product of the connection list; the list then stands on it.
    ''' </summary>
    Public Function IsValid(ByVal ProductCode As String) As Boolean
        With Engine.Connection
            .ListFind("<ALL>", 0)
            While Not .ListEof
                ' The Boolean argument is True exactly when the searched code contains a colon. A
                ' "CODE:SUB" search is therefore compared with ListProductCode(True), the form
                ' ItemGet stores as Code, and a plain code with ListProductCode(False), stored as
                ' FentenoCode. Only the searched code is trimmed; case is ignored on both sides.
                If UCase(.ListProductCode(InStr(ProductCode, ":") <> 0)) = UCase(Trim(ProductCode)) Then Return True
                .ListMoveNext()
            End While
        End With
        Return False
    End Function

    ''' <summary>
    ''' Copies the current connection row, its module list included. Modules are read 1 to
    ''' ListModuleCount on the same row.
    ''' </summary>
    Private Function ItemGet() As csDtoProductItem
        Dim Item As New csDtoProductItem
        With Engine.Connection
            Item.Code = .ListProductCode(True)
            Item.FentenoCode = .ListProductCode(False)
            Item.AlriVikubCode = .ListProductSubCode
            ' The stored description may hold @keys; TransMesPlus renders them in the engine's
            ' current language.
            Item.Description = Engine.Language.TransMesPlus(.ListProductDescription)
            Item.Version = .ListVersion
            Item.IsVisible = .ListVisible
            Item.IsPrimary = .ListUseAsPrimary
            Item.Connection.IsSubConnection = .ListIsSubConnection
            Item.Connection.Databse = .ListDatabase
            Item.Connection.DSN = .ListDSN
            Item.Connection.UserName = .ListUserID
            Item.Connection.ConnectionStringDisplay = .ListConnectionStringDisplay
            ' The serial modules of the connection as the engine holds them (numbered from 1), with
            ' one application entry per LS_APPLICATION code 0 To its highest.
            Dim Modules As New List(Of csDtoProductModuleItem)
            For no As Short = 1 To .ListModuleCount
                Dim M As New csDtoProductModuleItem
                M.FentenoCode = Item.FentenoCode
                M.ModuleId = CShort(.ListModuleId(no))
                M.Description = .ListModuleDescription(no)
                M.SerialKey = .ListModuleSerialKey(no)
                M.SerialKeyInvalid = .ListModuleSerialKeyIsInvalid(no)
                M.ExpiryDate = .ListModuleExpiryDate(no)
                M.SoftwareSupplier = .ListModuleSoftwareSupplier(no)
                M.AuthorProductRegistration = .ListModuleAuthorProductRegistration(no)
                M.UserConcurrentMode = .ListModuleUserConcurrentMode(no)
                M.UserAllocSuppress = .ListModuleUserAllocSuppress(no)
                M.UserAllocUnlimited = .ListModuleUserAllocUnlimited(no)
                M.Attributes = .ListModuleAttributes(no)
                M.MapsToApplication = .ListModuleMapsToApplication(no)
                M.Licensee = .ListModuleLicensee(no)
                M.LicenseeNo = .ListModuleLicenseeNo(no)
                M.BrandID = .ListModuleBrandID(no)
                M.WarningNoOfDays = .ListModuleWarningNoOfDays(no)
                M.AccessDenied = .ListModuleAccessDenied(no)
                M.Expired = .ListModuleExpired(no)
                M.ExpiresSoon = .ListModuleExpiresSoon(no)
                M.ExpiresSoonDays = .ListModuleExpiresSoonDays(no)
                ' ReDim to LS_APPLICATION_HIGHEST gives HIGHEST + 1 slots, one for each
                ' application code from 0, each filled below.
                ReDim M.Application(csEngineConstants.LS_APPLICATION_HIGHEST)
                For App As Integer = 0 To csEngineConstants.LS_APPLICATION_HIGHEST
                    M.Application(App) = New csDtoProductModuleAppItem
                    M.Application(App).UserMax = .ListModuleUserMax(no, CType(App, csEngineConstants.LS_APPLICATION))
                    M.Application(App).UserCurrent = .ListModuleUserCurrent(no, CType(App, csEngineConstants.LS_APPLICATION))
                    M.Application(App).ExpiryDate = .ListModuleAppExpiryDate(no, CType(App, csEngineConstants.LS_APPLICATION))
                Next
                ' The array has slots 0 to 39. Slot 0 is never filled, and slots above the enum
                ' limit keep their default value.
                ReDim M.SubModuleEnabled(39)
                ' Math.Min caps the loop at 39, so an enum value above 39 can never index past the
                ' array.
                For Index As Integer = 1 To Math.Min(39, CInt(csEngineConstants.LS_SERIAL_SUBMODULE.SERIAL_SUBMODULE_INDUSTRY_SECTOR_GROUPS_16))
                    M.SubModuleEnabled(Index) = .ListModuleSubModuleEnabled(no, CType(Index, csEngineConstants.LS_SERIAL_SUBMODULE))
                Next
                Modules.Add(M)
            Next
            Item.Modules.Item = Modules.ToArray()
        End With
        Return Item
    End Function
End Class

Public Class csDtoTable
    Private Engine As csEnginePublic
    Private Alchemy As csAlchemyPublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)
        Engine = pEngine
        Alchemy = pAlchemy
    End Sub

    ''' <summary>
    ''' The tables of a product's definition; Nothing when the product is not found.
    ''' </summary>
    Public Function ListGet(ByVal ProductCode As String) As csDtoTableList
        ' Table numbers run from 1 in the definition but from 0 in the list, so table t lands in
        ' Item(t - 1). For example, table 3 goes to Item(2).
        Dim List As New csDtoTableList
        Dim t As Integer
        With Alchemy.AlchemyBase
            ' AlchemyProductFind returns True when the product is not found. On success it sets
            ' gProductCurrent, which the lines below use to index the global curAlchemyDef.
            If .AlchemyProductFind(ProductCode, True) Then Return Nothing
            ' With a TableCount of 0 this ReDim produces an empty array, the loop does not run,
            ' and an empty list is returned rather than Nothing.
            ReDim List.Item(curAlchemyDef.Product(.gProductCurrent).TableCount - 1)
            For t = 1 To curAlchemyDef.Product(.gProductCurrent).TableCount
                With curAlchemyDef.Product(.gProductCurrent).Table(t)
                    List.Item(t - 1) = New csDtoTableItem
                    List.Item(t - 1).CodeInternal = .InternalCode
                    List.Item(t - 1).CodeEndUser = .UserCode
                    List.Item(t - 1).Description = .Description
                    List.Item(t - 1).DecriptionExtended = .ExtendedDesc
                    List.Item(t - 1).SqlTableName = .SqlTableName
                    ' Access-denied tables are still listed and are only marked as not visible.
                    List.Item(t - 1).Visible = Not .AccessDenied
                    List.Item(t - 1).FilterGroup = .FilterGroup
                    List.Item(t - 1).FactCategory = .FactCategory
                    List.Item(t - 1).DimensionCategory = .DimensionCategory
                    ' A table counts as a fact or a dimension purely by having a non-empty
                    ' category, so one table can be both.
                    List.Item(t - 1).IsFact = (.FactCategory <> "")
                    List.Item(t - 1).IsDimension = (.DimensionCategory <> "")
                End With
            Next
        End With
        Return List
    End Function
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
        ' The current language is saved so that the Finally block can put it back even when a
        ' translation throws.
        Dim Current As LS_LANGUAGE = Engine.Language.Translation
        Dim P(4) As String
        Dim i As Integer
        ' A Nothing list or item array returns at once, without touching the engine language.
        If pTransList Is Nothing OrElse pTransList.Item Is Nothing Then Return False
        Try
            ' USE_DEFAULT keeps whichever language is current; any other Id switches the engine
            ' for the length of the loop.
            If pTransList.LangaugeId <> LS_LANGUAGE.USE_DEFAULT Then Engine.Language.Translation = pTransList.LangaugeId
            For Each Item As csDtoTranslationItem In pTransList.Item
                If Item Is Nothing Then Continue For
                ' Exactly five parameters are passed. Missing, short or Nothing Parms entries
                ' become vbNullString, and entries beyond index 4 are ignored.
                For i = 0 To 4
                    P(i) = vbNullString
                    If Item.Parms IsNot Nothing AndAlso i <= UBound(Item.Parms) AndAlso Item.Parms(i) IsNot Nothing Then P(i) = Item.Parms(i).Value
                Next
                Item.Description = Engine.Language.TransMes(Item.Code, P(0), P(1), P(2), P(3), P(4))
            Next
        Finally
            ' Restores the saved language, whatever happened above. An engine exception still
            ' reaches the caller, because there is no Catch.
            Engine.Language.Translation = Current
        End Try
        ' Returns False on every path, including the early return above. The translations come
        ' back in each item's Description through the ByRef list.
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
        ' Slots run 0 to MAX_COUNT, and each language is stored at the index equal to its enum
        ' value.
        ReDim List.Item(LS_LANGUAGE.MAX_COUNT)
        For Id = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.MAX_COUNT
            List.Item(Id) = New csDtoLanguageItem
            With List.Item(Id)
                .Index = CShort(Id)
                .Id = Id
                .Description = Engine.Language.WorldLanguageName(Id)
                .InternalDescription = Engine.Language.WorldLanguageSystemName(Id)
                ' Fonts come from the engine base's language table, with Font as the normal font
                ' and FontP as the fixed-width font.
                .FontName = Engine.EngineBase.Lang.Item(Id).Font
                .FontNameFixedWidth = Engine.EngineBase.Lang.Item(Id).FontP
                .FontCharSet = Engine.Language.FormulaOneCharSet(Id)
            End With
        Next
        Return List
    End Function
End Class

Public Class csDtoTree
    ''' <summary>
    ''' IS_NORMAL to IS_UDO take the implicit values 0 to 7. The aliases reuse values 0, 3 and 4,
    ''' and the explicit values 20 to 25 stay clear of that range.
    ''' </summary>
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
    ''' <summary>
    ''' Holds the engine references and the query section set by Initialize; no other members.
    ''' </summary>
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

    ''' <summary>
    ''' The node of the hierarchy (lasAG_HTREE); Nothing when there is none.
    ''' </summary>
    Public Function Find(ByVal Category As Integer, ByVal NodeID As Integer) As csDtoTreeHierarchyItem
        ' TreeFind returns True when the node is missing. On success it loads curHTree, which
        ' ItemGet copies.
        If Engine.EngineBase.TreeFind(Category, NodeID, False) Then Return Nothing
        Return ItemGet()
    End Function

    ''' <summary>
    ''' The nodes under ParentID.
    ''' </summary>
    Public Function FindChildren(ByVal Category As Integer, ByVal ParentID As Integer) As csDtoTreeHierarchyList
        Dim List As New csDtoTreeHierarchyList
        Dim Items As New List(Of csDtoTreeHierarchyItem)
        Dim Ids() As Integer = Nothing
        Dim Count As Integer
        ' The engine fills Ids from index 1 and sets Count, so the loop below reads Ids(1) to
        ' Ids(Count).
        Engine.EngineBase.TreeFindChildren(Category, ParentID, Ids, Count)
        For i As Integer = 1 To Count
            ' Each lookup reloads curHTree, so curHTree ends on the last child found. A child
            ' whose row can no longer be found is left out rather than returned as Nothing.
            Dim Item As csDtoTreeHierarchyItem = Find(Category, Ids(i))
            If Item IsNot Nothing Then Items.Add(Item)
        Next
        List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' The nodes that share the parent ParentID (its children).
    ''' </summary>
    Public Function FindSiblings(ByVal Category As Integer, ByVal ParentID As Integer) As csDtoTreeHierarchyList
        ' A node's siblings are found by passing its own ParentID. The result therefore includes
        ' that node as well.
        Return FindChildren(Category, ParentID)
    End Function

    ''' <summary>
    ''' Stores the nodes as new nodes; each item gets its NodeID. Returns True on success.
    ''' </summary>
    Public Function Add(ByRef List As csDtoTreeHierarchyList) As Boolean
        ' An empty or Nothing list counts as success without any engine call.
        If List Is Nothing OrElse List.Item Is Nothing Then Return True
        Try
            For Each Item As csDtoTreeHierarchyItem In List.Item
                ' ItemSet loads curHTree first, and TreeInsert then stores it and returns the new
                ' id. If a later item throws, the items inserted before it stay stored with their
                ' NodeIDs set.
                ItemSet(Item)
                Item.NodeID = Engine.EngineBase.TreeInsert()
            Next
        Catch ex As Exception
            Engine.EngineBase.SystemWarning("TreeHierarchy.Add", ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Stores the nodes over their rows. Returns True on success.
    ''' </summary>
    Public Function Update(ByRef List As csDtoTreeHierarchyList) As Boolean
        ' An empty or Nothing list counts as success.
        If List Is Nothing OrElse List.Item Is Nothing Then Return True
        For Each Item As csDtoTreeHierarchyItem In List.Item
            ItemSet(Item)
            ' NodeID must be set after ItemSet, because ItemSet calls TreeClear, which resets
            ' curHTree.
            Engine.EngineBase.curHTree.NodeID = Item.NodeID
            ' TreeUpdate returns True on failure. The loop stops at the first failure, and the
            ' items before it remain updated.
            If Engine.EngineBase.TreeUpdate() Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Deletes the nodes. Returns True on success.
    ''' </summary>
    Public Function Delete(ByRef List As csDtoTreeHierarchyList) As Boolean
        Dim Ok As Boolean = True
        If List Is Nothing OrElse List.Item Is Nothing Then Return True
        For Each Item As csDtoTreeHierarchyItem In List.Item
            ' Every item is attempted even after a failure; Ok only records whether any deletion
            ' failed.
            If Engine.EngineBase.TreeDelete(Item.Category, Item.NodeID) Then Ok = False
        Next
        Return Ok
    End Function

    ''' <summary>
    ''' Deletes every node of the category. Returns True on success.
    ''' </summary>
    Public Function DeleteAll(ByVal Category As Integer) As Boolean
        ' A NodeID of -1 is the form this call uses for the whole category. Not turns the engine's
        ' True-on-failure into True-on-success.
        Return Not Engine.EngineBase.TreeDelete(Category, -1)
    End Function

    Private Sub ItemSet(ByVal Item As csDtoTreeHierarchyItem)
        With Engine.EngineBase
            ' TreeClear comes first so that curHTree fields not set here, such as NodeID and the
            ' modified stamps, do not carry over from the previous row.
            .TreeClear()
            .curHTree.Category = Item.Category
            .curHTree.ParentID = Item.ParentID
            .curHTree.NodeType = Item.NodeType
            .curHTree.NodeSubType = Item.NodeSubType
            .curHTree.Code = Item.Code
            .curHTree.Title = Item.Title
            .curHTree.Comments = Item.Comments
            .curHTree.LinkID(1) = Item.Link1ID
            .curHTree.LinkID(2) = Item.Link2ID
            .curHTree.Other = Item.Other
            ' The DTO keeps Locked as a number, and any nonzero value locks the node. ItemGet maps
            ' it back to exactly 1 or 0.
            .curHTree.Locked = (Item.Locked <> 0)
            .curHTree.Password = Item.Password
            .curHTree.Other2 = Item.Other2
        End With
    End Sub

    Private Function ItemGet() As csDtoTreeHierarchyItem
        Dim Item As New csDtoTreeHierarchyItem
        With Engine.EngineBase.curHTree
            Item.Category = .Category
            Item.NodeID = .NodeID
            Item.ParentID = .ParentID
            Item.NodeType = .NodeType
            Item.NodeSubType = .NodeSubType
            Item.Code = .Code
            Item.Title = .Title
            Item.Comments = .Comments
            Item.Link1ID = .LinkID(1)
            Item.Link2ID = .LinkID(2)
            Item.Other = .Other
            Item.ModifiedBy = .ModifiedBy
            Item.Modified = .Modified
            Item.Locked = CShort(IIf(.Locked, 1, 0))
            Item.Password = .Password
            Item.Other2 = .Other2
        End With
        ' The CRC check runs on the row just copied from curHTree, so it must follow the TreeFind
        ' that loaded it.
        Item.InvalidCRC = Not Engine.EngineBase.TreeIsCRCValid()
        Return Item
    End Function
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
    ''' <summary>
    ''' Every method goes through the engine's single Dictionary object, whose cursor and
    ''' current-record fields are shared between calls.
    ''' </summary>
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
        ' VB compares an unset Code equal to "", so Nothing also selects every code.
        Dim AllCodes As Boolean = (Code = "" Or Code = "<ALL>")

        If AllCodes Then
            ' The codes are read first: ItemGet finds each code on the same reader as the browse.
            Dim Codes As New List(Of String)
            ' Find returns True on failure. When the browse cannot start, an empty list comes back
            ' with Item left unset.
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
            ' An unknown single code yields an empty list, not a list holding Nothing.
            If Items(0) Is Nothing Then Items.Clear()
        End If
        ' Item is only assigned when something was found, so callers see it unset rather than as
        ' an empty array.
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' One entry with its descriptions, or Nothing when the code is not in the dictionary.
    ''' </summary>
    Private Function ItemGet(ByVal Code As String) As csDtoDictionaryItem
        Dim Item As New csDtoDictionaryItem
        Dim Lang As LS_LANGUAGE

        ' Clear resets the record before the lookup, so no field of an earlier entry can leak into
        ' this one.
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
        ' Each description is read by first selecting the language with ItemCurrentTransNo and
        ' then reading ItemDescription. For example, setting ItemCurrentTransNo to ENGLISH makes
        ' ItemDescription return the English text.
        For Lang = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.MAX_COUNT
            Engine.Dictionary.ItemCurrentTransNo = Lang
            Item.Description(Lang) = Engine.Dictionary.ItemDescription
        Next
        Return Item
    End Function

    Public Function FindDescription(ByVal Code As String) As String
        ' Passes straight through to the engine's own lookup of a single description.
        Return Engine.Dictionary.FindDescription(Code)
    End Function

    ''' <summary>
    ''' Writes the entry (its comment, lock and descriptions) under its code. True when written.
    ''' </summary>
    Public Function Update(ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
        Dim Lang As LS_LANGUAGE

        ' Clear starts from a blank record, so only the fields set below are written. CreatedBy
        ' and UpdatedBy are not set here.
        Engine.Dictionary.Clear()
        With pDictionaryItem
            Engine.Dictionary.Code = .Code
            Engine.Dictionary.Comment = .Comment
            Engine.Dictionary.Locked = CShort(IIf(.Locked, 1, 0))
            Engine.Dictionary.Created = .Created
            ' Updated is always stamped with the local time of this call, whatever the item holds;
            ' Created is taken from the item.
            Engine.Dictionary.Updated = Now
            If .Description IsNot Nothing Then
                For Lang = LS_LANGUAGE.ENGLISH To LS_LANGUAGE.MAX_COUNT
                    ' A shorter array writes only the languages it covers. For example, an array
                    ' with upper bound 2 sets languages up to 2 and leaves the rest as Clear left
                    ' them.
                    If Lang > UBound(.Description) Then Exit For
                    Engine.Dictionary.ItemCurrentTransNo = Lang
                    Engine.Dictionary.ItemDescription = .Description(Lang)
                Next
            End If
        End With
        ' Dictionary.Update returns True on failure, so Not gives True when the entry was written.
        Return Not Engine.Dictionary.Update()
    End Function

    Public Function Delete(ByVal Code As String) As Boolean
        ' Returns True in every case; the engine call's outcome is not examined.
        Engine.Dictionary.Delete(Code)
        Return True
    End Function

End Class

Public Class csDtoStore
    ''' <summary>
    ''' Holds only the engine reference set by Initialize.
    ''' </summary>
    Private Engine As csEnginePublic

    Friend Sub Initialize(ByRef pEngine As csEnginePublic)
        Engine = pEngine
    End Sub
End Class

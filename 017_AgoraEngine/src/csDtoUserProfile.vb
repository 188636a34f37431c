''' <summary>
''' Maps stored user profiles to and from transfer objects: it lists, loads, creates, updates and
''' deletes them through the engine's user, connection and server-register services. Initialize must
''' run first, since every other method reads the Engine and Alchemy fields it sets. Find fills the
''' profile header and category, then _UserProfileTransfer walks the connection list and builds one
''' product item per connection that is neither primary nor an extension; each item gets its
''' mapping, suppressed tables, views and transaction limits, and enabled products also get options
''' from _UserProfileTransferOptions. Create and Update both go through _TransferCommit, which
''' validates the item, commits the header and 140 access grants, then writes each product back by
''' matching its code to a connection. Product passwords stay protected by _DataProtect while they
''' sit in the item, and _DataUnProtect restores them before they are stored.
''' </summary>
Public Class csDtoUserProfile
    ''' <summary>
    ''' Both this and Alchemy stay Nothing until Initialize runs, and every other method
    ''' dereferences them.
    ''' </summary>
    Private Engine As Agora.Engine.csEnginePublic
    Private Alchemy As Agora.Engine.csAlchemyPublic

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Must be called after construction and before Find, ListGet, Create, Update or Delete.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngine As Agora.Engine.csEnginePublic, ByRef pAlchemy As Agora.Engine.csAlchemyPublic)
        Alchemy = pAlchemy
        Engine = pEngine
    End Sub
#Region "Data Protect"
    ''' <summary>
    ''' The key is the trimmed ProfileCode, the admin key and the current session id, joined by
    ''' dots. Callers pass profile code &amp; "." &amp; product code as ProfileCode, so for profile
    ''' SALES and product P1 the key begins SALES.P1. _DataUnProtect builds the same key. A value
    ''' protected during Find is therefore read back only while the profile code, product code,
    ''' admin key and session id are all unchanged.
    ''' </summary>
    Private Function _DataProtect(ByVal ProfileCode As String, ByVal AdminKey As String, ByVal Buffer As String) As String
        Dim Key As String

        Key = Trim(ProfileCode) + "." + AdminKey + "." + Engine.System.SessionId
        Return Engine.Library.EncryptTripleDES(Key, Buffer)
    End Function
    Private Function _DataUnProtect(ByVal ProfileCode As String, ByVal AdminKey As String, ByVal Buffer As String) As String
        Dim Key As String

        Key = Trim(ProfileCode) + "." + AdminKey + "." + Engine.System.SessionId
        Return Engine.Library.DecryptTripleDES(Key, Buffer)
    End Function
#End Region
#Region "User Profile Backend"
    ''' <summary>
    ''' Fills one product item's option groups and options from the control tags. UserOptions holds
    ''' one flag character per option position, in the form _TransferCommit writes. Returns False
    ''' when the product can't be selected or when anything throws.
    ''' </summary>
    Private Function _UserProfileTransferOptions( _
                ByRef UserProfileProductItem As Agora.Engine.csDtoUserProfileProductItem, _
                ByVal UserOptions As String _
                ) As Boolean
        Dim Option_ As Agora.Engine.csDtoUserProfileProductOptionsItem
        Dim OptionGroup_ As Agora.Engine.csDtoUserProfileProductOptionGroupsItem

        Dim trec As String
        Dim idCont As Integer

        Dim idHasGroup As Boolean
        Dim i As Short

        idHasGroup = False
        idCont = 0
        Try
            ' If either call returns True, the method returns False and no options are added.
            If Alchemy.Product.Check(UserProfileProductItem.Code) Then Return False
            If Alchemy.Product.Find(UserProfileProductItem.Code) Then Return False

            'FIRST LOAD!... Key Groups.
            Alchemy.ControlTags.FindUserOptions(0, True)
            ' Groups are read before options because each option's GroupID is looked up in the
            ' list built here. idHasGroup records whether any group exists.
            While Not Alchemy.ControlTags.Eof
                idHasGroup = True
                trec = "??"
                Try
                    trec = Alchemy.ControlTags.SubItemValue(2)
                    Alchemy.ControlTags.ResolveBuffer(trec)
                    trec = Engine.Language.TransMesPlus(Alchemy.Product.TransMes(trec))
                Catch ex As Exception
                    ' A description that can't be resolved or translated falls back to ?? plus the
                    ' option index, e.g. ??12, so one bad tag doesn't stop the load.
                    trec = "??" & Alchemy.ControlTags.UserOptionIndex
                End Try
                OptionGroup_ = UserProfileProductItem.Options.Groups.Add
                OptionGroup_.Description = trec
                ' The id list is wrapped in commas so that an exact ,NN, search can't match part
                ' of a longer id.
                OptionGroup_.SubItemsIdList = "," & Alchemy.ControlTags.SubItemValue(1) & ","
                idCont = idCont + 1
                ' Group IDs are numbered from 1 in read order, leaving 0 to mean that an option
                ' has no group.
                OptionGroup_.ID = idCont

                Alchemy.ControlTags.MoveNext()
            End While
            'NEXT LOAD!... Enabled Options.
            Alchemy.ControlTags.FindUserOptions(0, False)
            While Not Alchemy.ControlTags.Eof
                trec = "??"
                Try
                    trec = Alchemy.ControlTags.SubItemValue(2)
                    Alchemy.ControlTags.ResolveBuffer(trec)
                    trec = Engine.Language.TransMesPlus(Alchemy.Product.TransMes(trec))
                Catch ex As Exception
                    trec = "??" & Alchemy.ControlTags.UserOptionIndex
                End Try

                Option_ = UserProfileProductItem.Options.Add
                ' The ID is the option's position in UserOptions. The same index reads its flag
                ' below, and _TransferCommit writes the flag back there.
                Option_.ID = Alchemy.ControlTags.UserOptionIndex
                Option_.Description = trec

                ' The flag at the option's position decides its state. X takes the tag default
                ' (SubItemValue(1) equal to 1), Y forces it on, and anything else turns it off,
                ' including the empty result when the index lies past the string's end. E.g.
                ' UserOptions XNY with index 3 gives True.
                Select Case UCase(Mid(UserOptions, Alchemy.ControlTags.UserOptionIndex, 1))
                    Case "X" : Option_.State = Trim(Alchemy.ControlTags.SubItemValue(1)) = "1"
                    Case "Y" : Option_.State = True
                    Case Else : Option_.State = False
                End Select
                Option_.GroupID = 0

                If idHasGroup Then
                    Dim xidList As String
                    ' The option joins the first group whose list holds its two-digit ID. For ID 7
                    ' the search text is ,07, inside ,,03,07,, (the stored list wrapped again), so
                    ' GroupID takes that group's ID. With no match it stays 0.
                    For i = 0 To UBound(UserProfileProductItem.Options.Groups.Item)
                        xidList = "," & UserProfileProductItem.Options.Groups.Item(i).SubItemsIdList & ","
                        If InStr(xidList, ("," & Format(Option_.ID, "00") & ",")) Then
                            Option_.GroupID = UserProfileProductItem.Options.Groups.Item(i).ID
                            Exit For
                        End If
                    Next
                End If

                Alchemy.ControlTags.MoveNext()
            End While

        Catch ex As Exception
            ' Options and groups added before the error stay in the product item.
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds the Settings of a profile the engine is already positioned on. It copies the 140 app
    ''' grants, then adds product items from the connection list. An error is shown in the warning
    ''' window and leaves Settings partly filled.
    ''' </summary>
    Private Sub _UserProfileTransfer( _
                        ByRef UserProfileItem As Agora.Engine.csDtoUserProfileItem _
                        )

        Dim UserCode As String
        Dim UserName As String
        Dim AdditionalPassword As String
        Dim AdditionalOther As String

        Dim SecurityEnabled As Boolean
        Dim SuppressList As String
        Dim SuppressListCode As String
        Dim TransLimit() As Integer
        Dim ViewList As String

        Dim myADMINKEY As String
        Dim Options As String

        UserCode = ""
        UserName = ""
        AdditionalOther = ""
        AdditionalPassword = ""
        SuppressListCode = ""
        SuppressList = ""
        ViewList = ""
        ' Six limits, indexes 0 to 5, matching the copy loop below and the array _TransferCommit
        ' rebuilds.
        ReDim TransLimit(5)
        Options = ""

        Dim i As Short

        Try
            'Load Settings Apps!.
            UserProfileItem.Settings = New Agora.Engine.csDtoUserProfileSettingsItem
            With UserProfileItem
                ' Grants 0 to 139 come from the engine's current profile, which ProfileFind in
                ' Find selected.
                For i = 0 To 139
                    .Settings.VisionApps(i) = Engine.User.ProfileGrantsAccessTo(i)
                Next
            End With

            myADMINKEY = Engine.EngineBase.UserAdminKeyGet

            'Force Load!...Backend.
            Engine.Connection.ListFind("", 0)
            ' ListFind with an empty key starts the connection list from its beginning.
            ' _TransferCommit walks the list the same way to turn product codes back into a
            ' ListIndex.
            While Not Engine.Connection.ListEof
                ' Primary and extension connections get no product item. If every connection is
                ' skipped, Products has no items, which _TransferCommit treats as an empty list.
                If Engine.Connection.ListUseAsPrimary Or Engine.Connection.ListIsExtensionFenteno Then
                Else
                    ' Fills the locals by reference for this connection's index. The locals are
                    ' shared across iterations and refilled for each product.
                    Engine.User.ProfileProductAttributesGet( _
                        Engine.Connection.ListIndex, _
                        UserCode, UserName, SecurityEnabled, AdditionalOther, _
                        AdditionalPassword, SuppressListCode, SuppressList, Options, _
                        TransLimit, ViewList _
                        )
                    Dim UserProfileProductItem As csDtoUserProfileProductItem = UserProfileItem.Settings.Products.Add
                    With UserProfileProductItem
                        ' The product code is code:subcode when a sub-code exists, e.g. P1:A, else
                        ' just P1. _TransferCommit rebuilds the same form to find the connection
                        ' again.
                        If Trim(Engine.Connection.ListProductSubCode) <> "" Then
                            .Code = Engine.Connection.ListProductCode(False) & ":" & Engine.Connection.ListProductSubCode
                        Else
                            .Code = Engine.Connection.ListProductCode(False)
                        End If
                        .FentenoCode = Engine.Connection.ListProductCode(False)
                        .AlriVikubCode = Engine.Connection.ListProductSubCode
                        .Description = Engine.Language.TransMesPlus(Engine.Connection.ListProductDescription)
                        .Enabled = Engine.Connection.ListEnabled
                        .Mapping.UserCode = UserCode
                        .Mapping.UserName = UserName
                        .Mapping.SecurityEnabled = SecurityEnabled
                        .Mapping.AdditionalOther = AdditionalOther
                        ' The password is kept only in protected form, keyed by profile code and
                        ' product code.
                        .Mapping.AdditionalPassword = _DataProtect(UserProfileItem.Code & "." & .Code, myADMINKEY, AdditionalPassword)

                        If Trim(SuppressList) <> "" Then
                            Dim xvSupL() As String
                            Dim xvCodeL() As String
                            ' Internal codes and user codes are parallel comma lists paired by
                            ' position, and a missing user code becomes ??. E.g. SuppressList
                            ' T1,T2 with SuppressListCode U1 gives T1/U1 and T2/??. Blank entries
                            ' are skipped, but the index still advances, so the pairing stays
                            ' aligned.
                            xvSupL = Split(SuppressList, ",")
                            xvCodeL = Split(SuppressListCode, ",")
                            For i = 0 To UBound(xvSupL)
                                If Trim(xvSupL(i)) <> "" Then
                                    Dim UserProfileProductTableAccess As csDtoUserProfileProductTableAccessItem
                                    UserProfileProductTableAccess = .SuppressTables.Add
                                    UserProfileProductTableAccess.CodeInternal = xvSupL(i)
                                    UserProfileProductTableAccess.CodeUser = "??"
                                    Try
                                        If i <= UBound(xvCodeL) Then
                                            UserProfileProductTableAccess.CodeUser = xvCodeL(i)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If

                        If Trim(ViewList) <> "" Then
                            Dim xvV() As String
                            ' Views are a semicolon list, and empty segments such as the one in
                            ' V1;;V2 are dropped.
                            xvV = Split(ViewList, ";")
                            For i = 0 To UBound(xvV)
                                If Trim(xvV(i)) <> "" Then
                                    Dim UserProfileProductViews As csDtoUserProfileProductViewsItem
                                    UserProfileProductViews = .Views.Add
                                    UserProfileProductViews.Code = xvV(i)
                                End If
                            Next
                        End If
                        For i = 0 To 5
                            .TransLimit(i) = TransLimit(i)
                        Next

                        ' Options load only for enabled products, so a disabled product gets
                        ' none and a commit keeps its stored flags.
                        If .Enabled Then _UserProfileTransferOptions(UserProfileProductItem, Options)
                    End With
                End If
                ' The list advances outside the skip test, so skipped connections don't stall the
                ' loop.
                Engine.Connection.ListMoveNext()
            End While

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region
#Region "Find/List User Profile"
    ''' <summary>
    ''' Returns Nothing when ProfileFind gives True, which this class reads as not found; Delete and
    ''' _TransferCommit read it the same way. Otherwise it fills the header, category and settings.
    ''' If an exception is thrown, the partly filled item is still returned.
    ''' </summary>
    Public Function Find(ByVal Code As String) As Agora.Engine.csDtoUserProfileItem
        Dim UserProfileItem As New Agora.Engine.csDtoUserProfileItem
        Try

            If Engine.User.ProfileFind(Code) Then Return Nothing

            UserProfileItem.Code = Engine.User.ProfileCode
            UserProfileItem.Description = Engine.User.ProfileDescription

            ' Each of the three reserved codes maps to its own category, and every other code is
            ' normal.
            Select Case UserProfileItem.Code
                Case Engine.User.ProfileUserGUEST : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_GUEST
                Case Engine.User.ProfileUserSUPER : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_SUPER
                Case Engine.User.ProfileUserADMIN : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_ADMIN
                Case Else : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_NORMAL
            End Select

            ' Settings load while the engine is still positioned on this profile by ProfileFind.
            _UserProfileTransfer(UserProfileItem)

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally

        End Try

        Return UserProfileItem
    End Function
    ''' <summary>
    ''' Lists every profile stored under a server-register key with the AGUSR-PF1- prefix, without
    ''' loading settings. Returns Nothing if anything throws, dropping the entries already read.
    ''' </summary>
    Public Function ListGet() As Agora.Engine.csDtoUserProfileList
        Dim reg As IDataReader = Nothing
        Dim UserProfileList As New Agora.Engine.csDtoUserProfileList

        Try
            Dim k As Boolean
            Dim kid As String

            k = False : kid = ""
            Engine.EngineBase.ServerRegisterFind("AGUSR-PF1-*", k, kid, False, reg, True)
            While Not Engine.EngineBase.ServerRegisterEof(reg)
                Dim UserProfileItem As Agora.Engine.csDtoUserProfileItem = UserProfileList.Add
                ' The code is the key text from position 11, the first character after the
                ' 10-character prefix AGUSR-PF1-. E.g. AGUSR-PF1-SALES followed by padding gives
                ' SALES.
                UserProfileItem.Code = RTrim(Mid(Engine.EngineBase.curServerReg.KeyID, Len("AGUSR-PF1-X")))
                Engine.EngineBase.curServerReg.Dtext1 = RTrim(Engine.EngineBase.curServerReg.Dtext1)
                ' The description starts at column 60 of the trimmed text, so a text of 59
                ' characters or fewer has none and shows ??.
                If Len(Engine.EngineBase.curServerReg.Dtext1) <= 59 Then
                    UserProfileItem.Description = "??"
                Else
                    UserProfileItem.Description = Mid(Engine.EngineBase.curServerReg.Dtext1, 60)
                End If

                Select Case UserProfileItem.Code
                    Case Engine.User.ProfileUserGUEST : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_GUEST
                    Case Engine.User.ProfileUserSUPER : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_SUPER
                    Case Engine.User.ProfileUserADMIN : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_ADMIN
                    Case Else : UserProfileItem.Category = LS_USER_PROFILE_CATEGORY.IS_NORMAL
                End Select
                Engine.EngineBase.ServerRegisterMoveNext(reg)
            End While

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
        Return UserProfileList
    End Function
#End Region
#Region "Register Commit User Profile"
    ''' <summary>
    ''' Shared by Create and Update. It validates the item, commits the profile header and grants,
    ''' then writes each product's attributes. On the first failure it returns False with
    ''' ErrorMessage set.
    ''' </summary>
    Private Function _TransferCommit( _
                            ByRef UserProfileItem As Agora.Engine.csDtoUserProfileItem, _
                            ByVal CreateMode As Boolean, _
                            ByRef ErrorMessage As String _
                            ) As Boolean

        Dim IdCon As Short
        Dim xIdCon As Short
        Dim UserCode As String
        Dim ProductDescription As String = ""
        Dim ProductCode As String = ""
        Dim xOwnerOptions As String = ""

        Dim SuppressListCode As String
        Dim TransLimit() As Integer
        Dim ViewList As String
        Dim Options As String

        Dim i As Short

        Dim myADMINKEY As String

        Try
            myADMINKEY = Engine.EngineBase.UserAdminKeyGet

            With UserProfileItem
                ErrorMessage = ""

                If Trim(.Code) = "" Then
                    ErrorMessage = Engine.Language.TransMes("@MANDATORY_FLD", "@PROFILE")
                    Return False
                End If
                If Trim(.Description) = "" Then
                    ErrorMessage = Engine.Language.TransMes("@MANDATORY_FLD", "@DESCRIPTION")
                    Return False
                End If

                ' A True result means the code is not stored. That is required in create mode and
                ' an error in update mode.
                If Engine.User.ProfileFind(.Code) Then
                    If Not CreateMode Then
                        ErrorMessage = Engine.Language.TransMes("@DOES_NOT_EXIST", .Code)
                        Return False
                    End If
                Else
                    If CreateMode Then
                        ErrorMessage = Engine.Language.TransMes("@CODE_IN_USE%", .Code)
                        Return False
                    End If
                End If

                ' Of the reserved codes, only the guest profile may be created or updated; super
                ' and admin are refused.
                If IsReservedProfileCode(.Code) Then
                    If Not IsGuestProfileCode(.Code) Then
                        ErrorMessage = Engine.Language.TransMes("@CAN_NOT_BE%", .Code, "@UPDATED")
                        Return False
                    End If
                End If

                If .Settings Is Nothing Then
                    ErrorMessage = "UserProfileItem.Settings object is nothing!"
                    Return False
                End If

                ' No product list (an Item of Nothing) is an empty one, as Find gives it where
                ' every connection is primary.
                If .Settings.Products.Item Is Nothing Then .Settings.Products.Item = {}
                ' Every product's mapping is checked before anything is written. A secured mapping
                ' without a user code therefore stops the commit with nothing saved.
                For IdCon = 0 To UBound(.Settings.Products.Item)
                    With .Settings.Products.Item(IdCon)
                        If .Mapping.SecurityEnabled And Trim(.Mapping.UserCode) = "" Then
                            ErrorMessage = Engine.Language.TransMes("@ENTER_USERID") & vbLf & .Description
                            Return False
                        End If
                    End With
                Next
                ' The header and 140 grants are committed before the product loop. A later product
                ' failure returns False with the header already saved.
                Engine.User.ProfileCode = .Code
                Engine.User.ProfileDescription = .Description
                For i = 0 To 139
                    Engine.User.ProfileGrantsAccessTo(i) = .Settings.VisionApps(i)
                Next
                Engine.User.ProfileCommit()

                For IdCon = 0 To UBound(.Settings.Products.Item)
                    With .Settings.Products.Item(IdCon)
                        ProductDescription = .Description
                        xIdCon = -1
                        ' Each product item is matched to a connection by rebuilding code or
                        ' code:subcode for every list entry, and no match stops the commit.
                        Engine.Connection.ListFind("", 0)
                        While Not Engine.Connection.ListEof
                            ProductCode = Engine.Connection.ListProductCode(False)
                            If Engine.Connection.ListProductSubCode <> "" Then ProductCode = ProductCode & ":" & Engine.Connection.ListProductSubCode
                            If .Code = ProductCode Then
                                xIdCon = Engine.Connection.ListIndex
                                Exit While
                            End If
                            Engine.Connection.ListMoveNext()
                        End While
                        If xIdCon = -1 Then
                            ErrorMessage = Engine.Language.TransMes("@PRODUCT_INVAL", ProductCode) & vbLf & ProductDescription
                            Return False
                        End If

                        ' UserCode gathers the suppressed tables' user codes and SuppressListCode
                        ' their internal codes, both comma-joined in the same order. Entries with
                        ' a blank internal code are left out of both, so the lists stay paired;
                        ' e.g. T1/U1 and T2/?? give T1,T2 and U1,??. They are passed in the
                        ' argument positions from which _UserProfileTransfer read them.
                        UserCode = ""
                        SuppressListCode = ""
                        If Not (.SuppressTables.Item Is Nothing) Then
                            For i = 0 To UBound(.SuppressTables.Item)
                                If Trim(.SuppressTables.Item(i).CodeInternal) <> "" Then
                                    If SuppressListCode <> "" Then
                                        SuppressListCode = SuppressListCode & ","
                                        UserCode = UserCode & ","
                                    End If
                                    SuppressListCode = SuppressListCode & Trim(.SuppressTables.Item(i).CodeInternal)
                                    UserCode = UserCode & Trim(.SuppressTables.Item(i).CodeUser)
                                End If
                            Next
                        End If

                        ' Views are joined back with semicolons, the separator
                        ' _UserProfileTransfer splits on.
                        ViewList = ""
                        If Not (.Views Is Nothing) Then
                            If Not (.Views.Item Is Nothing) Then
                                For i = 0 To UBound(.Views.Item)
                                    If Trim(.Views.Item(i).Code) <> "" Then
                                        If ViewList <> "" Then ViewList = ViewList & ";"
                                        ViewList = ViewList & Trim(.Views.Item(i).Code)
                                    End If
                                Next
                            End If
                        End If

                        ReDim TransLimit(5)
                        For i = 0 To 5
                            TransLimit(i) = .TransLimit(i)
                        Next

                        'Initialize Options. A product without loaded options (a disabled one)
                        ' starts from its stored flags.
                        Options = New String("X"c, 80)
                        ' Eighty X characters mean every option takes its tag default. For a
                        ' product without loaded options, the stored flag string replaces them,
                        ' and the call's other outputs are discarded.
                        If .Options Is Nothing OrElse .Options.Item Is Nothing Then Engine.User.ProfileProductAttributesGet(xIdCon, "", "", False, "", "", "", "", Options, New Integer(5) {}, "")
                        If Not (.Options Is Nothing) Then
                            Dim t1 As Integer
                            If Not (.Options.Item Is Nothing) Then
                                For t1 = 0 To UBound(.Options.Item)
                                    ' Each flag goes to position ID, where loading reads it
                                    ' back (UserOptionIndex). Positions without an item keep
                                    ' "X", which loading reads as the tag default.
                                    Mid(Options, .Options.Item(t1).ID, 1) = Engine.EngineBase.xif(.Options.Item(t1).State, "Y", "N")
                                Next
                            End If
                        End If

                        Try
                            ' The mapping password arrives protected by Find's key and is
                            ' unprotected here, so the plain value is what gets stored. A failure
                            ' stops this product and all the products after it.
                            xOwnerOptions = _DataUnProtect(UserProfileItem.Code & "." & .Code, myADMINKEY, .Mapping.AdditionalPassword)
                        Catch ex As Exception
                            ErrorMessage = "The User Profile Product " & ProductDescription & " password has not been encrypted correctly" & vbLf _
                                         & ex.Message & vbLf & _
                                         Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name
                            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ErrorMessage)
                            Return False
                        End Try

                        ' Arguments follow the order ProfileProductAttributesGet uses when
                        ' loading, with the plain password in place of the protected one.
                        Engine.User.ProfileProductAttributesSet( _
                                xIdCon, .Mapping.UserCode, .Mapping.UserName, .Mapping.SecurityEnabled, _
                                .Mapping.AdditionalOther, xOwnerOptions, _
                                UserCode, SuppressListCode, Options, TransLimit, ViewList _
                                )
                    End With
                Next
            End With

        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message & vbLf & ProductDescription)
            ErrorMessage = "Failed to update/create User Profile Error is " & ex.Message
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Create and Update differ only in the CreateMode flag passed to _TransferCommit.
    ''' </summary>
    Public Function Create( _
                    ByRef UserProfileItem As Agora.Engine.csDtoUserProfileItem, _
                    ByRef ErrorMessage As String _
                    ) As Boolean
        Try
            Return _TransferCommit(UserProfileItem, True, ErrorMessage)
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            ErrorMessage = "Failed to create User Profile Error is " & ex.Message
            Return False
        End Try
    End Function
    Public Function Update( _
                    ByRef UserProfileItem As Agora.Engine.csDtoUserProfileItem, _
                    ByRef ErrorMessage As String _
                    ) As Boolean
        Try
            Return _TransferCommit(UserProfileItem, False, ErrorMessage)
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            ErrorMessage = "Failed to update User Profile Error is " & ex.Message
            Return False
        End Try
    End Function
#End Region
#Region "Delete User Profile"
    ''' <summary>
    ''' Both sides are trimmed and upper-cased, so " guest" or Guest matches the guest code.
    ''' </summary>
    Private Function IsReservedProfileCode(ByVal Code As String) As Boolean
        Select Case UCase(Trim(Code))
            Case UCase(Engine.User.ProfileUserGUEST), UCase(Engine.User.ProfileUserSUPER), UCase(Engine.User.ProfileUserADMIN)
                Return True
        End Select

        Return False
    End Function
    Private Function IsGuestProfileCode(ByVal Code As String) As Boolean
        Select Case UCase(Trim(Code))
            Case UCase(Engine.User.ProfileUserGUEST)
                Return True
        End Select

        Return False
    End Function
    ''' <summary>
    ''' A True result from ProfileFind is read as not found, and none of the three reserved profiles
    ''' can be deleted.
    ''' </summary>
    Public Function Delete( _
                        ByVal Code As String, _
                        ByRef ErrorMessage As String _
                        ) As Boolean

        Try
            If Engine.User.ProfileFind(Code) Then
                ErrorMessage = Engine.Language.TransMes("@DOES_NOT_EXIST", Code)
                Return False
            End If
            If IsReservedProfileCode(Code) Then
                ErrorMessage = Engine.Language.TransMes("@DEL_CAN_NOT%", Code)
                Return False
            End If

            Engine.User.ProfileDelete(Code)

            Return True
        Catch ex As Exception
            Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            ErrorMessage = "Failed to delete User Profile " & Code & " Error is " & ex.Message
            Return False
        End Try
    End Function
#End Region
End Class

''' <summary>
''' Gives a logged-on admin user administration over the engine: users, their product mappings and
''' their logon status are read into DTOs and written back through Create and Update, and seat
''' allocations and logons are managed. Every public member first checks admin rights through
''' Alchemy, then drives the engine's user and connection cursors. Passwords leave only in protected
''' form, keyed by user code, admin key and session id, and are unprotected with the same recipe on
''' write. A DTO written back must therefore have been read in the same session. Initialize must run
''' first, since every member uses the references it sets.
''' </summary>
<Serializable()> Public Class csDtoUserAdmin

    ''' <summary>
    ''' Category given to a user DTO by _UserTransfer: ADMIN only when the user's code equals the
    ''' engine's super user code exactly, NORMAL for every other user.
    ''' </summary>
    Enum LS_USER_CATEGORY As Integer
        NORMAL = 0
        ADMIN = 1
    End Enum


    '---------------------------------------------------------------------------
    'Class level constants & variables
    Private Engine As csEnginePublic
    ''' <summary>
    ''' Used only by _UserHasAdminRights for the logged-on and admin checks; every other call goes
    ''' through Engine. Both stay Nothing until Initialize runs.
    ''' </summary>
    Private Alchemy As csAlchemyPublic



    '---------------------------------------------------------------------------
    'Setup methods


    Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)

        ' Stores the two references. Each public member calls _UserHasAdminRights or the engine
        ' straight away, so none works before this.
        Me.Alchemy = pAlchemy
        Me.Engine = pEngine

    End Sub


    '---------------------------------------------------------------------------
    'Privates



    Private Function _DataProtect(ByVal UserCode As String, ByVal AdminKey As String, ByVal Buffer As String) As String
        Dim Key As String

        ' Only the user code is trimmed. The key joins it with the admin key and the engine's
        ' session id, separated by dots, so for code "JOE.P1" it reads "JOE.P1.<admin
        ' key>.<session id>". Unprotecting needs all three parts to be the same as when the buffer
        ' was protected.
        Key = Trim(UserCode) & "." & AdminKey & "." & Me.Engine.System.SessionId
        Return Engine.Library.EncryptTripleDES(Key, Buffer)
    End Function

    Private Function _DataUnProtect(ByVal UserCode As String, ByVal AdminKey As String, ByVal Buffer As String) As String
        Dim Key As String

        ' Built exactly as in _DataProtect. A change to one recipe must also be made to the other,
        ' or passwords protected earlier in the session stop unprotecting.
        Key = Trim(UserCode) & "." & AdminKey & "." & Me.Engine.System.SessionId
        Return Engine.Library.DecryptTripleDES(Key, Buffer)
    End Function


    ''' <summary>
    ''' Writes each product mapping item of a user DTO into the engine. The result starts True and
    ''' any failed item turns it False. A blank product code or a failed commit marks failure but
    ''' the loop goes on to the remaining items, while a password that cannot be unprotected, or any
    ''' exception, stops at once. Create and Update call it after the user record itself is written,
    ''' so a False here leaves the user saved with only part of its mappings.
    ''' </summary>
    Private Function _UserMappingCommit(ByRef UserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String, ByVal AdminKey As String) As Boolean
        Dim P As Integer
        Dim IsSpecific As Boolean
        Dim Password As String

        Try

            _UserMappingCommit = True


            With UserAdminItem

                If Trim(.Code) = "" Or Trim(.Profile.Code) = "" Then
                    ErrorMessage = "User Code or Profile Code is blank in user Product mapping"
                    _UserMappingCommit = False
                    Exit Function
                End If

                ' Repeats the checks Create and Update make before calling: both the mapping
                ' object and its item array must exist.
                If .ProductMapping Is Nothing Then
                    ErrorMessage = "User Product Mapping details have not been set"
                    _UserMappingCommit = False
                    Exit Function
                End If

                If .ProductMapping.Item Is Nothing Then
                    ErrorMessage = "User Product Mapping details have not been set"
                    _UserMappingCommit = False
                    Exit Function
                End If

                ' UBound gives the last index, so three items run P = 0, 1, 2. A zero-length array
                ' gives UBound -1, the loop does nothing and the result stays True.
                For P = 0 To UBound(.ProductMapping.Item)

                    With .ProductMapping.Item(P)

                        If Trim(.Code) = "" Then
                            ErrorMessage = "Product Code is blank in User Product mapping"
                            _UserMappingCommit = False

                        Else
                            Try
                                ' The key names the user the mapping was read for (ProductMapping.Code, "" for a profile's mapping), as _UserTransferMapping built it.
                                Password = Me._DataUnProtect(UserAdminItem.ProductMapping.Code & "." & .Code, AdminKey, .Details.AdditionalPassword)

                            Catch ex As Exception
                                ' The message names the product and this method. Once this happens
                                ' the items after this one are not committed.
                                ErrorMessage = "Password has not been encrypted correctly for Product " & .Code & vbLf & ex.Message & vbLf & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name
                                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ErrorMessage)
                                _UserMappingCommit = False
                                Exit Function
                            End Try


                            ' Only items read as user-specific are committed as specific.
                            ' Profile-sourced items are written with IsSpecific False, carrying
                            ' the profile values that _UserTransferMapping filled in.
                            IsSpecific = CBool(.Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.IS_SPECIFIC)

                            ' A True answer from CommitDirectMapping is taken as failure, as with
                            ' the engine's Create, Update and Delete. Each failure overwrites the
                            ' message, so it names only the last failing product.
                            If Me.Engine.User.CommitDirectMapping(UserAdminItem.Code,
                                                             .Code,
                                                             IsSpecific,
                                                             .Details.SecurityEnabled,
                                                             .Details.UserID, .Details.UserDescription,
                                                             .Details.AdditionalOther,
                                                             Password) Then

                                ErrorMessage = "Failed to commit User Product mapping for " & .Code
                                _UserMappingCommit = False
                            End If

                        End If

                    End With
                Next


            End With


        Catch ex As Exception
            ' Any other exception in the walk is reported both in the ByRef message and in the
            ' warning window.
            ErrorMessage = ex.Message
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            _UserMappingCommit = False
        End Try

    End Function


    ''' <summary>
    ''' Fills a product mapping DTO with one item per visible, non-primary connection in the
    ''' engine's connection list. When UserCode is given and its direct mapping is found, the item
    ''' takes the user's values. Otherwise the item is marked as profile-sourced and takes the
    ''' profile's attributes for that connection. The additional password is then protected under
    ''' the code "UserCode.ItemCode", which _UserMappingCommit rebuilds from ProductMapping.Code. An
    ''' exception ends the walk with a warning and leaves the items added so far in the DTO.
    ''' </summary>
    Private Sub _UserTransferMapping(ByRef ProductMapping As csDtoUserAdminProductMapping, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal GetIcons As Boolean, ByVal AdminKey As String)
        Dim Item As csDtoUserAdminProductMappingItem
        Dim IsSpecific As Boolean
        Dim UserSource As Short
        Dim Rights(5) As Integer
        Dim Interfaces As String
        Dim SessionTypes As String
        Dim SessionList As String
        Dim ErrorMessage As String

        Try
            ' The user the mapping belongs to (the first part of each item's password key).
            ProductMapping.Code = UserCode

            'Fill DTO with User Product mappings from the engine
            With Me.Engine.Connection
                ' Positions the connection cursor at the start of the full list; ListEof and
                ' ListMoveNext then walk it.
                .ListFind("<ALL>")

                Do While Not .ListEof

                    ' Primary and hidden connections get no item. ListIndex is kept as this
                    ' connection's position, which later selects the profile's attributes for this
                    ' product.
                    If Not .ListUseAsPrimary And .ListVisible Then
                        UserSource = .ListIndex
                        Item = ProductMapping.Add
                        With Item

                            ' A sub code is appended after a colon, so product "ABC" with sub code
                            ' "X" becomes item code "ABC:X", while a blank sub code leaves "ABC".
                            ' This composite code keys both the direct mapping lookup and the
                            ' password protection.
                            If Trim(Me.Engine.Connection.ListProductSubCode) <> "" Then
                                .Code = Me.Engine.Connection.ListProductCode & ":" & Me.Engine.Connection.ListProductSubCode
                            Else
                                .Code = Me.Engine.Connection.ListProductCode
                            End If
                            ' FentenoCode and AlriVikubCode keep the two halves of the composite
                            ' code separately; only .Code is used as a key in this class.
                            .FentenoCode = Me.Engine.Connection.ListProductCode
                            .AlriVikubCode = Me.Engine.Connection.ListProductSubCode
                            .Description = Me.Engine.Language.TransMesPlus(Me.Engine.Connection.ListProductDescription)
                            .IsSubConnection = Me.Engine.Connection.ListIsSubConnection
                            .Enabled = Me.Engine.Connection.ListEnabled


                            ' Icons start as Nothing so that, with GetIcons False or an unreadable
                            ' file, the item carries no icon.
                            .Branding.IconLarge = Nothing
                            .Branding.IconSmall = Nothing

                            If GetIcons Then

                                ' Graphics file index 1 is the small icon and index 2 the large
                                ' one. Each file is loaded and turned into a byte array by
                                ' ImageConverter. A missing or bad file is skipped silently and
                                ' that icon stays Nothing.
                                If Me.Engine.Connection.ListGraphicsIconFileName(1) <> "" Then
                                    Try
                                        Dim converter As New System.Drawing.ImageConverter
                                        Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(Me.Engine.Connection.ListGraphicsIconFileName(1))
                                        .Branding.IconSmall = CType(converter.ConvertTo(img, GetType(Byte())), Byte())
                                    Catch
                                    End Try
                                End If


                                If Me.Engine.Connection.ListGraphicsIconFileName(2) <> "" Then
                                    Try
                                        Dim converter As New System.Drawing.ImageConverter
                                        Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(Me.Engine.Connection.ListGraphicsIconFileName(2))
                                        .Branding.IconLarge = CType(converter.ConvertTo(img, GetType(Byte())), Byte())
                                    Catch
                                    End Try
                                End If

                            End If

                            ' A blank UserCode, as sent by the one-argument FindMapping, never
                            ' looks for a direct mapping, so every item becomes profile-sourced.
                            If UserCode <> "" Then
                                'User is specific
                                If Me.Engine.User.FindDirectMapping(UserCode, .Code, IsSpecific, .Details.SecurityEnabled, .Details.UserID, .Details.UserDescription, .Details.AdditionalOther, .Details.AdditionalPassword, .Details.InvalidCRC) Then

                                    ' A True answer from FindDirectMapping is taken as not found,
                                    ' as with the engine's other Find calls in this file, and
                                    ' IsSpecific is forced False. On False, IsSpecific keeps the
                                    ' value it holds after the call.
                                    IsSpecific = False
                                End If
                            Else
                                IsSpecific = False
                            End If

                            ' Source tells _UserMappingCommit later whether to write the item back
                            ' as user-specific.
                            If IsSpecific Then
                                .Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.IS_SPECIFIC

                            Else
                                'User inherits from profile
                                .Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.IS_PROFILE

                                ' The profile's attributes are read only when ProfileFind answers
                                ' False, the found path for the engine's Find calls. UserSource,
                                ' the connection's list index, selects which product's attributes
                                ' come back. When the profile is not found, the detail fields keep
                                ' their current values.
                                If Not Me.Engine.User.ProfileFind(UserProfileCode) Then


                                    Me.Engine.User.ProfileProductAttributesGet(UserSource, .Details.UserID, .Details.UserDescription, .Details.SecurityEnabled, .Details.AdditionalOther, .Details.AdditionalPassword, "", "", "", Rights, "")

                                End If

                            End If

                            ' Every item's password is protected, profile-sourced ones included,
                            ' with "UserCode.ItemCode" as the code part. For a blank UserCode this
                            ' is ".ABC", which matches what _UserMappingCommit builds from a blank
                            ' ProductMapping.Code.
                            .Details.AdditionalPassword = Me._DataProtect(UserCode & "." & .Code, AdminKey, .Details.AdditionalPassword)

                        End With

                    End If
                    ' Sits outside the If, so skipped connections still advance. Inside the If,
                    ' the loop would stop moving at the first primary or hidden entry and never
                    ' end.
                    .ListMoveNext()

                Loop
            End With


        Catch ex As Exception
            ' A failure is reported but not passed on, so callers get a DTO that may hold fewer
            ' items than the connection list.
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Copies the engine's current user record into a user DTO, so the caller must first position
    ''' the engine's user cursor, by Find or by walking the list. It protects the user's password
    ''' with the user code and copies the password policy and the integrated security logons. When
    ''' asked, it also reads the product mappings. Exceptions are not caught here and go to the
    ''' calling method's handler.
    ''' </summary>
    Private Sub _UserTransfer(ByRef UserAdminItem As csDtoUserAdminItem, ByVal GetUserMappingDetails As Boolean, ByVal AdminKey As String)
        Dim P As Integer
        Dim J As Integer
        Dim Integrated As csDtoUserAdminIntegratedSecurityItem = Nothing
        Dim ItemList() As String
        Dim ItemCount As Integer



        With UserAdminItem

            .Code = Me.Engine.User.Code
            .Description = Me.Engine.User.Description


            If .Code = Me.Engine.User.SuperUser Then
                .Category = LS_USER_CATEGORY.ADMIN
            Else
                .Category = LS_USER_CATEGORY.NORMAL
            End If


            ' Profile code and description are copied only when ProfileFind answers False, the
            ' found path. Otherwise Profile keeps its earlier values, and its code is still what
            ' the mapping read below receives.
            If Me.Engine.User.ProfileFind(Me.Engine.User.ProfileCode) Then
            Else
                .Profile.Code = Me.Engine.User.ProfileCode
                .Profile.Description = Me.Engine.User.ProfileDescription
            End If


            'Password Policy
            .Password.Password = Me._DataProtect(.Code, AdminKey, Me.Engine.User.Password)
            ' The policy fields are plain copies. Only the password is protected, keyed by this
            ' user's code, so Create and Update can unprotect it only under the same code.
            .Password.ExpiresAfterDays = Me.Engine.User.PasswordExpiresAfterDays
            .Password.IsMandatory = Me.Engine.User.PasswordIsMandatory
            .Password.ForceChange = Me.Engine.User.PasswordForceChange
            .Password.MinLength = Me.Engine.User.PasswordMinLength
            .Password.IsComplex = Me.Engine.User.PasswordComplex

            'Integrated Security
            ItemList = New String() {""}
            ' The list is read 1-based with ItemCount entries and element 0 unused, which is why
            ' the loop starts at 1. For ItemCount 2, the codes come from ItemList(1) and
            ' ItemList(2).
            Me.Engine.User.IntegratedSecurityUserListGet(ItemList, ItemCount)


            For J = 1 To ItemCount

                ' Each logon code gets its own item in the DTO's integrated security list.
                Integrated = .IntegratedSecurity.Add

                With Integrated

                    .Code = ItemList(J)

                End With

            Next

            If GetUserMappingDetails Then
                ' Passing the user's own code makes every item's password key start with that
                ' code. Icons are always requested here.
                Me._UserTransferMapping(.ProductMapping, .Code, .Profile.Code, True, AdminKey)
            End If

        End With

    End Sub


    ''' <summary>
    ''' Checks in order that a user is logged on and then that the user has admin rights, answering
    ''' False at the first failure. ErrorMessage is cleared first and is filled, with a warning
    ''' window, only when ShowError is True. A caller that passes a literal "" for the ByRef message
    ''' hands over a temporary, so the message is lost to it while the warning still shows.
    ''' </summary>
    Private Function _UserHasAdminRights(ByVal ShowError As Boolean, ByRef ErrorMessage As String) As Boolean

        ErrorMessage = ""

        If Not Me.Alchemy.AlchemyBase.AlchemyUserIsLoggedOn Then

            If ShowError Then
                ErrorMessage = "The User must be logged on before this function can be called"
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ErrorMessage)
            End If

            Return False
        End If

        If Not Me.Alchemy.AlchemyBase.AlchemyUserIsAdmin Then

            If ShowError Then
                ErrorMessage = "The User must be logged with admin rights on before this function can be called"
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ErrorMessage)
            End If

            Return False
        End If

        Return True

    End Function

    '---------------------------------------------------------------------------
    'Publics

    '---------------------------------------------------------------------------
    'Admin User Create
    Public Function Create(ByRef UserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
        Dim P As Integer
        Dim ItemList As String = ""
        Dim AdminKey As String
        Dim Password As String

        Try

            ' Create checks rights, the mandatory fields and the protected password before
            ' creating the engine user. It then commits the product mappings when the DTO carries
            ' any, and in that case its result is the commit's result.
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
                Return False
            End If


            With UserAdminItem

                ErrorMessage = ""

                ' Mandatory field messages come through the engine's translation, with the field
                ' token as argument.
                If Trim(.Code) = "" Then
                    ErrorMessage = Me.Engine.Language.TransMes("@MANDATORY_FLD", "@CODE")
                    Return False
                End If

                If Trim(.Profile.Code) = "" Then
                    ErrorMessage = Me.Engine.Language.TransMes("@MANDATORY_FLD", "@PROFILE")
                    Return False
                End If


                'Perform reverse transitions & place in engine
                AdminKey = Me.Engine.EngineBase.UserAdminKeyGet

                Try
                    ' The DTO's password must be one this class protected for the same user code,
                    ' in the same session and under the same admin key, such as one returned by
                    ' Find. A buffer that fails to decrypt is reported here.
                    Password = Me._DataUnProtect(.Code, AdminKey, .Password.Password)

                Catch ex As Exception
                    ErrorMessage = "Password has not been encrypted correctly." & vbLf & ex.Message & vbLf & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name
                    Return False
                End Try

                ' An absent list leaves the buffer empty, so the engine receives no integrated
                ' security logons.
                If .IntegratedSecurity.Item IsNot Nothing Then
                    For P = 0 To UBound(.IntegratedSecurity.Item)
                        Me.Engine.User.IntegratedSecurityBufferAddItem(ItemList, .IntegratedSecurity.Item(P).Code)
                    Next
                End If


                'Create User
                If Me.Engine.User.Create(.Code, .Description, Password, .Profile.Code, .Password.IsMandatory, .Password.ExpiresAfterDays, ItemList, .Password.MinLength, .Password.IsComplex, .Password.ForceChange) Then
                    ' The engine's Create answers True on failure, hence the error on True.
                    ErrorMessage = "Failed to create User " & .Code
                    Return False
                End If


                ' Mappings are committed only when both the mapping object and its item array are
                ' set, so a DTO read by Find without mapping details creates the user alone and
                ' answers True. The user already exists when the commit runs, so a failed commit
                ' returns False with the user in place.
                If UserAdminItem.ProductMapping Is Nothing Then

                Else
                    If UserAdminItem.ProductMapping.Item Is Nothing Then

                    Else
                        Return Me._UserMappingCommit(UserAdminItem, ErrorMessage, AdminKey)
                    End If

                End If

                Return True

            End With


        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            ' Unlike the rights failure, an exception here also fills ErrorMessage for the caller.
            ErrorMessage = "Failed to create User Error is " & ex.Message
            Return False
        End Try


    End Function

    '---------------------------------------------------------------------------
    'Admin User Update
    Public Function Update(ByRef UserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
        Dim P As Integer
        Dim ItemList As String = ""
        Dim Password As String
        Dim AdminKey As String


        Try

            ' Update follows Create step for step but calls the engine's Update. The same admin
            ' key and session must have protected both the user password and the mapping
            ' passwords.
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
                Return False
            End If


            With UserAdminItem

                ErrorMessage = ""


                If Trim(.Code) = "" Then
                    ErrorMessage = Me.Engine.Language.TransMes("@MANDATORY_FLD", "@CODE")
                    Return False
                End If

                If Trim(.Profile.Code) = "" Then
                    ErrorMessage = Me.Engine.Language.TransMes("@MANDATORY_FLD", "@PROFILE")
                    Return False
                End If


                'Transitions
                AdminKey = Me.Engine.EngineBase.UserAdminKeyGet


                'Password is encrypted at this stage
                Try
                    ' Unprotected under the DTO's current code, so changing Code in a DTO read by
                    ' Find makes this key differ from the one that protected the password.
                    Password = Me._DataUnProtect(.Code, AdminKey, .Password.Password)

                Catch ex As Exception
                    ErrorMessage = "Password has not been encrypted correctly." & vbLf & ex.Message & vbLf & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name
                    Return False
                End Try


                ' The integrated security logons as in Create: an empty list removes them all.
                If .IntegratedSecurity.Item IsNot Nothing Then
                    For P = 0 To UBound(.IntegratedSecurity.Item)
                        Me.Engine.User.IntegratedSecurityBufferAddItem(ItemList, .IntegratedSecurity.Item(P).Code)
                    Next
                End If

                'Update
                If Me.Engine.User.Update(.Code, .Description, Password, .Profile.Code, .Password.IsMandatory, .Password.ExpiresAfterDays, ItemList, .Password.MinLength, .Password.IsComplex, .Password.ForceChange) Then
                    ' Again a True answer from the engine means failure, and the mapping commit is
                    ' then skipped.
                    ErrorMessage = "Failed to update User " & .Code
                    Return False
                End If


                ' As in Create, an item without mapping details (Find without them) leaves the mapping as it is.
                If UserAdminItem.ProductMapping Is Nothing OrElse UserAdminItem.ProductMapping.Item Is Nothing Then Return True

                Return Me._UserMappingCommit(UserAdminItem, ErrorMessage, AdminKey)

            End With


        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            ErrorMessage = "Failed to update User Error is " & ex.Message
            Return False
        End Try


    End Function


    '---------------------------------------------------------------------------
    'Admin User Delete
    Public Function Delete(ByVal Code As String) As Boolean
        Dim ErrorMessage As String

        Try

            ' Delete answers False without rights. On an exception the warning shows and the
            ' function ends without a Return, which gives the Boolean default False.
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
                Return False
            End If


            ' The engine's Delete answers True when it failed, as its Create and Update do.
            Return Not Me.Engine.User.Delete(Code)


        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Function

    '---------------------------------------------------------------------------
    'Admin User Find
    Public Function FindMapping(ByVal UserProfileCode As String) As csDtoUserAdminProductMapping

        ' The one-argument form passes a blank user code, so every item is read from the profile
        ' and its password key begins with a bare dot.
        Return Me._FindMapping("", UserProfileCode)

    End Function

    Public Function FindMapping(ByVal UserCode As String, ByVal UserProfileCode As String) As csDtoUserAdminProductMapping

        Return Me._FindMapping(UserCode, UserProfileCode)

    End Function

    ''' <summary>
    ''' Reads a product mapping for a user or a profile without loading the user record. The
    ''' engine's current user code is saved and found again in Finally, after an exception too. On
    ''' the early rights failure OrigUser is still blank, so nothing is re-found.
    ''' </summary>
    Private Function _FindMapping(ByVal UserCode As String, ByVal UserProfileCode As String) As csDtoUserAdminProductMapping
        Dim AdminKey As String
        Dim OrigUser As String = ""
        Dim MapItem As New csDtoUserAdminProductMapping


        Try

            Try

                ' The literal passed for the ByRef message leaves the caller with only Nothing,
                ' and the warning window as the only message.
                If Not Me._UserHasAdminRights(True, "") Then
                    Return Nothing
                End If


                AdminKey = Me.Engine.EngineBase.UserAdminKeyGet()


                'Get the User Data
                OrigUser = Trim(Me.Engine.User.CodeSafe)

                _UserTransferMapping(MapItem, UserCode, UserProfileCode, True, AdminKey)


            Catch ex As Exception
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            End Try


        Finally
            If OrigUser <> "" Then
                Me.Engine.User.Find(OrigUser)
            End If

        End Try


        ' Returned even after an exception, holding whatever items were added before it.
        Return MapItem

    End Function


    '---------------------------------------------------------------------------
    'Admin User Find
    Public Function Find(ByVal UserCode As String) As csDtoUserAdminItem

        ' Without the flag the user comes back without product mappings, and Create or Update with
        ' that DTO leaves the existing mappings untouched.
        Return Me._Find(UserCode, False)

    End Function


    Public Function Find(ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminItem

        Return Me._Find(UserCode, GetUserMappingDetails)

    End Function

    ''' <summary>
    ''' Finds one user and copies it into a new DTO. Nothing comes back only when the rights check
    ''' fails. An unknown user code, which Find reports by answering True, gives back the new DTO
    ''' with no user data copied into it. Because Find moves the engine's current user, the original
    ''' user is found again in Finally.
    ''' </summary>
    Private Function _Find(ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminItem
        Dim AdminKey As String
        Dim OrigUser As String = ""
        Dim UserItem As New csDtoUserAdminItem


        Try

            Try

                If Not Me._UserHasAdminRights(True, "") Then
                    Return Nothing
                End If


                AdminKey = Me.Engine.EngineBase.UserAdminKeyGet()


                'Get the User Data
                OrigUser = Trim(Me.Engine.User.CodeSafe)
                ' True means the user was not found; the transfer runs only on False.
                If Me.Engine.User.Find(UserCode) Then

                Else

                    _UserTransfer(UserItem, GetUserMappingDetails, AdminKey)

                End If


            Catch ex As Exception
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            End Try


        Finally
            If OrigUser <> "" Then
                Me.Engine.User.Find(OrigUser)
            End If

        End Try


        Return UserItem

    End Function

    '---------------------------------------------------------------------------
    'Admin User ListGet
    Public Function ListGet() As csDtoUserAdminList
        Return Me._ListGet(False, False)
    End Function


    Public Function ListGet(ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminList
        Return Me._ListGet(GetUserMappingDetails, False)
    End Function

    Public Function ListGet(ByVal GetUserMappingDetails As Boolean, ByVal GetLogonStatus As Boolean) As csDtoUserAdminList
        Return Me._ListGet(GetUserMappingDetails, GetLogonStatus)
    End Function

    ''' <summary>
    ''' Builds the list of all users, optionally with mappings and logon status. Find("&lt;ALL&gt;")
    ''' puts the engine's user cursor at the start, Eof and MoveNext walk it, and each row becomes
    ''' one DTO through _UserTransfer. The original user is found again in Finally. An exception
    ''' ends the read with a warning and returns the list built so far.
    ''' </summary>
    Public Function _ListGet(ByVal GetUserMappingDetails As Boolean, ByVal GetLogonStatus As Boolean) As csDtoUserAdminList
        Dim AdminKey As String
        Dim User As New csDtoUserAdminList
        Dim UItem As csDtoUserAdminItem
        Dim M As Integer
        Dim SecurityKey As csEngineConstants.LS_APPLICATION
        Dim HashId As String
        Dim LastLogon As Date
        Dim ComputerName As String
        Dim I As Integer
        Dim Rs As System.Data.IDataReader

        Dim OrigUser As String = ""


        Try

            If Not Me._UserHasAdminRights(True, "") Then
                Return Nothing
            End If


            'Get the User Data
            OrigUser = Trim(Me.Engine.User.CodeSafe)


            AdminKey = Me.Engine.EngineBase.UserAdminKeyGet()

            'Get the User Data
            Me.Engine.User.Find("<ALL>") 'To preserve the catalogue filter

            Do While Not Me.Engine.User.Eof

                ' The item is added before the transfer, so an exception inside _UserTransfer
                ' leaves a partly filled last item in the returned list.
                UItem = User.Add
                _UserTransfer(UItem, GetUserMappingDetails, AdminKey)

                Me.Engine.User.MoveNext()
            Loop


            If GetLogonStatus Then

                ' Every user starts with an empty, inactive logon status, so users with no
                ' register entries read as logged off.
                For I = 0 To User.Item.Length - 1
                    User.Item(I).LogonStatus = New csDtoUserAdminItemLogonStatus
                    User.Item(I).LogonStatus.Active = False
                Next

                'Get the logon status
                Rs = Nothing
                ' Reads the server register entries whose key begins with the given prefix. The
                ' later search slots are all IS_NONE, so only the prefix filter applies, and Rs is
                ' walked with ServerRegisterEof and ServerRegisterMoveNext.
                Me.Engine.EngineBase.ServerRegisterFindExtended("AGLXG-*", csEngineBase.LS_SERVER_REG_SEARCH.IS_BEGINSWITH, 0, csEngineBase.LS_SERVER_REG_SEARCH.IS_NONE, "", csEngineBase.LS_SERVER_REG_SEARCH.IS_NONE, "", csEngineBase.LS_SERVER_REG_SEARCH.IS_NONE, "", False, Rs, True)
                Do Until Me.Engine.EngineBase.ServerRegisterEof(Rs)
                    ' The entry's first text is kept as the item's ComputerName and its second
                    ' text is matched against the user code. The third text is the last logon,
                    ' converted through ConvDateAllLanguages, and the key id gives the
                    ' application.
                    HashId = Trim(Me.Engine.EngineBase.curServerReg.Dtext1)
                    ComputerName = Trim(Me.Engine.EngineBase.curServerReg.Dtext2)
                    LastLogon = Me.Engine.EngineBase.ConvDateAllLanguages(Me.Engine.EngineBase.curServerReg.Dtext3)

                    SecurityKey = Me.Engine.EngineBase.UserServerRegLogonKeyGetApplication(Me.Engine.EngineBase.curServerReg.KeyID)

                    For I = 0 To User.Item.Length - 1

                        ' Codes match case-insensitively, and Exit For makes only the first
                        ' matching user get the entry. An entry that matches no user is dropped.
                        If ComputerName.ToUpper = User.Item(I).Code.ToUpper Then

                            ' The logon array grows by one slot per matching entry. Nothing
                            ' becomes a one-slot array, and ReDim Preserve to the current Length
                            ' turns Length 1 into 2. The new entry always goes into the last slot,
                            ' index Length - 1, and marks the user Active.
                            If User.Item(I).LogonStatus.Item Is Nothing Then
                                ReDim User.Item(I).LogonStatus.Item(0)
                            Else
                                ReDim Preserve User.Item(I).LogonStatus.Item(User.Item(I).LogonStatus.Item.Length)
                            End If

                            With User.Item(I).LogonStatus
                                .Item(.Item.Length - 1) = New csDtoUserAdminItemLogonStatusItem
                                .Item(.Item.Length - 1).ComputerName = HashId
                                .Item(.Item.Length - 1).LastLogon = LastLogon
                                .Item(.Item.Length - 1).ApplicationID = SecurityKey
                                .Active = True
                            End With

                            Exit For
                        End If

                    Next


                    Me.Engine.EngineBase.ServerRegisterMoveNext(Rs)
                Loop

            End If


        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

        Finally
            If OrigUser <> "" Then
                Me.Engine.User.Find(OrigUser)
            End If

        End Try

        Return User

    End Function


    '---------------------------------------------------------------------------
    'Admin User Seats
    Public Function AllocationListGet(ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As csEngineConstants.LS_APPLICATION) As String()
        Dim ModuleIndex As Short
        Dim I As Integer
        Dim ListTemp(0) As String
        Dim ListTempCount As Integer
        Dim UserList() As String

        Try

            ' Returns the users allocated to one module of a product for an application, as a
            ' 0-based array. The result is Nothing when rights fail, the product or module is not
            ' found, the list is empty or an exception occurs.
            If Not Me._UserHasAdminRights(True, "") Then
                Return Nothing
            End If


            'Locate product
            If Me.Engine.Connection.ListFind(ProductCode) Then
                ' A True answer from ListFind is taken as product not found, as with the engine's
                ' other Find calls.
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Product not found " & ProductCode)
                Return Nothing
            End If


            'Locate module
            ModuleIndex = -1
            ' Module positions are 1-based, so -1 marks not found. The position, not the module
            ' id, is passed on to the allocation call.
            For I = 1 To Me.Engine.Connection.ListModuleCount
                If Me.Engine.Connection.ListModuleId(I) = ModuleId Then
                    ModuleIndex = I
                    Exit For
                End If
            Next


            If ModuleIndex = -1 Then
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "ModuleId not found " & ModuleId)
                Return Nothing
            End If

            'Get the list
            Me.Engine.Connection.ListModuleSerialUsersAllocatedLoad(ModuleIndex, AppId, ListTemp, ListTempCount)

            ' The engine list is 1-based with element 0 unused. For ListTempCount 3, ListTemp(1)
            ' to ListTemp(3) are copied to UserList(0) to UserList(2).
            If ListTempCount > 0 Then
                ReDim UserList(ListTempCount - 1)

                For I = 0 To ListTempCount - 1
                    UserList(I) = ListTemp(I + 1)
                Next

                Return UserList
            End If

        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        ' Reached for an empty allocation as well as after an exception, so callers cannot tell an
        ' empty list from a failure.
        Return Nothing

    End Function


    '---------------------------------------------------------------------------
    'Admin User Seats
    Public Function AllocationListSet(ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As csEngineConstants.LS_APPLICATION, ByRef UserList As String()) As Boolean
        Dim ModuleIndex As Short
        Dim J As Integer
        Dim ListTemp(0) As String
        Dim ListTempCount As Integer
        Dim ErrorMessage As String

        Try

            ' Saves a module's allocated users from a 0-based list, converted to the engine's
            ' 1-based form. Answers True once the save call returns, and False on a rights,
            ' product or module failure or an exception.
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
                Return False
            End If


            'Find Product
            If Me.Engine.Connection.ListFind(ProductCode) Then
                Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Product not found " & ProductCode)
                Return False
            End If


            'Locate module
            ModuleIndex = -1
            For J = 1 To Me.Engine.Connection.ListModuleCount
                If Me.Engine.Connection.ListModuleId(J) = ModuleId Then
                    ModuleIndex = J
                    Exit For
                End If
            Next


            If ModuleIndex = -1 Then
                Me.Engine.Debug.WarningWindow("AllocationListSet", "ModuleId not found " & ModuleId)
                Return False
            End If


            'Get the list
            If UserList Is Nothing Then
                ' A Nothing list saves a count of zero along with the one-slot ListTemp declared
                ' above.
                ListTempCount = 0
            Else
                ' For two users, UBound 1 gives count 2 and ListTemp is sized 0 to 2, with the
                ' users in slots 1 and 2 and slot 0 left unused.
                ListTempCount = UBound(UserList) + 1
                ReDim ListTemp(ListTempCount)

                For J = 0 To UBound(UserList)
                    ListTemp(J + 1) = UserList(J)
                Next
            End If

            Me.Engine.Connection.ListModuleSerialUsersAllocatedSave(ModuleIndex, AppId, ListTemp, ListTempCount)

            Return True


        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        Return False

    End Function

    '---------------------------------------------------------------------------
    'Admin User Seats
    Public Function AllocationAdjust(ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As csEngineConstants.LS_APPLICATION, ByVal NewMaxUserCount As Integer) As Boolean
        Dim ModuleIndex As Short
        Dim I As Integer
        Dim ErrorMessage As String

        Try

            ' Sets a new maximum user count for one module after the same rights, product and
            ' module checks as the allocation list methods. The engine call receives the 1-based
            ' module position.
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
                Return False
            End If


            'Find Product
            If Me.Engine.Connection.ListFind(ProductCode) Then
                Me.Engine.Debug.WarningWindow("AllocationAdjust", "Product not found " & ProductCode)
                Return False
            End If


            'Locate module
            ModuleIndex = -1
            For I = 1 To Me.Engine.Connection.ListModuleCount
                If Me.Engine.Connection.ListModuleId(I) = ModuleId Then
                    ModuleIndex = I
                    Exit For
                End If
            Next


            If ModuleIndex = -1 Then
                Me.Engine.Debug.WarningWindow("AllocationAdjust", "ModuleId not found " & ModuleId)
                Return False
            End If


            Me.Engine.Connection.ListModuleSerialUsersAllocatedAdjust(ModuleIndex, AppId, NewMaxUserCount)
            Return True


        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        Return False

    End Function

    Public Sub ClearLogonFor(ByVal UserCode As String, ByVal AppID As csEngineConstants.LS_APPLICATION)
        Dim ErrorMessage As String

        Try
            ' When rights fail the clear methods do nothing beyond the warning and give the caller
            ' no result. ClearLogonFor clears one user's logons for one application.
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
            Else
                Me.Engine.User.LogClearFor(UserCode, AppID)
            End If
        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    Public Sub ClearLogon(ByVal UserCode As String)
        Dim ErrorMessage As String

        Try
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
            Else
                ' ClearLogon passes the given user code to LogClearAll.
                Me.Engine.User.LogClearAll(UserCode)
            End If
        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    Public Sub ClearLogonAll()
        Dim ErrorMessage As String

        Try
            If Not Me._UserHasAdminRights(True, ErrorMessage) Then
            Else
                ' Passes a blank user code to LogClearAll, where ClearLogon passes a specific one.
                Me.Engine.User.LogClearAll("")
            End If
        Catch ex As Exception
            Me.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    Public Function PasswordChange(ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
        ' Unlike the other public members there is no Try here, so an exception from the engine
        ' reaches the caller. The engine fills ErrorMessage itself through the ByRef argument.
        If Not Me._UserHasAdminRights(True, ErrorMessage) Then
            Return False
        Else
            Return Me.Engine.User.PasswordChange(UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage)
        End If
    End Function


End Class

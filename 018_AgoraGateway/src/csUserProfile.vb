' Forwards user-profile list, find, create, update and delete requests either to the admin web
' service, tagged with the session ID, or to the local client, depending on the web-service-mode
' flag. Around create and update, it encrypts each product mapping's additional password before
' sending and decrypts it afterwards. Reads decrypt the returned items the same way, so callers
' work with plain values. For a non-admin logon, both directions overwrite the password with a
' mask. Initialize must run first, because every method reads the shared csAgora object.
Option Strict Off
Option Explicit On

Public Class csUserProfile

    ''' <summary>
    ''' Shared context set by Initialize, supplying system flags, session ID, crypto library,
    ''' service proxies and logon user details to every method.
    ''' </summary>
    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)

        _Agora = pAgora

    End Sub


    Private Function _DataProtect(ByVal UserProfileCode As String, _
                                  ByVal AdminKey As String, _
                                  ByVal Buffer As String) As String

        Dim strKey As String

        ' The key joins the trimmed code, the admin key and the session ID with dots, e.g. code
        ' "P1.PRD", key "k", session "s" gives "P1.PRD.k.s". Text encrypted here can be read back
        ' only by rebuilding the same key.
        strKey = Trim(UserProfileCode) + "." + AdminKey + "." + _Agora.System.SessionID

        Return _Agora.Library.EncryptTripleDES(strKey, Buffer)

    End Function


    Private Function _DataUnProtect(ByVal UserProfileCode As String, _
                                    ByVal AdminKey As String, _
                                    ByVal Buffer As String) As String

        Dim strKey As String

        ' This must build exactly the same key as _DataProtect, or the Triple-DES decryption will
        ' not match the earlier encryption.
        strKey = Trim(UserProfileCode) + "." + AdminKey + "." + _Agora.System.SessionID

        Return _Agora.Library.DecryptTripleDES(strKey, Buffer)

    End Function

    Private Sub _UserProfileItemEncryptPasswords(ByRef UserProfileItem As Engine.csDtoUserProfileItem, _
                                                 ByVal AdminKey As String, _
                                                 ByVal IsAdmin As Boolean)

        Dim strPassword As String
        Dim intProduct As Integer

        With UserProfileItem

            ' Each link in the chain is checked before use; a profile without settings, products
            ' or a product array is left untouched.
            If (.Settings Is Nothing = False AndAlso _
                .Settings.Products Is Nothing = False AndAlso _
                .Settings.Products.Item Is Nothing = False) = True Then

                ' Item is an array, so UBound gives its last index; for a zero-length array it
                ' returns -1 and the loop body never runs.
                For intProduct = 0 To UBound(.Settings.Products.Item, 1)

                    If IsAdmin = True Then
                        ' Adding the product code to the profile code gives each product's
                        ' password its own key, so two products with equal passwords encrypt
                        ' differently.
                        strPassword = _DataProtect(.Code + "." + .Settings.Products.Item(intProduct).Code, AdminKey, .Settings.Products.Item(intProduct).Mapping.AdditionalPassword)
                        .Settings.Products.Item(intProduct).Mapping.AdditionalPassword = strPassword
                    Else
                        ' Non-admin callers never handle the real value: it is replaced in place
                        ' by a fixed mask.
                        .Settings.Products.Item(intProduct).Mapping.AdditionalPassword = "????????"
                    End If

                Next

            End If

        End With

    End Sub


    Private Sub _UserProfileItemDecryptPasswords(ByRef UserProfileItem As Engine.csDtoUserProfileItem, _
                                                 ByVal AdminKey As String, _
                                                 ByVal IsAdmin As Boolean)

        Dim strPassword As String
        Dim intProduct As Integer

        With UserProfileItem

            If (.Settings Is Nothing = False AndAlso _
                .Settings.Products Is Nothing = False AndAlso _
                .Settings.Products.Item Is Nothing = False) = True Then

                For intProduct = 0 To UBound(.Settings.Products.Item, 1)

                    If IsAdmin = True Then
                        strPassword = _DataUnProtect(.Code + "." + .Settings.Products.Item(intProduct).Code, AdminKey, .Settings.Products.Item(intProduct).Mapping.AdditionalPassword)
                        .Settings.Products.Item(intProduct).Mapping.AdditionalPassword = strPassword
                    Else
                        .Settings.Products.Item(intProduct).Mapping.AdditionalPassword = "????????"
                    End If

                Next

            End If

        End With

    End Sub


    Public Function ListGet() As Engine.csDtoUserProfileList

        Dim objReturn As New Engine.csDtoUserProfileList

        Try

            If _Agora.System.WebServiceMode = True Then

                ' The web service returns its own stub type, so CloneObject copies it into the
                ' freshly created engine DTO instead of assigning it.
                _Agora.Library.CloneObject(_Agora.WebServiceAdmin.UserProfileListGet(_Agora.System.SessionID), objReturn, Nothing)

            Else

                ' In local mode the returned object replaces the empty DTO created above.
                objReturn = _Agora.LocalClient.DTO.UserProfile.ListGet()

            End If

            If objReturn Is Nothing = False AndAlso _
               objReturn.Item Is Nothing = False Then

                Dim intRow As Integer


                For intRow = 0 To UBound(objReturn.Item, 1)

                    ' Each row is decrypted in place, using the logged-on user's password as the
                    ' admin key and that user's admin flag to choose decrypt or mask.
                    _UserProfileItemDecryptPasswords(objReturn.Item(intRow), _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

                Next

            End If

            Return objReturn

        Catch ex As Exception

            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            ' Errors are shown through the debug helper rather than raised, so callers must treat
            ' Nothing as failure.
            Return Nothing

        End Try

    End Function

    Public Function Find(ByVal Code As String) As Engine.csDtoUserProfileItem

        Dim objReturn As New Engine.csDtoUserProfileItem

        Try

            If _Agora.System.WebServiceMode = True Then

                _Agora.Library.CloneObject(_Agora.WebServiceAdmin.UserProfileFind(_Agora.System.SessionID, Code), objReturn, Nothing)

            Else

                objReturn = _Agora.LocalClient.DTO.UserProfile.Find(Code)

            End If

            ' Decryption happens after the fetch in both modes, so the caller always receives
            ' plain or masked passwords.
            _UserProfileItemDecryptPasswords(objReturn, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            Return objReturn

        Catch ex As Exception

            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            Return Nothing

        End Try

    End Function

    Public Function Create(ByRef UserProfileItem As Engine.csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean

        Dim blnReturn As Boolean

        Try

            ' The item is passed ByRef and encrypted in place, so the object the caller holds is
            ' modified before it is sent.
            _UserProfileItemEncryptPasswords(UserProfileItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            If _Agora.System.WebServiceMode = True Then

                ' The engine DTO is copied into the web-service stub type, because the proxy only
                ' accepts that type.
                Dim objConvert As New WS.Stubs.Admin.csDtoUserProfileItem

                _Agora.Library.CloneObject(UserProfileItem, objConvert, Nothing)

                blnReturn = _Agora.WebServiceAdmin.UserProfileCreate(_Agora.System.SessionID, objConvert, ErrorMessage)

            Else

                blnReturn = _Agora.LocalClient.DTO.UserProfile.Create(UserProfileItem, ErrorMessage)

            End If

            ' Decrypting after the call returns the caller's object to plain text; it runs
            ' whatever the call returned.
            _UserProfileItemDecryptPasswords(UserProfileItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            Return blnReturn

        Catch ex As Exception

            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            Return False

        End Try

    End Function

    Public Function Update(ByRef UserProfileItem As Engine.csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean

        Dim blnReturn As Boolean

        Try

            _UserProfileItemEncryptPasswords(UserProfileItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            If _Agora.System.WebServiceMode = True Then

                Dim objConvert As New WS.Stubs.Admin.csDtoUserProfileItem

                _Agora.Library.CloneObject(UserProfileItem, objConvert, Nothing)

                blnReturn = _Agora.WebServiceAdmin.UserProfileUpdate(_Agora.System.SessionID, objConvert, ErrorMessage)

            Else

                blnReturn = _Agora.LocalClient.DTO.UserProfile.Update(UserProfileItem, ErrorMessage)

            End If

            ' As in Create, the caller's item is restored to plain text after the encrypted copy
            ' has been sent.
            _UserProfileItemDecryptPasswords(UserProfileItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            Return blnReturn

        Catch ex As Exception

            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            Return False

        End Try

    End Function

    Public Function Delete(ByVal Code As String, ByRef ErrorMessage As String) As Boolean

        Try

            If _Agora.System.WebServiceMode = True Then

                ' Delete only sends the code, so no password encryption or decryption is needed.
                Return _Agora.WebServiceAdmin.UserProfileDelete(_Agora.System.SessionID, Code, ErrorMessage)

            Else

                Return _Agora.LocalClient.DTO.UserProfile.Delete(Code, ErrorMessage)

            End If

        Catch ex As Exception

            _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            Return False

        End Try

    End Function

End Class
